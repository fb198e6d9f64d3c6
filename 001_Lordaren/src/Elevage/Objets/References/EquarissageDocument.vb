' Holds one rendering document record in memory: establishment code, document name, stored path,
' validity period and notes. A database row is mapped into the private fields by
' FillEntityFromDataRow, and ReloadDataRow fetches that row again by IdDocument through ReadData.
' Each property setter raises PropertyChanging and PropertyChanged on the base only when the value
' really changes. The fast binary serializer writes and reads the six fields in one fixed order
' after the base data. OnValidating runs local checks in sequence and ends with EstIncoherent, a
' stored-procedure query comparing the document's validity period with its establishment's.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Data
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.References
    ''' <summary>
    ''' Representation en memoire d'un document d'équarissage (lien vers des documents stockés sur le partage réseau)
    ''' </summary>
    ''' <remarks>
    ''' Créé le 11/02/2021
    ''' </remarks>
    <Serializable> _
    Public NotInheritable Class EquarissageDocument
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of EquarissageDocument)

        ' *********************************************************************
        '
        ' DECLARATIONS VARIABLES LOCALES
        '
        ' *********************************************************************
        Private _CdEtabEquarissage As String
        Private _NomDocument As String
        Private _CheminDocument As String
        ''' <summary>
        ''' Date.MinValue here means no start date has been set, and OnValidating rejects a document
        ''' in that state.
        ''' </summary>
        Private _DtDebValidite As Date
        ''' <summary>
        ''' Date.MinValue here means no end date: a null DtFinValidite column loads as New Date(),
        ''' which equals Date.MinValue, and OnValidating skips the end-before-start check for that
        ''' value.
        ''' </summary>
        Private _DtFinValidite As Date
        Private _Notes As String

        ' ****************************************************************************************
        '
        ' CONSTRUCTEURS
        '
        ' ****************************************************************************************
        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="etab"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal etab As EquarissageEtablissement)
            If etab Is Nothing Then
                Throw New ArgumentException("L'établissement d'équarissage ne peut être null.")
            End If

            ' Only the establishment's code is taken from etab. Name and path stay Nothing and
            ' both dates stay Date.MinValue, so OnValidating rejects the new object until a name,
            ' a path and a start date are assigned.
            Me._CdEtabEquarissage = etab.IdEtablissementEquarissage
        End Sub

        ''' <summary>
        ''' Constructeur pour le chargement.
        ''' </summary>
        ''' <param name="dRow">Ligne de résultats (généralement d'une requête select) correspondant à l'objet correspondant à l'entité. "Cast" de l'objet avec ses colonnes.</param>
        ''' <param name="rowPosition">Position dans le datatable réponse de la requête Select.</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Used for rows returned by the stored procedures; the column-to-field mapping for
            ' this class is in FillEntityFromDataRow.
            MyBase.New(dRow, rowPosition)
        End Sub

        ' ****************************************************************************************
        '
        ' CONSTRUCTEURS POUR GESTION SERIALIZATION
        '
        ' ****************************************************************************************
        ''' <summary>
        ''' Constructeur pour la désérialization normale (implémentation de l'interface "ISerializable").
        ''' </summary>
        ''' <param name="info">Informations nécessaires à la construction de l'objet (sérialization des propriétés système)</param>
        ''' <param name="context">Contexte de la sérialization</param>
        ''' <remarks>Ce constructeur est appelé par la méthode statique de désérialization Deserialize(...)</remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Only the base state is handed on here; the six document fields are not read in this
            ' constructor but in InternalDeserializeOwnedData.
            MyBase.New(info, context)
        End Sub


        ''' <summary>
        ''' Méthode appelée pendant le processus de sérialisation binaire (implémentation de l'interface "ISerializable").
        ''' </summary>
        ''' <param name="info">Informations nécessaires à la construction de l'objet (sérialization des propriétés système)</param>
        ''' <param name="context">Contexte de la sérialization</param>
        ''' <remarks>L'implémentation du constructeur doit appeler GetObjectData de la base pour sérialiser les propriétés système.</remarks>
        <Security.SecurityCritical> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Adds nothing to info; the document fields travel through InternalSerializeOwnedData
            ' instead.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Implémentation de la sérialization binaire.
        ''' </summary>
        ''' <param name="writer">Serializer à alimenter avec les données.</param>
        ''' <param name="context">Context de sérialization.</param>
        ''' <remarks>"Context" passé tel quel.</remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            ' Base data is written first, so the stream holds the base fields followed by these
            ' six, the same layout InternalDeserializeOwnedData expects.
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Order and types must match the reads in InternalDeserializeOwnedData: three strings,
            ' two dates, then one string. Adding or reordering a field here without mirroring it
            ' there shifts every later value in the stream.
            writer.WriteOptimized(Me._CdEtabEquarissage)
            writer.WriteOptimized(Me._NomDocument)
            writer.WriteOptimized(Me._CheminDocument)
            writer.WriteOptimized(Me._DtDebValidite)
            writer.WriteOptimized(Me._DtFinValidite)
            writer.WriteOptimized(Me._Notes)
        End Sub

        ''' <summary>
        ''' Implémentation de la désérialization binaire.
        ''' </summary>
        ''' <param name="reader">Serializer à partir duquel lire les données.</param>
        ''' <param name="context">Context de désérialization.</param>
        ''' <remarks>"Context" passé tel quel.</remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            ' Base data is read first, mirroring the order used by InternalSerializeOwnedData.
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Each Read call must line up with the WriteOptimized call in the same position;
                ' reading a date where a string was written would misread everything after it.
                Me._CdEtabEquarissage = .ReadOptimizedString()
                Me._NomDocument = .ReadOptimizedString()
                Me._CheminDocument = .ReadOptimizedString()
                Me._DtDebValidite = .ReadOptimizedDateTime()
                Me._DtFinValidite = .ReadOptimizedDateTime()
                Me._Notes = .ReadOptimizedString()
            End With
        End Sub

        ' ****************************************************************************************
        '
        ' CONSTRUCTEUR DE COPIE
        '
        ' ****************************************************************************************
        Public Overloads Function Copy() As EquarissageDocument Implements ICopyable(Of EquarissageDocument).Copy
            ' The typed copy required by ICopyable delegates to the base's CopyCore and casts the
            ' result back; DirectCast throws InvalidCastException if that result is not an
            ' EquarissageDocument.
            Return DirectCast(Me.CopyCore(), EquarissageDocument)
        End Function

        Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
            Get
                ' Re-reads this record's row by its primary key through the single-document stored
                ' procedure.
                Return ReadData(Me.IdDocument)
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' The IdDocument column becomes the base primary key, which the IdDocument property
            ' and ReloadDataRow read back.
            MyBase.SetObjectDatabasePrimaryKeyValue(CType(dRow.Item("IdDocument"), Integer))
            ' ToString turns a DBNull code, name or path into an empty string, which OnValidating
            ' then rejects. DtDebValidite has no null guard, so that column must not be null, or
            ' CDate throws InvalidCastException.
            Me._CdEtabEquarissage = dRow.Item("CdEtabEquarissage").ToString()
            Me._NomDocument = dRow.Item("NomDocument").ToString()
            Me._CheminDocument = dRow.Item("CheminDocument").ToString()
            Me._DtDebValidite = CDate(dRow.Item("DtDebValidite"))
            ' A null end date becomes New Date(), that is Date.MinValue, the value the class
            ' treats as no end date.
            Me._DtFinValidite = If(Not dRow.IsNull("DtFinValidite"), CDate(dRow.Item("DtFinValidite")), New Date())
            ' Null notes load as an empty string, so a document filled from a row never has
            ' Nothing in Notes.
            Me._Notes = If(Not dRow.IsNull("Notes"), dRow.Item("Notes").ToString(), String.Empty)
        End Sub
        ' *********************************************************************
        '
        ' PROPRIETES
        '
        ' *********************************************************************
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            ' The base's own checks run before the rules below.
            MyBase.OnValidating(e)

            ' 1) L'adresse de l'équarisseur doit obligatoirement être défini pour sauvegarder
            If String.IsNullOrEmpty(Me.CodeEtablissementEquarissage) Then
                ' Each rule shows a single warning, clears Validated and returns at the first
                ' failure. The user therefore sees at most one message per attempt, and later
                ' rules, including the database query, are skipped.
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'identifiant de l'établissement d'équarissage est obligatoire !")
                e.Validated = False
                Return
            End If
            ' 2) Le nom du document doit obligatoirement être défini
            If String.IsNullOrEmpty(Me.NomDocument) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le nom du document d'équarissage est obligatoire !")
                e.Validated = False
                Return
            End If
            ' 3) Le chemin d'accès du document doit obligatoirement être défini
            If String.IsNullOrEmpty(Me.CheminDocument) Then
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le chemin du document d'équarissage est obligatoire !")
                e.Validated = False
                Return
            End If
            ' 4) La date de début de validité doit obligatoirement être renseignée
            If (Me.DateDebutValidite = Date.MinValue) Then
                ' Date.MinValue is the default of an unassigned Date, so a document built with the
                ' public constructor fails here until a start date is set.
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de validité du document d'équarissage est obligatoire !")
                e.Validated = False
                Return
            End If
            ' 5) Si une date de fin d'activité est renseignée, alors celle-ci doit être supérieure à la date de début d'activité
            If (Me.DateFinValidite <> Date.MinValue AndAlso Me.DateFinValidite < Me.DateDebutValidite) Then
                ' Only an end strictly earlier than the start fails. For example, a start on the
                ' 10th with an end on the 9th is rejected, while an end on the 10th is accepted;
                ' an end left at Date.MinValue skips this test.
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin d'activité ne peut être inférieure à la date de début d'activité")
                e.Validated = False
                Return
            End If
            ' 6) Recherche si une incohérence existe entre la période de validité du document et celle de son établissement d'équarissage
            If EquarissageDocument.EstIncoherent(Me) Then
                ' Placed last because it queries the database; it runs only when every local check
                ' has passed.
                GallaTor.UI.Core.UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de validité de ce document est incompatible avec l'établissement d'équarissage auquel il est rattachée !")
                e.Validated = False
                Return
            End If
        End Sub

#Region "Propriétés publiques implémentations d'interface & d'héritage"
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The business identity is the numeric primary key, turned into text by the
                ' ToNumberInvariantString extension.
                Return Me.IdDocument.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Document équarissage"
            End Get
        End Property
#End Region

#Region "Propriétés spécifiques au métier"
        Public ReadOnly Property IdDocument As Integer
            Get
                ' Reads the base primary key, which is set from the IdDocument column when the
                ' object is filled from a row.
                Return CType(MyBase.DatabasePrimaryKeyValue, Integer)
            End Get
        End Property

        Public Property CodeEtablissementEquarissage As String
            Get
                Return Me._CdEtabEquarissage
            End Get
            Set(ByVal value As String)
                ' Object.Equals accepts Nothing on either side, so assigning the same code again
                ' raises no events.
                If Not Object.Equals(Me._CdEtabEquarissage, value) Then
                    ' EtablissementEquarissage and NomEtablissementEquarissage are computed from
                    ' this code, so the change notifications also name them and anything listening
                    ' refreshes all three.
                    MyBase.OnPropertyChanging("CodeEtablissementEquarissage", "EtablissementEquarissage", "NomEtablissementEquarissage")
                    Me._CdEtabEquarissage = value
                    MyBase.OnPropertyChanged("CodeEtablissementEquarissage", "EtablissementEquarissage", "NomEtablissementEquarissage")
                End If
            End Set
        End Property

        Public ReadOnly Property EtablissementEquarissage As EquarissageEtablissement
            Get
                ' For an unknown code, such as the Nothing or empty code of an object not yet
                ' filled, this returns Nothing instead of calling GetEtablissementEquarissage.
                If (Not EquarissageEtablissement.EtablissementEquarissageExists(Me._CdEtabEquarissage)) Then
                    Return Nothing
                End If
                Return EquarissageEtablissement.GetEtablissementEquarissage(Me._CdEtabEquarissage)
            End Get
        End Property

        Public ReadOnly Property NomEtablissementEquarissage As String
            Get
                Dim etabEquarissage As EquarissageEtablissement = Me.EtablissementEquarissage

                ' An unknown establishment yields the literal text "## ERROR ##" rather than
                ' Nothing.
                If (etabEquarissage Is Nothing) Then Return "## ERROR ##"

                Return etabEquarissage.NomEtablissement
            End Get
        End Property

        Public Property NomDocument As String
            Get
                Return Me._NomDocument
            End Get
            Set(ByVal value As String)
                ' Same guard as the other setters: no change events are raised when the new value
                ' equals the current one.
                If Not Object.Equals(Me._NomDocument, value) Then
                    MyBase.OnPropertyChanging("NomDocument")
                    Me._NomDocument = value
                    MyBase.OnPropertyChanged("NomDocument")
                End If
            End Set
        End Property

        Public Property CheminDocument As String
            Get
                Return Me._CheminDocument
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(Me._CheminDocument, value) Then
                    MyBase.OnPropertyChanging("CheminDocument")
                    Me._CheminDocument = value
                    MyBase.OnPropertyChanged("CheminDocument")
                End If
            End Set
        End Property

        Public Property DateDebutValidite As Date
            Get
                Return Me._DtDebValidite
            End Get
            Set(ByVal value As Date)
                ' For Date values, Object.Equals compares the boxed dates by value, so assigning
                ' the same date fires no events.
                If Not Object.Equals(Me._DtDebValidite, value) Then
                    MyBase.OnPropertyChanging("DateDebutValidite")
                    Me._DtDebValidite = value
                    MyBase.OnPropertyChanged("DateDebutValidite")
                End If
            End Set
        End Property

        Public Property DateFinValidite As Date
            Get
                Return Me._DtFinValidite
            End Get
            Set(ByVal value As Date)
                If Not Object.Equals(Me._DtFinValidite, value) Then
                    MyBase.OnPropertyChanging("DateFinValidite")
                    Me._DtFinValidite = value
                    MyBase.OnPropertyChanged("DateFinValidite")
                End If
            End Set
        End Property

        Public Property Notes As String
            Get
                Return Me._Notes
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(Me._Notes, value) Then
                    MyBase.OnPropertyChanging("Notes")
                    Me._Notes = value
                    MyBase.OnPropertyChanged("Notes")
                End If
            End Set
        End Property

#End Region

        ' *********************************************************************
        '
        ' METHODES METIER
        '
        ' *********************************************************************
        Private Shared Function ReadData(id As Integer) As DataRow
            ' Returns the one row for a document id through ref.sp_get_EQUA_DOCUMENT_Id. Within
            ' this class only ReloadDataRow calls it.
            Return EdeDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
                                                        "ref.sp_get_EQUA_DOCUMENT_Id", _
                                                        New SqlParameter("@IdDocument", id))
        End Function

        Public Shared Function EstIncoherent(doc As EquarissageDocument) As Boolean
            ' Public and shared, so it can check any document and not just the current instance;
            ' OnValidating calls it with Me.
            If doc Is Nothing Then Throw New ArgumentNullException("doc")

            ' The establishment code is sent as VarChar with size 10, and both dates as DateTime.
            Dim cmdparam_CdEtabEquarissage As New SqlParameter("@CdEtabEquarissage", SqlDbType.VarChar, 10)
            Dim cmdparam_DtDebutValidite As New SqlParameter("@DtDebutValidite", SqlDbType.DateTime)
            Dim cmdparam_DtFinValidite As New SqlParameter("@DtFinValidite", SqlDbType.DateTime)

            With EdeDataWorker.NewInstance()
                ' Each value passes through SqlServerWorker.FillParameter before being sent,
                ' including DateFinValidite when it is left at Date.MinValue.
                cmdparam_CdEtabEquarissage.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(doc.CodeEtablissementEquarissage)
                cmdparam_DtDebutValidite.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(doc.DateDebutValidite)
                cmdparam_DtFinValidite.Value = GallaTor.Data.SqlServer.SqlServerWorker.FillParameter(doc.DateFinValidite)

                ' The procedure's scalar result is converted to Integer: any value above zero, for
                ' example 1, marks the document as incoherent, while 0 lets validation pass.
                Return (CType(.ExecuteScalar(CommandType.StoredProcedure, _
                                            "dbo.sp_getIncoherent_EQUA_DOCUMENT", _
                                            cmdparam_CdEtabEquarissage, _
                                            cmdparam_DtDebutValidite, _
                                            cmdparam_DtFinValidite), Integer) > 0)
            End With
        End Function
    End Class
End Namespace
