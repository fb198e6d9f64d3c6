#Region "Imports"

Imports GallaTor
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Xml
Imports GallaTor.FastSerializer.SerializationExtensions
Imports GallaTor.FastSerializer
Imports System.Runtime.Serialization
Imports GallaTor.UI.Core

Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Imports Microsoft.Data.SqlClient

#End Region

Namespace Lordaren.InterServices.Objets

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Objet métier <see cref="ComptabiliteParam"/> : paramètre de comptabilité
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <Serializable()> <DebuggerStepThrough()> _
    Public NotInheritable Class ComptabiliteParam
        Inherits InterServicesUpdatableDataEntity
        Implements ICopyable(Of ComptabiliteParam)

#Region "Constructeurs / Sérialisations"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur par défaut (requis pour la désérialisation)
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Sub New()
            ' This constructor is needed for deserialization and for new entries. All fields start
            ' as Nothing or Date.MinValue, which fail validation until they are set.
            MyBase.New()
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur (à partir d'un DataRow). Valable pour toute utilisation (désérialisation
        ''' comprise)
        ''' </summary>
        ''' <param name="dRow">La ligne de données renvoyés par la requête à la base de données</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Rows only enter through the Load methods, which pass row position 1.
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur (protégé) requis pour la désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Sérialisation de l'objet
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' No class field is added to info here; the five fields travel through
            ' InternalSerializeOwnedData.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Ecriture des champs spécifiques de l'objet dans le <see cref="SerializationWriter"/>
        ''' dans le cadre de la sérialisation binaire optimisée
        ''' </summary>
        ''' <param name="writer">L'objet <see cref="SerializationWriter"/> à utiliser dans le
        ''' cadre de la sériailisation</param>
        ''' <param name="context">Le contexte de la sérialisation</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If
            ' Appel à la classe de base
            MyBase.InternalSerializeOwnedData(writer, context)
            ' Propriétés de la classe
            writer.WriteOptimized(_CdComptabilite)
            ' The writes from the accounting code to the end date define the stream layout after
            ' the base data. InternalDeserializeOwnedData reads the same three strings and two
            ' dates in the same order. A field that is added, removed or moved must change in both
            ' methods together, or every later value is read into the wrong field.
            writer.WriteOptimized(_CdParametre)
            writer.WriteOptimized(_Valeur)
            ' The end date is written as it is, so Date.MinValue comes back as the same "no end
            ' date" marker.
            writer.WriteOptimized(_DtDebValidite)
            writer.WriteOptimized(_DtFinValidite)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Lecture des champs spécifiques de l'objet à partir du <see cref="SerializationReader"/>
        ''' dans le cadre de la désérialisation binaire optimisée
        ''' </summary>
        ''' <param name="reader">L'objet <see cref="SerializationReader"/> à utiliser dans le
        ''' cadre de la désériailisation</param>
        ''' <param name="context">Le contexte de la désérialisation</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If
            ' Appel à la classe de base
            MyBase.InternalDeserializeOwnedData(reader, context)
            ' Propriétés de la classe
            With reader
                ' The reads must follow the write order exactly: accounting code, parameter code,
                ' value, start date, end date. Any mismatch shifts every following field.
                _CdComptabilite = .ReadOptimizedString()
                _CdParametre = .ReadOptimizedString()
                _Valeur = .ReadOptimizedString()
                _DtDebValidite = .ReadOptimizedDateTime()
                _DtFinValidite = .ReadOptimizedDateTime()
            End With
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Copie de cet objet
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Function Copy() As ComptabiliteParam Implements ICopyable(Of ComptabiliteParam).Copy
            Return DirectCast(MyBase.CopyCore(), ComptabiliteParam)
        End Function

#End Region

#Region "Propriétés surchargées"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Nom de l'objet sous forme de string
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Overrides Function ToString() As String
            ' Chaine résultat
            Return "{0}-{1}[{2}]".ToFormatInvariant(_CdComptabilite, _CdParametre, _DtDebValidite.ToShortDateString())
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Identité de l'entité métier sous forme de string
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The identity is the database key as text, matching IdParamComptabilite.
                Return MyBase.DatabasePrimaryKeyValue.ToString()
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Type de l'entité métier sous forme de string
        ''' </summary>
        ''' <value></value>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Comptabilité"
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Evènement survenant à la validation de l'objet.
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            ' Base validation runs first. Each check below then stops at the first failure, so the
            ' user sees one warning at a time and later fields are only checked once earlier ones
            ' are filled. Nothing and empty strings are rejected, but whitespace-only values pass.
            ' A start date of Date.MinValue counts as missing. An end date of Date.MinValue means
            ' no end; any other end date must be strictly later than the start. A start and end on
            ' the same day are rejected, and an end one day later is accepted.
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            ' La classe de base
            MyBase.OnValidating(e)
            ' Si code comptabilité nul
            If String.IsNullOrEmpty(_CdComptabilite) Then
                ' Message d'erreur
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "Le code de la comptabilité associée à ce paramètre est obligatoire !")
                ' Pas validé
                e.Validated = False
                ' Sortie
                Exit Sub
            End If
            ' Si code paramètre nul
            If String.IsNullOrEmpty(_CdParametre) Then
                ' Message d'erreur
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "Le code de ce paramètre est obligatoire !")
                ' Pas validé
                e.Validated = False
                ' Sortie
                Exit Sub
            End If
            ' Si valeur nulle
            If String.IsNullOrEmpty(_Valeur) Then
                ' Message d'erreur
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "La valeur de ce paramètre est obligatoire !")
                ' Pas validé
                e.Validated = False
                ' Sortie
                Exit Sub
            End If
            ' Si date début de validité nulle
            If _DtDebValidite = Date.MinValue Then
                ' Message d'erreur
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "La date de début de validité de la comptabilité est obligatoire !")
                ' Pas validé
                e.Validated = False
                ' Sortie
                Exit Sub
            End If
            ' Si date fin de validité non nulle
            If _DtFinValidite <> Date.MinValue Then
                ' Si <= date début
                If _DtFinValidite <= _DtDebValidite Then
                    ' Message d'erreur
                    UserMessage.MessageWarning(WarnTitleSaisieIncoherente, _
                        "La date de fin de validité de la comptabilité doit être supérieure à la date de début de validité !")
                    ' Pas validé
                    e.Validated = False
                    ' Sortie
                    Exit Sub
                End If
            End If
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Remplissage de l'objet avec les informations d'une <see cref="DataRow"/> lue
        ''' en base de données (ou dans un cache en mémoire ou issue d'une compilation de
        ''' base de données)
        ''' </summary>
        ''' <param name="dRow">La <see cref="DataRow"/> à utiliser pour le remplissage de l'objet</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Columns are read by name. A DBNull in a text column becomes an empty string through
            ' ToString, so such a row loads but fails validation on save. DtDebValidite is
            ' converted without a null test, so a row with no start date makes CDate throw. A null
            ' DtFinValidite is stored as Date.MinValue, the open-ended marker used by validation.
            ' IdParamCompta must hold an integer because it becomes the primary key read by
            ' IdParamComptabilite.
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If
            ' Id paramètre de comptabilité
            Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdParamCompta")))
            ' Code comptabilité
            _CdComptabilite = dRow("CdComptabilite").ToString()
            ' Code paramètre
            _CdParametre = dRow("CdParametre").ToString()
            ' Valeur
            _Valeur = dRow("Valeur").ToString()
            ' Date Début validité
            _DtDebValidite = CDate(dRow("DtDebValidite"))
            ' Date Fin validité
            _DtFinValidite = If(dRow.IsNull("DtFinValidite") = False, CDate(dRow("DtFinValidite")), Date.MinValue)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Lecture d'une <see cref="DataRow"/> pour recharger objet depuis la base
        ''' </summary>
        ''' <value></value>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reloading uses the same stored procedure as Load(id), keyed on the current
                ' primary key, and the row may be Nothing, as Load(id) allows.
                Return ComptabiliteParam.ReadData(Me.IdParamComptabilite)
            End Get
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Id du paramètre de comptabilité
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public ReadOnly Property IdParamComptabilite() As Integer
            Get
                ' FillEntityFromDataRow sets the key from the integer IdParamCompta column, so the
                ' CInt here matches that source.
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Date.MinValue has two meanings here: for _DtFinValidite it means "no end date", and for
        ''' _DtDebValidite it means "not entered", which validation rejects.
        ''' </summary>
        Private _CdComptabilite As String
        Private _CdParametre As String
        Private _Valeur As String
        Private _DtDebValidite As Date
        Private _DtFinValidite As Date

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Code de la comptabilité
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Property CodeComptabilite() As String
            Get
                Return _CdComptabilite
            End Get
            Set(ByVal value As String)
                ' Object.Equals skips both notifications when the value is unchanged. For strings,
                ' Nothing and an empty string count as different, so replacing one with the other
                ' still notifies. The other setters follow the same pattern.
                If Not Object.Equals(_CdComptabilite, value) Then
                    ' Notifie le changement de propriété
                    OnPropertyChanging(New String() {"CodeComptabilite"})
                    ' Change la valeur
                    _CdComptabilite = value
                    ' Notifie le changement de propriété
                    OnPropertyChanged(New String() {"CodeComptabilite"})
                End If
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Code paramètre
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Property CodeParametre() As String
            Get
                Return _CdParametre
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_CdParametre, value) Then
                    ' Notifie le changement de propriété
                    OnPropertyChanging(New String() {"CodeParametre"})
                    ' Change la valeur
                    _CdParametre = value
                    ' Notifie le changement de propriété
                    OnPropertyChanged(New String() {"CodeParametre"})
                End If
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Valeur du paramètre
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Property Valeur() As String
            Get
                Return _Valeur
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Valeur, value) Then
                    ' Notifie le changement de propriété
                    OnPropertyChanging(New String() {"Valeur"})
                    ' Change la valeur
                    _Valeur = value
                    ' Notifie le changement de propriété
                    OnPropertyChanged(New String() {"Valeur"})
                End If
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Date de début de validité du paramètre
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Property DateDebutValidite() As Date
            Get
                Return _DtDebValidite
            End Get
            Set(ByVal value As Date)
                ' The dates are boxed here and Object.Equals compares their values, so setting the
                ' same date again raises no notification.
                If Not Object.Equals(_DtDebValidite, value) Then
                    ' Notifie le changement de propriété
                    OnPropertyChanging(New String() {"DateDebutValidite"})
                    ' Change la valeur
                    _DtDebValidite = value
                    ' Notifie le changement de propriété
                    OnPropertyChanged(New String() {"DateDebutValidite"})
                End If
            End Set
        End Property

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Date de fin de validité du paramètre
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Property DateFinValidite() As Date
            Get
                Return _DtFinValidite
            End Get
            Set(ByVal value As Date)
                If Not Object.Equals(_DtFinValidite, value) Then
                    ' Notifie le changement de propriété
                    OnPropertyChanging(New String() {"DateFinValidite"})
                    ' Change la valeur
                    _DtFinValidite = value
                    ' Notifie le changement de propriété
                    OnPropertyChanged(New String() {"DateFinValidite"})
                End If
            End Set
        End Property

#End Region

#Region "Récupération des données"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoie une <see cref="DataRow"/> relative au paramètre de comptabilité
        ''' </summary>
        ''' <param name="idParamCompta">L'Id du paramètre de comptabilité</param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Private Shared Function ReadData(ByVal idParamCompta As Integer) As DataRow
            ' Renvoie la donnée
            Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                "dbo.sp_get_REF_COMPTABILITE_PARAM_Id", _
                New SqlParameter("@IdParamCompta", idParamCompta))
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chargement de l'objet à partir de la base de données
        ''' </summary>
        ''' <param name="idParamCompta">L'Id du paramètre de comptabilité</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Function Load(ByVal idParamCompta As Integer) As ComptabiliteParam
            ' Ligne de données
            Dim row As DataRow = ReadData(idParamCompta)
            ' Si la ligne de données est nulle
            If row Is Nothing Then
                ' Pas de données
                Return Nothing
            End If
            ' Renvoie la donnée
            Return New ComptabiliteParam(row, 1)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chargement de l'objet à partir de la base de données
        ''' </summary>
        ''' <param name="compta">La comptabilité</param>
        ''' <param name="cdParametre">Le code du paramètre de la comptabilité</param>
        ''' <param name="dtRech">Date à laquelle le paramètre doit être valide (la date de début de validité
        ''' du paramètre doit être &lt;= à cette date, et sa date de fin de validité doit être nulle ou &gt;
        ''' à cette date)</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Function Load(ByVal compta As Comptabilite, ByVal cdParametre As String, ByVal dtRech As Date) As ComptabiliteParam
            ' A missing comptabilité is a caller error and throws. The other incomplete inputs
            ' below return Nothing without running the stored procedure.
            If compta Is Nothing Then
                Throw New ArgumentNullException("compta")
            End If
            ' IdComptabilite is sent as @CdComptabilite, so an empty code stops here before any
            ' query.
            If String.IsNullOrEmpty(compta.IdComptabilite) Then
                ' Pas de données
                Return Nothing
            End If
            If String.IsNullOrEmpty(cdParametre) Then
                ' Pas de données
                Return Nothing
            End If
            ' Date.MinValue is the unset date throughout this class and is never sent as a search
            ' date.
            If dtRech = Date.MinValue Then
                ' Pas de données
                Return Nothing
            End If
            ' Ligne de données
            Dim row As DataRow = InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                "dbo.sp_get_REF_COMPTABILITE_PARAM_ParamDate", _
                New SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                New SqlParameter("@CdParametre", cdParametre), _
                New SqlParameter("@DtRech", dtRech))
            ' Si la ligne de données est nulle
            If row Is Nothing Then
                ' Pas de données
                Return Nothing
            End If
            ' Renvoie la donnée
            Return New ComptabiliteParam(row, 1)
        End Function

#End Region

    End Class

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Collection spécialisée de <see cref="ComptabiliteParam"/>
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    <Serializable()> _
    Public NotInheritable Class ComptabiliteParamCollection
        Inherits BaseInterServicesUpdatableDataEntityCollection(Of ComptabiliteParam)

#Region "Constructeurs / Sérialisations"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Constructeur privé.
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Private Sub New()
            ' The constructor is private so that instances are only created through NewInstance,
            ' which every load path uses.
            MyBase.New()
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Le constructeur à utiliser pour la désérialisation
        ''' </summary>
        ''' <param name="info">L'objet <see cref="SerializationInfo"/> à utiliser</param>
        ''' <param name="context">Le <see cref="StreamingContext"/> à utiliser</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Sérialisation de l'objet
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Création nouvelle instance"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Nouvelle instance de ComptabiliteParamCollection
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Shadows Function NewInstance() As ComptabiliteParamCollection
            ' This returns an empty, unfilled collection.
            Return New ComptabiliteParamCollection()
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Renvoie une nouvelle instance de la collection
        ''' </summary>
        ''' <param name="queryResult"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of ComptabiliteParam)) As ComptabiliteParamCollection
            ' Nouvelle instance
            Dim col As ComptabiliteParamCollection = NewInstance()
            ' Chargement
            col.InitializeCollection(queryResult)
            ' Renvoi objet
            Return col
        End Function

#End Region

#Region "Chargement à partir de la base de données"

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chargement de la collection à partir de la base de données
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Shadows Function Load() As ComptabiliteParamCollection
            ' Both InternalLoad overloads return Nothing, not an empty collection, when the worker
            ' gives back no table, so callers must test for Nothing. Passing Nothing as the
            ' handler connects no caller handler to the loading events.
            Return InternalLoad(Nothing)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chargement de la collection à partir de la base de données
        ''' </summary>
        ''' <param name="handler">Le handler à utiliser pour le traitement de données</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Shadows Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ComptabiliteParamCollection
            Return InternalLoad(handler)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chargement de la collection à partir de la base de données
        ''' </summary>
        ''' <param name="compta">La comptabilité</param>
        ''' <param name="dtRech">Date à laquelle les paramètres doivent être valides (la date de début de validité
        ''' du paramètre doit être &lt;= à cette date, et sa date de fin de validité doit être nulle ou &gt;
        ''' à cette date)</param>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Shadows Function Load(ByVal compta As Comptabilite, ByVal dtRech As Date) As ComptabiliteParamCollection
            ' This is the date-filtered load without a handler. It returns Nothing for an unset
            ' dtRech and throws for a missing compta.
            Return InternalLoad(Nothing, compta, dtRech)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chargement de la collection à partir de la base de données
        ''' </summary>
        ''' <param name="handler">Le handler à utiliser pour le traitement de données</param>
        ''' <param name="compta">La comptabilité</param>
        ''' <param name="dtRech">Date à laquelle les paramètres doivent être valides (la date de début de validité
        ''' du paramètre doit être &lt;= à cette date, et sa date de fin de validité doit être nulle ou &gt;
        ''' à cette date)</param>
        ''' <remarks></remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Public Shared Shadows Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal compta As Comptabilite, ByVal dtRech As Date) As ComptabiliteParamCollection
            Return InternalLoad(handler, compta, dtRech)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chargement de la collection à partir de la base de données
        ''' </summary>
        ''' <param name="handler">Le handler à utiliser pour le traitement de données</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ComptabiliteParamCollection
            ' Le worker
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            ' Initialisation du résultat
            Dim col As ComptabiliteParamCollection = ComptabiliteParamCollection.NewInstance()
            ' Connexion des évènements
            ConnectDataProcessingEvents(col, worker, handler)
            ' Définition de la table
            Dim table As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, _
                "dbo.sp_getcol_REF_COMPTABILITE_PARAM")
            ' Remplissage de la collection
            If table Is Nothing Then
                ' Pas de données
                col = Nothing
            Else
                ' Remplissage de la collection
                col.Fill(True, table)
            End If
            ' Déconnexion des évènements
            DisconnectDataProcessingEvents(col, worker, handler)
            ' Renvoi de la collection
            Return col
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Chargement de la collection à partir de la base de données
        ''' </summary>
        ''' <param name="handler">Le handler à utiliser pour le traitement de données</param>
        ''' <param name="compta">La comptabilité</param>
        ''' <param name="dtRech">Date à laquelle les paramètres doivent être valides (la date de début de validité
        ''' du paramètre doit être &lt;= à cette date, et sa date de fin de validité doit être nulle ou &gt;
        ''' à cette date)</param>
        ''' <remarks>
        ''' </remarks>
        ''' <history>
        ''' </history>
        ''' -----------------------------------------------------------------------------
        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs), ByVal compta As Comptabilite, ByVal dtRech As Date) As ComptabiliteParamCollection
            ' compta is required. An unset search date returns Nothing instead of a collection,
            ' and no query is made.
            If compta Is Nothing Then
                Throw New ArgumentNullException("compta")
            End If
            If dtRech = Date.MinValue Then
                ' Pas de données
                Return Nothing
            End If
            ' Le worker
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            ' Initialisation du résultat
            Dim col As ComptabiliteParamCollection = ComptabiliteParamCollection.NewInstance()
            ' Connexion des évènements
            ConnectDataProcessingEvents(col, worker, handler)
            ' Définition de la table
            Dim table As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, _
                "dbo.sp_getcol_REF_COMPTABILITE_PARAM_Date", _
                New SqlParameter("@CdComptabilite", compta.IdComptabilite), _
                New SqlParameter("@DtRech", dtRech))
            ' Remplissage de la collection
            If table Is Nothing Then
                ' Pas de données
                col = Nothing
            Else
                ' Remplissage de la collection
                col.Fill(True, table)
            End If
            ' Déconnexion des évènements
            DisconnectDataProcessingEvents(col, worker, handler)
            ' Renvoi de la collection
            Return col
        End Function

#End Region

    End Class

End Namespace
