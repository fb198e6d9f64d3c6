Imports System.Runtime.Serialization
Imports System.Security

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.SqlServer
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Objets
#Region " CvoListeVolaille "
  ''' <summary>
  ''' Classe qui agrège les données du type d'entité métier <strong>Mise en place auto de volailles au m-c (caisse)</strong> de Facturation
  ''' et de l'application <strong>Editique</strong>.
  ''' </summary>
  ''' <remarks>Ces deux entités se sont retrouvées parfaitement identiques en terme de métier.
  ''' Un travail de fiabilisation des données saisies a donc été réalisé de façon commune entre
  ''' les 2 services.</remarks>
  <Serializable> _
  Public NotInheritable Class CvoListeVolaille _
      : Inherits SqlServerUpdatableDataEntity _
      : Implements ICopyable(Of CvoListeVolaille)

#Region " Champs privés "
    ''' <summary>
    '''   Numéro de cheptel.
    ''' </summary>
    ''' <remarks></remarks>
    Private _NumCheptel As String

    ''' <summary>
    '''   Code du type de volaille.
    ''' </summary>
    ''' <remarks></remarks>
    Private _CdTypeVolaille As String

    ''' <summary>
    ''' Quantité de volailles.
    ''' </summary>
    ''' <remarks></remarks>
    Private _Quantite As Decimal

    ''' <summary>
    '''   Date du début de validité.
    ''' </summary>
    ''' <remarks></remarks>
    Private _DtDebut As Date

    ''' <summary>
    '''   Date de fin de validité.
    ''' </summary>
    ''' <remarks></remarks>
    Private _DtFin As Date
#End Region

#Region " Constructeurs "
    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CvoListeVolaille" />.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
      ' Date.MinValue means "not set": OnValidating rejects it as a start date and treats it as an
      ' open end date. With the empty codes, a new object fails validation until cheptel, type and
      ' start date are given. The default quantity of 0 passes.
      MyBase.New()

      _CdTypeVolaille = String.Empty
      _DtDebut = Date.MinValue
      _DtFin = Date.MinValue

      _NumCheptel = String.Empty
    End Sub

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CvoListeVolaille" />
    '''   à partir d'une ligne d'une table de données.
    ''' </summary>
    ''' <param name="dRow">Ligne de la table de données contenant les informations
    '''   nécessaires à l'initialisation de l'objet.</param>
    ''' <param name="rowPosition">Position de la ligne dans la table de données.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="dRow" /> vaut null
    '''   (Nothing en VB).</exception>
    ''' <remarks></remarks>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      ' Private, so outside code cannot build an instance straight from a row; columns are read in
      ' FillEntityFromDataRow.
      MyBase.New(dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CvoListeVolaille" />
    '''   (<see cref="SerializationInfo" /> et <see cref="StreamingContext" />) à partir
    '''   des informations sérialisées contenues dans <paramref name="info" />.
    ''' </summary>
    ''' <param name="info">Informations sérialisées à utiliser pour initialiser les données
    '''   de l'objet.</param>
    ''' <param name="context">Contexte de sérialisation courant.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="info" /> vaut null (Nothing
    '''   en VB).</exception>
    ''' <remarks>Cette procédure surcharge de la classe de base n'est pas utilisée
    '''   par le runtime même si la signature de la procédure est identique à celle utilisée
    '''   par la classe de base.</remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      ' Deserialization constructor paired with GetObjectData below; it must keep this signature.
      MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Dans une classe dérivée de la classe <see cref="SerializableEntity" />
    ''' ou d'une de ses classes dérivées, rempli le paramètre <paramref name="info" />
    ''' des informations nécessaires à la sérialisation de l'objet courant.
    ''' </summary>
    ''' <param name="info">Objet à remplir pour la sérialisation.</param>
    ''' <param name="context">Contexte afférent à la sérialisation.</param>
    ''' <remarks>Cette procédure surcharge de la classe de base n'est pas utilisée
    '''   par le runtime même si la signature de la procédure est identique à celle utilisée
    '''   par la classe de base.</remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Sérialise les données propres à l'objet courant à l'aide de <paramref name="writer" />.
    ''' </summary>
    ''' <param name="writer">Objet à utiliser pour sérialiser les données
    '''   de l'objet.</param>
    ''' <param name="context">Objet dont l'utilisation est définie par l'implémentation de la méthode.
    '''   Ce paramètre peut être NOTHING en VB</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="writer" /> vaut
    '''   null (Nothing en VB).</exception>
    ''' <remarks>Cette procédure permet de mettre en oeuvre la sérialisation rapide
    ''' des objets grâce à la classe <see cref="Serialization.FastSerializer" />.
    ''' À noter qu'il est impératif que les méthodes <see cref="Me.InternalSerializeOwnedData" />
    ''' et <see cref="Me.InternalDeserializeOwnedData" /> écrivent et lisent les données
    ''' dans le même ordre.</remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, _
        ByVal context As Object)
      ' Base data is written first so the base reader, which is also called first on
      ' deserialization, finds it at the start of the stream.
      If writer Is Nothing Then Throw New ArgumentNullException("writer")

      ' Sérialiser les données de base.
      MyBase.InternalSerializeOwnedData(writer, context)

      ' Sérialiser les données propres au noeud NumCheptel.
      writer.WriteOptimized(_NumCheptel)

      ' Sérialiser les données propres au noeud CdTypeVolaille.
      writer.WriteOptimized(_CdTypeVolaille)

      ' The quantity sits between the type code and the dates. InternalDeserializeOwnedData must
      ' read the decimal at the same place, or every later field is read at the wrong position.
      writer.WriteOptimized(_Quantite)

      ' Sérialiser les données propres au noeud DtDebut.
      writer.WriteOptimized(_DtDebut)

      ' Sérialiser les données propres au noeud DtFin.
      writer.WriteOptimized(_DtFin)
    End Sub

    ''' <summary>
    ''' Désérialise les données propres à l'objet courant à l'aide de <paramref name="reader" />.
    ''' </summary>
    ''' <param name="reader">Objet à utiliser pour désérialiser les données
    '''   de l'objet.</param>
    ''' <param name="context">Objet dont l'utilisation est définie par l'implémentation de la méthode.
    '''   Ce paramètre peut être NOTHING en VB</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="reader" /> vaut
    '''   null (Nothing en VB).</exception>
    ''' <remarks>Cette procédure permet de mettre en oeuvre la sérialisation rapide
    ''' des objets grâce à la classe <see cref="Serialization.FastSerializer" />.
    ''' À noter qu'il est impératif que les méthodes <see cref="Me.InternalSerializeOwnedData" />
    ''' et <see cref="Me.InternalDeserializeOwnedData" /> écrivent et lisent les données
    ''' dans le même ordre.</remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, _
        ByVal context As Object)
      If reader Is Nothing Then Throw New ArgumentNullException("reader")

      ' Désérialiser les données de base.
      MyBase.InternalDeserializeOwnedData(reader, context)

      ' Désérialiser les données propres au noeud NumCheptel.
      With reader
        ' Reads follow the write order exactly: cheptel, type, quantity, start date, end date.
        ' Reordering either method breaks data already serialized by the other.
        _NumCheptel = .ReadOptimizedString()

        ' Désérialiser les données propres au noeud CdTypeVolaille.
        _CdTypeVolaille = .ReadOptimizedString()

        _Quantite = .ReadOptimizedDecimal()

        ' Désérialiser les données propres au noeud DtDebut.
        _DtDebut = .ReadOptimizedDateTime()

        ' Désérialiser les données propres au noeud DtFin.
        _DtFin = .ReadOptimizedDateTime()
      End With
    End Sub

    ''' <summary>
    ''' Retourner les données essentielles de la mise en place.
    ''' </summary>
    ''' <returns>Chaîne de caractères décrivant la mise en place.</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
      ' The dates are preformatted with ToShortDateString, so they follow the current culture
      ' whatever the pattern formatting does. An open end date prints as the short date of
      ' Date.MinValue. This text is embedded in the category error raised by
      ' ToDetailCotisationVolailleCollection.
      Return "[ID:{0}] - {1} - Type:{2} - Nb:{3} ({4} au {5})".ToFormatInvariant( _
          Me.IdCvoListeVolaille, Me.NumeroCheptel, Me.CodeTypeVolaille, _
          Me.Quantite, Me.DateDebut.ToShortDateString(), Me.DateFin.ToShortDateString())
    End Function
#End Region

#Region " Implémentation de ICopyable(Of CvoListeVolaille) "
    ''' <summary>
    ''' Retourner une copie de l'objet implémentant l'interface <see cref="ICopyable(Of T)" />.
    ''' </summary>
    ''' <returns>Nouvelle instance de l'objet <see cref="CvoListeVolaille" />.</returns>
    ''' <remarks></remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    Public Shadows Function Copy() As CvoListeVolaille _
        Implements ICopyable(Of CvoListeVolaille).Copy
      ' Shadows the base Copy so callers get this type without a cast; the copy is produced by
      ' CopyCore.
      Return MyBase.CopyCore(Of CvoListeVolaille)()
    End Function
#End Region

#Region " Implémentation de UpdatableDataEntity "
    ''' <summary>
    ''' Recharger les données depuis la base de données.
    ''' </summary>
    ''' <returns>Un objet <see cref="DataRow" /> contenant les données ou null (Nothing en VB).</returns>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        ' A reload reads the row by the current identifier, through the same procedure as
        ' ReadData.
        Return ReadData(Me.IdCvoListeVolaille)
      End Get
    End Property

    ''' <summary>
    ''' Obtenir l'objet <see cref="GallaTor.Data.SqlServerWorker"/>
    '''   permettant la mise à jour des données.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
      Get
        Return InterServicesDataWorker.NewInstance()
      End Get
    End Property

    ''' <summary>
    ''' Remplir l'objet à partir d'un objet <see cref="DataRow" />.
    ''' </summary>
    ''' <param name="dRow">Objet <see cref="DataRow" />.</param>
    ''' <param name="rowPosition">Position de l'objet <see cref="DataRow" /> dans la collection.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="dRow" /> vaut null (Nothing en VB).</exception>
    ''' <remarks></remarks>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
      If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

      ' The key goes through the base so that IdCvoListeVolaille, which reads
      ' DatabasePrimaryKeyValue, reflects the loaded row. CInt throws on DBNull, so the identifier
      ' column must not be null.
      Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdCvoListeVolaille")))

      ' Numéro de cheptel.
      _NumCheptel = dRow.Item("Cheptel").ToString()

      ' ct_cd_type_volaille
      _CdTypeVolaille = dRow.Item("TypeVolaille").ToString()

      ' CDec and CDate throw on DBNull, so Quantite and DtDebut must come back non-null; a NULL
      ' DtFin (no end) becomes Date.MinValue. A null cheptel or type, by contrast, becomes an
      ' empty string through ToString and is then caught by OnValidating.
      _Quantite = CDec(dRow.Item("Quantite"))

      ' Date du début de validité.
      _DtDebut = CDate(dRow.Item("DtDebut"))

      ' Date de fin de validité.
      _DtFin = If(dRow.IsNull("DtFin"), Date.MinValue, CDate(dRow.Item("DtFin")))
    End Sub

    ''' <summary>
    ''' Déclenche la validation de l'objet.
    ''' </summary>
    ''' <param name="e">Objet <see cref="ValidatingEventArgs" /> lié à l'événement.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="e" /> vaut null (Nothing en VB).</exception>
    ''' <remarks></remarks>
    Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")

      ' The base checks run first. The checks below still run when the base has already set
      ' Validated to False.
      MyBase.OnValidating(e)

      ' Numéro de cheptel obligatoire.
      If String.IsNullOrEmpty(_NumCheptel) Then
        ' Each rule shows its own message and exits, so only the first failing rule is reported.
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le numéro de cheptel de cette mise en place de volailles est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      ' Code type volaille obligatoire.
      If String.IsNullOrEmpty(_CdTypeVolaille) Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de volaille de cette mise en place de volailles est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      ' Quantité possible de 0
      If _Quantite < 0 Then
        ' Zero is a valid quantity; only negative values are refused.
        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La quantité de cette mise en place de volailles ne peut être inférieure à 0 !")
        e.Validated = False
        Exit Sub
      End If

      ' Date du début de validité obligatoire.
      If _DtDebut = Date.MinValue Then
        UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de début de validité de cette mise en place de volailles est obligatoire !")
        e.Validated = False
        Exit Sub
      End If

      ' Date de fin de validité supérieure à la date de début de validité.
      If _DtFin <> Date.MinValue AndAlso _DtFin <= _DtDebut Then
        ' An end date of Date.MinValue means no end and skips this rule; otherwise the end must be
        ' strictly later than the start. Example: start 1 March with end 1 March is refused, while
        ' end 2 March passes.
        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de fin de validité de cette mise en place de volailles ne peut être inférieure ou égale à la date de début de validité !")
        e.Validated = False
        Exit Sub
      End If

      ' Date de début et de fin de validité qui ne doivent pas entrer en chevauchement.
      If EstChevauchement(Me) Then
        ' The overlap test queries the database, so it runs last and only once every local rule
        ' has passed. An incomplete object never reaches the query.
        UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La période de validité de cette mise en place de volailles est incompatible avec les autres périodes de ce type de mise en place de volailles !")
        e.Validated = False
      End If
    End Sub
#End Region

#Region " Propriétés "
    ''' <summary>
    ''' Obtenir le libellé de l'identité de l'entité métier.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
      Get
        Return Me.IdCvoListeVolaille.ToNumberInvariantString()
      End Get
    End Property

    ''' <summary>
    ''' Obtenir le libellé du type de l'entité métier au pluriel.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Mise en place de volailles"
      End Get
    End Property

    ''' <summary>
    '''   Identifiant de la mise en place de l'objet dans la base de données de Facturation.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IdCvoListeVolaille() As Integer
      Get
        Return CInt(Me.DatabasePrimaryKeyValue)
      End Get
    End Property

    ''' <summary>
    '''   Numéro de cheptel.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NumeroCheptel() As String
      Get
        Return _NumCheptel
      End Get
      Set(ByVal value As String)
        ' Object.Equals treats Nothing and an empty string as different, so replacing Nothing with
        ' "" still raises both change events.
        If Object.Equals(_NumCheptel, value) Then Exit Property

        ' Changing is raised before the assignment and Changed after it, so listeners can read the
        ' old value first.
        MyBase.OnPropertyChanging(New String() {"NumeroCheptel"})
        _NumCheptel = value
        MyBase.OnPropertyChanged(New String() {"NumeroCheptel"})
      End Set
    End Property

    ''' <summary>
    '''   Code du type de volaille.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CodeTypeVolaille() As String
      Get
        Return _CdTypeVolaille
      End Get
      Set(ByVal value As String)
        If Object.Equals(_CdTypeVolaille, value) Then Exit Property

        MyBase.OnPropertyChanging(New String() {"CodeTypeVolaille"})
        _CdTypeVolaille = value
        MyBase.OnPropertyChanged(New String() {"CodeTypeVolaille"})
      End Set
    End Property

    ''' <summary>
    ''' Quantité de volailles.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Quantite() As Decimal
      Get
        Return _Quantite
      End Get
      Set(ByVal value As Decimal)
        ' The comparison is by decimal value, so 1.0 and 1.00 count as equal and raise no event.
        If Object.Equals(_Quantite, value) Then Exit Property

        MyBase.OnPropertyChanging(New String() {"Quantite"})
        _Quantite = value
        MyBase.OnPropertyChanged(New String() {"Quantite"})
      End Set
    End Property

    ''' <summary>
    '''   Date du début de validité.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DateDebut() As Date
      Get
        Return _DtDebut
      End Get
      Set(ByVal value As Date)
        ' Date equality includes the time of day, so the same day at another time counts as a
        ' change.
        If Object.Equals(_DtDebut, value) Then Exit Property

        MyBase.OnPropertyChanging(New String() {"DateDebut"})
        _DtDebut = value
        MyBase.OnPropertyChanged(New String() {"DateDebut"})
      End Set
    End Property

    ''' <summary>
    '''   Date de fin de validité.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DateFin() As Date
      Get
        Return _DtFin
      End Get
      Set(ByVal value As Date)
        If Object.Equals(_DtFin, value) Then Exit Property

        MyBase.OnPropertyChanging(New String() {"DateFin"})
        _DtFin = value
        MyBase.OnPropertyChanged(New String() {"DateFin"})
      End Set
    End Property
#End Region

#Region " Méthodes "
    ''' <summary>
    ''' Créer un objet <see cref="DetailCotisationVolaille" /> à partir de l'objet
    ''' <see cref="CvoListeVolaille" /> courant.
    ''' </summary>
    ''' <returns>Un objet <see cref="DetailCotisationVolaille" /> résultant de la conversion.</returns>
    ''' <remarks></remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    Public Function ToDetailCotisationVolaille() As DetailCotisationVolaille
      ' The conversion itself lives in DetailCotisationVolaille; the collection relies on it to
      ' find each item's category.
      Return New DetailCotisationVolaille(Me)
    End Function
#End Region

#Region " Méthodes Shared "
    ''' <summary>
    ''' Lire les données à partir de la base de données pour charger un objet selon ses propriétés
    '''   correspondant aux colonnes de la table associée.
    ''' </summary>
    ''' <param name="idCvoListeVolaille">Paramètre intervenant dans l'identification
    '''   de l'objet à charger.</param>
    ''' <returns>Un objet <see cref="DataRow" /> contenant les données associées
    '''   aux champs de la table de données concernée ou null (Nothing en VB).</returns>
    ''' <remarks></remarks>
    Private Shared Function ReadData(ByVal idCvoListeVolaille As Integer) As DataRow
      Return InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                            "dbo.sp_get_CVO_LISTE_VOLAILLE", _
                                                            New SqlParameter("@IdCvoListeVolaille", idCvoListeVolaille)
                                                           )
    End Function

    ''' <summary>
    ''' Tester si une ligne de la table <strong>cvo_liste_volaille</strong> entre en chevauchement avec
    '''   une autre ligne de cette même table.
    ''' </summary>
    ''' <param name="cvo">Objet <see cref="CvoListeVolaille" /> servant pour le contrôle de
    '''   chevauchement. L'objet peut être un objet en création ou un objet déja existant avec
    '''   modification de ses propriétés.</param>
    ''' <returns>Vrai si l'objet entre en chevauchement avec un autre objet de la même entité
    '''   métier, sinon Faux.</returns>
    ''' <exception cref="ArgumentNullException">Si <paramref name="cvo" /> est a Null (Nothing en VB).</exception>
    ''' <remarks></remarks>
    Public Shared Function EstChevauchement(ByVal cvo As CvoListeVolaille) As Boolean
      If cvo Is Nothing Then Throw New ArgumentNullException("cvo")

      Dim pIdCvoListeVolaille As New SqlParameter("@IdCvoListeVolaille", SqlDbType.Int)
      ' Cheptel is sent as Char(8) and the type as VarChar(4); values longer than these sizes are
      ' truncated when sent.
      Dim pCheptel As New SqlParameter("@Cheptel", SqlDbType.Char, 8)
      Dim pTypeVolaille As New SqlParameter("@TypeVolaille", SqlDbType.VarChar, 4)
      Dim pDtDebut As New SqlParameter("@DtDebut", SqlDbType.DateTime)
      Dim pDtFin As New SqlParameter("@DtFin", SqlDbType.DateTime)

      Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

      ' The identifier is sent with the edited values because the object may be new, or an
      ' existing row whose properties have changed.
      pIdCvoListeVolaille.Value = SqlServerWorker.FillParameter(cvo.IdCvoListeVolaille)
      pCheptel.Value = SqlServerWorker.FillParameter(cvo.NumeroCheptel)
      pTypeVolaille.Value = SqlServerWorker.FillParameter(cvo.CodeTypeVolaille)
      pDtDebut.Value = SqlServerWorker.FillParameter(cvo.DateDebut)
      pDtFin.Value = SqlServerWorker.FillParameter(cvo.DateFin)

      ' Retourner vrai s'il y a au moins un chevauchement (retour >= 1)
      Return CInt(wrk.ExecuteScalar(CommandType.StoredProcedure, _
                                    "dbo.sp_getchevauchement_CVO_LISTE_VOLAILLE", _
                                    pIdCvoListeVolaille, pCheptel, pTypeVolaille, pDtDebut, pDtFin _
                               )) > 0
    End Function
#End Region

  End Class
#End Region

#Region " CvoListeVolailleCollection "
  ''' <summary>
  ''' Collection d'objets <see cref="CvoListeVolaille" />.
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable> _
  Public NotInheritable Class CvoListeVolailleCollection : Inherits BaseUpdatableDataEntityCollection(Of CvoListeVolaille)

#Region " Constructeurs "
    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CvoListeVolailleCollection" />.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CvoListeVolailleCollection" />
    '''   (<see cref="SerializationInfo" /> et <see cref="StreamingContext" />) à partir
    '''   des informations sérialisées contenues dans <paramref name="info" /> en utilisant
    '''   le mode de sérialisation par défaut.
    ''' </summary>
    ''' <param name="info">Informations sérialisées à utiliser pour créer l'objet.</param>
    ''' <param name="context">Contexte de sérialisation courant.</param>
    ''' <exception cref="ArgumentNullException">Si <paramref name="info" /> vaut
    '''   null (Nothing en VB).</exception>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub
#End Region

#Region " Membres d'UpdatableDataEntityCollection "
    ''' <summary>
    ''' Obtenir l'objet <see cref="DBWorker" /> permettant la mise à jour des données.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
      Get
        Return InterServicesDataWorker.NewInstance
      End Get
    End Property
#End Region

#Region " Shared Methods "
    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CvoListeVolailleCollection" />.
    ''' </summary>
    ''' <returns>Une nouvelle instance de la classe <see cref="CvoListeVolailleCollection" />.</returns>
    ''' <remarks></remarks>
    Public Shared Function NewInstance() As CvoListeVolailleCollection
      Return New CvoListeVolailleCollection
    End Function

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CvoListeVolailleCollection" />
    ''' à partir d'une liste d'objets.
    ''' </summary>
    ''' <param name="queryResult">Collection d'objets servant à initialiser
    '''   les données de la nouvelle collection.</param>
    ''' <returns>Une nouvelle instance de la classe <see cref="CvoListeVolailleCollection" />.</returns>
    ''' <exception cref="ArgumentNullException">Si <paramref name="queryResult" /> vaut
    ''' null (Nothing en VB).</exception>
    ''' <remarks></remarks>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CvoListeVolaille)) As CvoListeVolailleCollection
      Dim col As CvoListeVolailleCollection = CvoListeVolailleCollection.NewInstance()
      col.InitializeCollection(queryResult)
      Return col
    End Function

    ''' <summary>
    ''' Charger la collection des mises en place de volailles de toutes périodes,
    '''   mais sans les cheptels avec les volailles associées.
    ''' </summary>
    ''' <returns>Une collection d'objets <see cref="CvoListeVolaille" />.</returns>
    ''' <remarks></remarks>
    Public Shared Function Load() As CvoListeVolailleCollection
      Return CvoListeVolailleCollection.LoadAll(Nothing)
    End Function

    ''' <summary>
    ''' Charger la collection des mises en place de volailles de toutes périodes,
    '''   mais sans les cheptels avec les volailles associées.
    ''' </summary>
    ''' <param name="handler">Procédure traitant les erreurs éventuelles survenant
    ''' lors du chargement et de l'enregistrement des données.</param>
    ''' <returns>Une collection d'objets <see cref="CvoListeVolaille" />.</returns>
    ''' <remarks></remarks>
    Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CvoListeVolailleCollection
      Return CvoListeVolailleCollection.LoadAll(handler)
    End Function

    Public Shared Function LoadCheptel(ByVal dtMin As Date, ByVal dtMax As Date) As CvoListeVolailleCollection
      ' A Nothing cheptel loads the period for all cheptels.
      Return CvoListeVolailleCollection.LoadChept(dtMin, dtMax, Nothing, Nothing)
    End Function

    Public Shared Function LoadCheptel(ByVal dtMin As Date, ByVal dtMax As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CvoListeVolailleCollection
      Return CvoListeVolailleCollection.LoadChept(dtMin, dtMax, Nothing, handler)
    End Function

    Public Shared Function LoadCheptel(ByVal dtMin As Date, ByVal dtMax As Date, ByVal numeroCheptel As IdentifiantTiers) As CvoListeVolailleCollection
      Return CvoListeVolailleCollection.LoadChept(dtMin, dtMax, numeroCheptel, Nothing)
    End Function

    Public Shared Function LoadCheptel(ByVal dtMin As Date, ByVal dtMax As Date, ByVal numeroCheptel As IdentifiantTiers, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CvoListeVolailleCollection
      Return CvoListeVolailleCollection.LoadChept(dtMin, dtMax, numeroCheptel, handler)
    End Function

    Public Shared Function LoadType(ByVal dtMin As Date, ByVal dtMax As Date) As CvoListeVolailleCollection
      ' The overloads without a type send "%", the same all-values marker LoadChept sends when no
      ' cheptel is given.
      Return CvoListeVolailleCollection.LoadTyp(dtMin, dtMax, "%", Nothing)
    End Function

    Public Shared Function LoadType(ByVal dtMin As Date, ByVal dtMax As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CvoListeVolailleCollection
      Return CvoListeVolailleCollection.LoadTyp(dtMin, dtMax, "%", handler)
    End Function

    Public Shared Function LoadType(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeVolaille As String) As CvoListeVolailleCollection
      Return CvoListeVolailleCollection.LoadTyp(dtMin, dtMax, typeVolaille, Nothing)
    End Function

    Public Shared Function LoadType(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeVolaille As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CvoListeVolailleCollection
      Return CvoListeVolailleCollection.LoadTyp(dtMin, dtMax, typeVolaille, handler)
    End Function
#End Region

#Region " Sérialisation "
    ''' <summary>
    ''' Remplir le paramètre <paramref name="info" /> des informations nécessaires
    ''' à la sérialisation de l'objet courant.
    ''' </summary>
    ''' <param name="info">Objet à remplir pour la sérialisation.</param>
    ''' <param name="context">Contexte afférent à la sérialisation.</param>
    ''' <remarks></remarks>
    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub
#End Region

#Region " Méthodes "
    ''' <summary>
    ''' Alimenter la collection d'objets <see cref="DetailCotisationVolailleCollection" />
    '''   à partir des objets <see cref="CvoListeVolaille" /> de la collection courante.
    ''' </summary>
    ''' <returns>Un objet avec les types de volailles regroupés par catégorie.</returns>
    ''' <exception cref="ArgumentNullException">Si <paramref name="typCot" /> vaut null (Nothing
    '''   en VB).</exception>
    ''' <remarks></remarks>
    ''' <CodeExtension>
    ''' OK
    ''' </CodeExtension>
    Public Function ToDetailCotisationVolailleCollection(ByVal typCot As TypeCotisation) As DetailCotisationVolailleCollection
      ' A null type is rejected before any work, even when the collection is empty.
      If typCot Is Nothing Then Throw New ArgumentNullException("typCot")

      ' Alimenter un dictionnary des types de volailles présents au sein du cheptel,
      '   avec comme clé la catégorie de volailles définie à l'ATM.
      Dim dic As New Dictionary(Of Integer, DetailCotisationVolaille)()

      ' Alimenter un HashSet avec les types de volailles de la cotisation,
      '   devant être prises en compte pour le coup dur.
      Dim hash As New HashSet(Of String)()

      ' Only types listed in the levy's coup dur details feed the coup dur total. HashSet.Add
      ' ignores repeats, so a type listed twice is still counted once.
      For Each det As TypeCotisationCoupDurVolailleDetail In typCot.DetailsCoupDurVolaille
        hash.Add(det.TypeVolaille)
      Next

      Dim qteCisseCoupDur As Decimal = 0

      ' Only ActiveItems take part in the totals.
      For Each cvo As CvoListeVolaille In Me.ActiveItems()
        Dim detCotVol As DetailCotisationVolaille = cvo.ToDetailCotisationVolaille()
        ' Items with zero quantity are left out entirely: they need no category and add nothing to
        ' the coup dur total.
        If detCotVol.Quantite > 0 Then
          ' Category 0 means none was found. One such item with a positive quantity stops the
          ' whole conversion with an exception, so no partial collection is returned.
          If detCotVol.CodeCategorieAtmVolaille = 0 Then
            Throw New InvalidOperationException( _
                "La catégorie A.T.M Volaille n'a pas pu être déterminée pour l'élément {0}. Celui-ci n'est pas pris en compte.".ToFormatInvariant(cvo.ToString()))
          End If
          ' One entry is kept per category; items sharing a category are combined with the +
          ' operator of DetailCotisationVolaille.
          If dic.ContainsKey(detCotVol.CodeCategorieAtmVolaille) Then
            dic(detCotVol.CodeCategorieAtmVolaille) += detCotVol
          Else
            dic.Add(detCotVol.CodeCategorieAtmVolaille, detCotVol)
          End If

          ' The coup dur total is keyed on the type code, not the category. Example: 100 and 50 of
          ' two types in one category, with only the first type listed for coup dur. The category
          ' entry combines both, while QuantiteCaisseCoupDur grows by 100 only.
          If hash.Contains(detCotVol.CodeTypeVolaille) Then
            qteCisseCoupDur += detCotVol.Quantite
          End If
        End If
      Next

      Dim col As DetailCotisationVolailleCollection = DetailCotisationVolailleCollection.NewInstance()
      ' Categories come out in the dictionary's enumeration order, with no sort by category code.
      col.Fill(True, dic.Values)
      col.QuantiteCaisseCoupDur = qteCisseCoupDur

      Return col
    End Function
#End Region

#Region " Procedures Shared "
    ''' <summary>
    ''' Charger les données de la collections à partir de la base de données selon
    '''   les champs et la clause WHERE correspondant à cette collection.
    ''' </summary>
    ''' <param name="handler">Procédure traitant les erreurs éventuelles survenant
    ''' lors du chargement et de l'enregistrement des données.</param>
    ''' <returns>Une collection d'objets <see cref="CvoListeVolaille" />.</returns>
    ''' <remarks></remarks>
    Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CvoListeVolailleCollection
      Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

      Dim col As CvoListeVolailleCollection = CvoListeVolailleCollection.NewInstance()
      ' Hooked before the query so the handler receives processing events from both the read and
      ' the Fill.
      BaseDataEntityCollection(Of CvoListeVolaille).ConnectDataProcessingEvents(col, wrk, handler)

      ' No filter is sent, so every placement of every period is returned.
      Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_CVO_LISTE_VOLAILLE_All")
      ' When GetDataTable returns Nothing, the load returns Nothing rather than an empty
      ' collection. The period loads behave the same way.
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, dt)
      End If

      BaseDataEntityCollection(Of CvoListeVolaille).DisconnectDataProcessingEvents(col, wrk, handler)

      Return col
    End Function

    ''' <summary>
    ''' Charger la collection des mises en place de volailles d'une période
    '''   et d'un cheptel principal ou de tous les cheptels.
    ''' </summary>
    ''' <param name="dtMin">Date minimum de la période à couvrir.</param>
    ''' <param name="dtMax">Date maximale de la période à couvrir.</param>
    ''' <param name="numeroCheptel">Numéro de l'identifiant d'une ligne de la table
    ''' <strong>ct_cheptel_cot</strong> ou null (Nothing en VB).</param>
    ''' <param name="handler">Procédure traitant les erreurs éventuelles survenant
    ''' lors du chargement et de l'enregistrement des données.</param>
    ''' <returns>Une collection d'objets <see cref="CvoListeVolaille" />.</returns>
    ''' <remarks></remarks>
    Private Shared Function LoadChept(ByVal dtMin As Date, ByVal dtMax As Date, ByVal numeroCheptel As IdentifiantTiers, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CvoListeVolailleCollection
      Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

      Dim col As CvoListeVolailleCollection = CvoListeVolailleCollection.NewInstance()
      BaseDataEntityCollection(Of CvoListeVolaille).ConnectDataProcessingEvents(col, wrk, handler)

      ' When no identifier is given, "%" is sent so every cheptel is matched; otherwise only its
      ' Numero is sent.
      Dim idc As String = If(numeroCheptel Is Nothing, "%", numeroCheptel.Numero)

      ' Both bounds are sent as given; nothing checks that dtMin precedes dtMax.
      Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_CVO_LISTE_VOLAILLE_PeriodeCheptel", _
          New SqlParameter("@DtMin", dtMin), _
          New SqlParameter("@DtMax", dtMax), _
          New SqlParameter("@Cheptel", idc))
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, dt)
      End If

      BaseDataEntityCollection(Of CvoListeVolaille).DisconnectDataProcessingEvents(col, wrk, handler)

      Return col
    End Function

    ''' <summary>
    ''' Charger la collection des mises en place de volailles d'une période
    '''   et d'un type de volailles.
    ''' </summary>
    ''' <param name="dtMin">Date minimum de la période à couvrir.</param>
    ''' <param name="dtMax">Date maximale de la période à couvrir.</param>
    ''' <param name="typeVolaille">Code du type de volailles ou null (Nothing en VB).</param>
    ''' <param name="handler">Procédure traitant les erreurs éventuelles survenant
    ''' lors du chargement et de l'enregistrement des données.</param>
    ''' <returns>Une collection d'objets <see cref="CvoListeVolaille" />.</returns>
    ''' <remarks></remarks>
    Private Shared Function LoadTyp(ByVal dtMin As Date, ByVal dtMax As Date, ByVal typeVolaille As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CvoListeVolailleCollection
      Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()

      Dim col As CvoListeVolailleCollection = CvoListeVolailleCollection.NewInstance()
      BaseDataEntityCollection(Of CvoListeVolaille).ConnectDataProcessingEvents(col, wrk, handler)

      ' The type code is sent as given; callers wanting every type use the overloads that send
      ' "%".
      Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_CVO_LISTE_VOLAILLE_PeriodeType", _
          New SqlParameter("@DtMin", dtMin), _
          New SqlParameter("@DtMax", dtMax), _
          New SqlParameter("@TypeVolaille", typeVolaille))
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, False, dt)
      End If

      BaseDataEntityCollection(Of CvoListeVolaille).DisconnectDataProcessingEvents(col, wrk, handler)

      Return col
    End Function
#End Region

  End Class
#End Region

End Namespace
