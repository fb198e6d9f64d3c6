' Section is a persisted business entity for one section of a breed group (CdGroupe) in a
' manifestation, together with SectionCollection, which loads the sections of a group. A Section
' is filled from a DataRow returned by stored procedures, checked in OnValidating, and saved
' through ede.Action_MANELV_SECTION. On insert, the new IdSection is read back from an output
' parameter. Its fields also travel through a fast binary serializer whose write and read orders
' must stay identical. SectionCollection can put a synthetic "ALL" section with key -99 ahead of
' the loaded rows, and it renumbers and saves the real sections whenever an item is moved.
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports GallaTor.Data.SqlServer
Imports Lordaren.Elevage.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions

Namespace Objets.ManifElevage

  ''' <summary>
  ''' Objet métier Section d'une manifestation relative à un Groupe de races.
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable()>
  Public NotInheritable Class Section
    Inherits EdeUpdatableDataEntity
    Implements GallaTor.Objets.Core.ICopyable(Of Section)

#Region " Constructeurs "

    ''' <summary>
    ''' Constructeur d'une nouvelle instance (élément inexistant)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
      MyBase.New
    End Sub

    ''' <summary>
    ''' Constructeur d'une objet rempli à partir d'un objet DataRow
    ''' </summary>
    ''' <param name="dRow">Objet datarow contenant les données d'un élément</param>
    ''' <param name="rowPosition">position de l'objet réel dans dRow</param>
    ''' <remarks></remarks>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      ' Private, and called only by Load, which always passes row position 1.
      MyBase.New(dRow, rowPosition)
    End Sub

#End Region

#Region " Sérialisation binaire "

    ' Nécessaire lors de l'élévation de niveau de sécurité de Partial trust à Full Trust
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      ' Binary serialization constructor; the base class restores the state written by
      ' GetObjectData.
      MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Sérialize les données propres à l'entité
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      ' Base data is written first and the entity's own fields follow. The field order and types
      ' here must match InternalDeserializeOwnedData exactly, or every later field is read from
      ' the wrong position.
      MyBase.InternalSerializeOwnedData(writer, context)

      writer.WriteOptimized(_CdGroupe)
      writer.WriteOptimized(_NumOrdre)
      writer.WriteOptimized(_Description)
      writer.WriteOptimized(_CodeCategorie)
      ' The enum is written as its Int32 value and cast back to Belterex.Sexe on read.
      writer.WriteOptimized(CInt(_Sexe))
      ' Lactation bounds are Int16 fields, so the reader uses ReadOptimizedInt16 for them.
      ' Changing a field's type means changing both sides.
      writer.WriteOptimized(_NumLactationMin)
      writer.WriteOptimized(_NumLactationMax)
      writer.WriteOptimized(_AgeMinimum)
      writer.WriteOptimized(_AgeMaximum)

    End Sub
    ''' <summary>
    ''' Dé-Sérialize les données propres à l'entité
    ''' </summary>
    ''' <param name="reader"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
      If reader Is Nothing Then Throw New ArgumentNullException("reader")
      ' Reads the fields in the same order and with the same widths that
      ' InternalSerializeOwnedData wrote them.
      MyBase.InternalDeserializeOwnedData(reader, context)

      With reader
        _CdGroupe = .ReadOptimizedInt32()
        _NumOrdre = .ReadOptimizedInt32()
        _Description = .ReadOptimizedString()
        _CodeCategorie = .ReadOptimizedString()
        _Sexe = CType(.ReadOptimizedInt32(), Belterex.Sexe)
        _NumLactationMin = .ReadOptimizedInt16()
        _NumLactationMax = .ReadOptimizedInt16()
        _AgeMinimum = .ReadOptimizedInt32()
        _AgeMaximum = .ReadOptimizedInt32()

      End With

    End Sub

    ''' <summary>
    ''' Crée une copie de l'objet courant
    ''' </summary>
    ''' <returns>un nouvel objet de type Section, copie de l'objet courant</returns>
    ''' <remarks></remarks>
    Public Function Copy() As Section Implements ICopyable(Of Section).Copy
      ' The copy comes from the base CopyCore and is cast back to Section.
      Return CType(CopyCore(), Section)
    End Function

#End Region

#Region " Validation de l'état de l'objet "

    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
      Get
        ' Reloading re-reads the row for the current IdSection, using the same stored procedure as
        ' Load.
        Return ReadData(IdSection)
      End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
      If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

      ' The key comes from the IdSection column. CInt requires that column to be non-null.
      SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdSection")))
      _CdGroupe = CInt(dRow("CdGroupe"))
      _NumOrdre = CInt(dRow("NumOrdre"))
      ' A DBNull description becomes an empty string through ToString, which OnValidating then
      ' rejects as missing.
      _Description = dRow("Description").ToString
      _CodeCategorie = dRow("Categorie").ToString
      ' Sexe is stored as its numeric value. InternalSaveEntityToDatabase sends it back as the
      ' text of that number, so it round-trips through CInt.
      _Sexe = CType(CInt(dRow("Sexe")), Belterex.Sexe)
      _NumLactationMin = CShort(dRow("NumLactationMin"))
      _NumLactationMax = CShort(dRow("NumLactationMax"))
      ' A null age becomes 0, and 0 means "no bound" everywhere else in this class: validation
      ' ignores it and the Libelle properties show it blank.
      _AgeMinimum = If(dRow.IsNull("AgeMinimum"), 0, CInt(dRow("AgeMinimum")))
      _AgeMaximum = If(dRow.IsNull("AgeMaximum"), 0, CInt(dRow("AgeMaximum")))
    End Sub

    ''' <summary>
    ''' Enregistrement par ede.Action_MANELV_SECTION ; une insertion relit l'IdSection créé.
    ''' </summary>
    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
      ' @IdSection is InputOutput. On insert it is sent as DBNull and the procedure's output
      ' supplies the new key; in other modes the current IdSection is sent.
      Dim pIdSection As New SqlParameter("@IdSection", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdSection))}
      ' Parameters are declared with fixed sizes: @MODE Char(1), @Description VarChar(60),
      ' @Categorie Char(2) and @Sexe Char(1). Sexe goes as the text of its numeric value.
      Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "ede.Action_MANELV_SECTION",
        New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
        pIdSection,
        New SqlParameter("@CdGroupe", SqlDbType.Int) With {.Value = FillParameter(_CdGroupe)},
        New SqlParameter("@NumOrdre", SqlDbType.Int) With {.Value = FillParameter(_NumOrdre)},
        New SqlParameter("@Description", SqlDbType.VarChar, 60) With {.Value = FillParameter(_Description)},
        New SqlParameter("@Categorie", SqlDbType.Char, 2) With {.Value = FillParameter(_CodeCategorie)},
        New SqlParameter("@Sexe", SqlDbType.Char, 1) With {.Value = FillParameter(CStr(CInt(_Sexe)))},
        New SqlParameter("@NumLactationMin", SqlDbType.SmallInt) With {.Value = FillParameter(_NumLactationMin)},
        New SqlParameter("@NumLactationMax", SqlDbType.SmallInt) With {.Value = FillParameter(_NumLactationMax)},
        New SqlParameter("@AgeMinimum", SqlDbType.Int) With {.Value = FillParameter(_AgeMinimum)},
        New SqlParameter("@AgeMaximum", SqlDbType.Int) With {.Value = FillParameter(_AgeMaximum)}))
      ' The new key is copied from the output parameter only when the save succeeded and the mode
      ' was an insert.
      If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdSection.Value))
      Return ok
    End Function

    Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
      ' The base validation runs first. The ElseIf chain that follows reports only the first
      ' failing rule, so each validation shows at most one warning.
      MyBase.OnValidating(e)
      If e Is Nothing Then Throw New ArgumentNullException("e")

      If _CdGroupe = 0 Then
        GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code du groupe de race est obligatoire !")
        e.Validated = False
      ElseIf _NumOrdre = 0 Then
        GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'ordre de tri est obligatoire !")
        e.Validated = False
      ElseIf String.IsNullOrEmpty(_Description) Then
        GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La description de la section est obligatoire !")
        e.Validated = False
      ElseIf _CodeCategorie Is Nothing Then
        GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La categorie de la section est obligatoire !")
        e.Validated = False
      ElseIf _NumLactationMin <> 0 And _NumLactationMax <> 0 AndAlso _NumLactationMax < _NumLactationMin Then
        GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieNonValide, "Le numéro de lactation maximum d'une section ne peut être inférieur au numéro de lactaction minimum !")
        e.Validated = False
      ElseIf _AgeMinimum <> 0 And _AgeMaximum <> 0 AndAlso _AgeMaximum < _AgeMinimum Then
        GallaTor.UI.Core.UserMessage.MessageWarning(WarnTitleSaisieNonValide, "L'âge maximum d'une section ne peut être inférieur à l'âge minimum !")
        e.Validated = False
      End If
    End Sub

#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Retourne l'identité de l'entité métier
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
      Get
        Return IdSection.ToNumberInvariantString
      End Get
    End Property

    ''' <summary>
    ''' Retourne le libellé du type d'objet métier implémenté dans l'entité spécifique
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Section d'une manifestation"
      End Get
    End Property

    Public ReadOnly Property IsAllSection() As Boolean
      Get
        ' True only for the synthetic section built by AllSection, whose key is forced to -99.
        Return IdSection = _IDSECTION_ALL
      End Get
    End Property

#Region " Propriétés normales "

    Public ReadOnly Property IdSection() As Integer
      Get
        ' The identifier is the base entity's primary key, converted to Integer.
        Return CInt(DatabasePrimaryKeyValue)
      End Get
    End Property

    Private _CdGroupe As Integer
    Public Property CodeGroupe() As Integer
      Get
        Return _CdGroupe
      End Get
      Set(ByVal value As Integer)
        ' Each setter raises its change notifications only when the value really differs. It also
        ' names the derived properties that depend on it, so a binding also refreshes GroupeRace
        ' here.
        If Not Object.Equals(_CdGroupe, value) Then
          OnPropertyChanging("CodeGroupe", "GroupeRace")
          _CdGroupe = value
          OnPropertyChanged("CodeGroupe", "GroupeRace")
        End If
      End Set
    End Property

    Public ReadOnly Property GroupeRace() As Groupe
      Get
        ' No caching: each read of GroupeRace calls Groupe.Load again with the current code.
        Return Groupe.Load(_CdGroupe)
      End Get
    End Property

    ''' <summary>
    ''' Indique si le catalogue a été emis pour le groupe racial associé à cette section
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property CatalgogueEnvoye() As Boolean
      Get
        Dim grp As Groupe = Me.GroupeRace
        ' A group that cannot be loaded counts as a catalogue not yet sent.
        If grp Is Nothing Then Return False
        Return grp.CatalogueEnvoye
      End Get
    End Property

    Private _NumOrdre As Integer
    Public Property NumOrdre() As Integer
      Get
        Return _NumOrdre
      End Get
      Set(ByVal value As Integer)
        If Not Object.Equals(_NumOrdre, value) Then
          OnPropertyChanging("NumOrdre")
          _NumOrdre = value
          OnPropertyChanged("NumOrdre")
        End If
      End Set
    End Property

    Private _Description As String
    Public Property Description() As String
      Get
        Return _Description
      End Get
      Set(ByVal value As String)
        If Not Object.Equals(_Description, value) Then
          ' LibelleSectionComplet is built from Description, so it is notified too.
          OnPropertyChanging("Description", "LibelleSectionComplet")
          _Description = value
          OnPropertyChanged("Description", "LibelleSectionComplet")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Retourne le libellé complet de la section
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property LibelleSectionComplet() As String
      Get
        ' Example: NumOrdre 3 with Description "Génisses" gives "Section 3 : Génisses".
        Return "Section {0} : {1}".ToFormatInvariant(_NumOrdre, _Description)
      End Get
    End Property

    Private _CodeCategorie As String
    Public Property CodeCategorie() As String
      Get
        Return _CodeCategorie
      End Get
      Set(ByVal value As String)
        ' Values unknown to CategorieExists are dropped silently: the field keeps its old value
        ' and no notification is raised. AllSection's "--" goes through this same check.
        If CategorieBovinPresente.CategorieExists(value) AndAlso
         Not Object.Equals(_CodeCategorie, value) Then
          OnPropertyChanging("CodeCategorie", "Categorie", "LibelleCategorie")
          _CodeCategorie = value
          OnPropertyChanged("CodeCategorie", "Categorie", "LibelleCategorie")
        End If
      End Set
    End Property

    Public ReadOnly Property Categorie() As CategorieBovinPresente
      Get
        ' The category object is looked up from the code on each read and is not stored.
        Return CategorieBovinPresente.GetCategorie(_CodeCategorie)
      End Get
    End Property

    Public ReadOnly Property LibelleCategorie() As String
      Get
        Dim _cat As CategorieBovinPresente = Me.Categorie
        ' An unknown or unset category code gives an empty label rather than Nothing.
        If _cat IsNot Nothing Then
          Return _cat.Libelle
        Else
          Return String.Empty
        End If
      End Get
    End Property

    Private _Sexe As Belterex.Sexe
    Public Property Sexe() As Belterex.Sexe
      Get
        Return _Sexe
      End Get
      Set(ByVal value As Belterex.Sexe)
        If Not Object.Equals(_Sexe, value) Then
          OnPropertyChanging("Sexe", "SexeLibelle")
          _Sexe = value
          OnPropertyChanged("Sexe", "SexeLibelle")
        End If
      End Set
    End Property

    Public ReadOnly Property SexeLibelle() As String
      Get
        ' None is shown as "[Tous]", meaning no sex restriction. Any value outside the three
        ' handled cases shows "## ERROR ##".
        Select Case _Sexe
          Case Belterex.Sexe.None
            Return "[Tous]"
          Case Belterex.Sexe.Male
            Return "Mâle"
          Case Belterex.Sexe.Female
            Return "Femelle"
          Case Else
            Return "## ERROR ##"
        End Select
      End Get
    End Property

    Public ReadOnly Property LibelleNumeroLactationMinimum() As String
      Get
        ' Zero means no lower bound, so it is shown as blank instead of "0".
        If _NumLactationMin = 0 Then Return String.Empty
        Return _NumLactationMin.ToNumberString
      End Get
    End Property

    Private _NumLactationMin As Int16
    Public Property NumeroLactationMinimum() As Int16
      Get
        Return Me._NumLactationMin
      End Get
      Set(ByVal value As Int16)
        If Not Object.Equals(_NumLactationMin, value) Then
          OnPropertyChanging("NumeroLactationMinimum", "LibelleNumeroLactationMinimum")
          _NumLactationMin = value
          OnPropertyChanged("NumeroLactationMinimum", "LibelleNumeroLactationMinimum")
        End If
      End Set
    End Property

    Public ReadOnly Property LibelleNumeroLactationMaximum() As String
      Get
        ' Zero means no upper bound and is shown blank.
        If _NumLactationMax = 0 Then Return String.Empty
        Return _NumLactationMax.ToNumberString
      End Get
    End Property

    Private _NumLactationMax As Int16
    Public Property NumeroLactationMaximum() As Int16
      Get
        Return Me._NumLactationMax
      End Get
      Set(ByVal value As Int16)
        If Not Object.Equals(_NumLactationMax, value) Then
          OnPropertyChanging("NumeroLactationMaximum", "LibelleNumeroLactationMaximum")
          _NumLactationMax = value
          OnPropertyChanged("NumeroLactationMaximum", "LibelleNumeroLactationMaximum")
        End If
      End Set
    End Property

    Public ReadOnly Property LibelleAgeMinimum() As String
      Get
        ' Zero means no minimum age and is shown blank.
        If _AgeMinimum = 0 Then Return String.Empty
        Return _AgeMinimum.ToNumberString
      End Get
    End Property

    Private _AgeMinimum As Int32
    Public Property AgeMinimum() As Int32
      Get
        Return _AgeMinimum
      End Get
      Set(ByVal value As Int32)
        If Not Object.Equals(_AgeMinimum, value) Then
          OnPropertyChanging("AgeMinimum", "LibelleAgeMinimum")
          _AgeMinimum = value
          OnPropertyChanged("AgeMinimum", "LibelleAgeMinimum")
        End If
      End Set
    End Property

    Public ReadOnly Property LibelleAgeMaximum() As String
      Get
        ' Zero means no maximum age and is shown blank.
        If _AgeMaximum = 0 Then Return String.Empty
        Return _AgeMaximum.ToNumberString
      End Get
    End Property
    Private _AgeMaximum As Int32
    Public Property AgeMaximum() As Int32
      Get
        Return _AgeMaximum
      End Get
      Set(ByVal value As Int32)
        If Not Object.Equals(_AgeMaximum, value) Then
          OnPropertyChanging("AgeMaximum", "LibelleAgeMaximum")
          _AgeMaximum = value
          OnPropertyChanged("AgeMaximum", "LibelleAgeMaximum")
        End If
      End Set
    End Property

    Public ReadOnly Property EstUtilise() As Boolean
      Get
        ' Queries the database on every read through IsUsed.
        Return Section.IsUsed(Me)
      End Get
    End Property

    Public ReadOnly Property NombreBovinsAffectes() As Integer
      Get
        ' Counts the assigned bovines with a database call on every read.
        Return BovinPresente.GetCount(Me)
      End Get
    End Property
#End Region
#End Region

#Region " Méthodes "

    ''' <summary>
    ''' Force le paramétrage de l'objet en section ALL
    ''' (animaux dans la manifestation, utilisable dans les exports et les éditions)
    ''' </summary>
    ''' <remarks>Ce paramétrage n'est pas idopotent</remarks>
    Private Sub SetAsSectionAll()
      ' Forces the key to -99 so that IsAllSection becomes true.
      SetObjectDatabasePrimaryKeyValue(_IDSECTION_ALL, True)
    End Sub


#End Region

#Region " Fonctions statiques "

    ''' <summary>
    ''' Identifiant d'objet "ALL" utilisé dans certains exports
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _IDSECTION_ALL As Integer = -99
    ''' <summary>
    ''' Lire un enregistrement en relation avec Section
    ''' </summary>
    ''' <param name="idSection">Numéro de la Section</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function ReadData(ByVal idSection As Integer) As System.Data.DataRow
      ' Uses a new data worker for each call. Load depends on a missing section coming back as
      ' Nothing.
      Return EdeDataWorker.NewInstance.GetDataRow(System.Data.CommandType.StoredProcedure, _
                                   "ede.sp_get_MANELV_SECTION_Id", New SqlParameter("@IdSection", idSection))
    End Function

    ''' <summary>
    ''' Charger l'objet Section depuis la source de données
    ''' </summary>
    ''' <param name="idSection">Identifiant de l'objet recherché</param>
    ''' <returns>Retourne l'objet chargé ou Nothing si l'objet n'est pas trouvé</returns>
    ''' <remarks></remarks>
    Public Shared Function Load(ByVal idSection As Integer) As Section
      Dim dRow As DataRow = ReadData(idSection)
      ' An unknown id returns Nothing instead of throwing.
      If dRow Is Nothing Then
        Return Nothing
      End If
      Return New Section(dRow, 1)
    End Function

    ''' <summary>
    ''' Est ce que l'objet est associé à au moins une manifestation
    ''' </summary>
    ''' <param name="sect">Objet à étudier</param>
    ''' <returns>True si au moins une manifestation utilise Section</returns>
    ''' <remarks></remarks>
    Public Shared Function IsUsed(ByVal sect As Section) As Boolean
      If sect Is Nothing Then Throw New ArgumentNullException("sect")
      ' The stored procedure's scalar is read as a count, and any value above zero means the
      ' section is in use.
      Return CInt(EdeDataWorker.NewInstance.ExecuteScalar(System.Data.CommandType.StoredProcedure, "ede.sp_getused_MANELV_SECTION", _
                                                          New SqlParameter("@IdSection", sect.IdSection))) > 0
    End Function

    ''' <summary>
    ''' Créer une section ALL (tous animaux d'un groupe) dans une manifestation
    ''' </summary>
    ''' <param name="grp">Groupe de race de la manifestation</param>
    ''' <returns>Une section ALL</returns>
    ''' <remarks>Certaines éditions nécessitent une section ALL pour affichage de tous les animaux d'un groupe</remarks>
    Public Shared Function AllSection(ByVal grp As Groupe) As Section
      ' A null group gives Nothing here, unlike IsUsed and InternalLoad, which throw.
      If grp Is Nothing Then Return Nothing
      ' The values pass through the normal setters, so "--" is kept only if CategorieExists
      ' accepts it. NumOrdre 0 would fail the ordering rule in OnValidating.
      Dim _sect As New Section With {.CodeGroupe = grp.IdGroupe, .Description = "[Tous les animaux]",
                                     .NumOrdre = 0, .CodeCategorie = "--", .Sexe = Belterex.Sexe.None}

      ' The key is forced only after the initializer has run, so the setters above act on an
      ' ordinary new entity.
      Call _sect.SetAsSectionAll()
      Return _sect
    End Function

#End Region

  End Class

  ''' <summary>
  ''' Mise à disposition d'objets métiers du type Section
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable()>
  Public NotInheritable Class SectionCollection
    Inherits BaseEdeUpdatableDataEntityCollection(Of Section)
#Region " Constructeurs  "

    ''' <summary>
    ''' Private; instances come from NewInstance.
    ''' </summary>
    Private Sub New()
      MyBase.New()
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region "  Surcharges  "

    Public Overrides Sub MoveItem(item As Section, direction As GallaTor.Objets.Core.CollectionItemMovingDirection)
      ' The base moves the item first, then the positions of all items are rewritten and saved.
      MyBase.MoveItem(item, direction)
      Me.Renumeroter()
    End Sub

    Public Sub Renumeroter()
      ' Every real section is renumbered and saved, not just the moved one. Example: with four items,
      ' moving the third to the top gives them 1, 2, 3, 4 in their new order.
      Dim delta As New SectionCollection
      Dim numOrdre As Integer = 0
      For idxItems As Integer = 0 To Items.Count - 1
        ' The ALL section takes no number and never enters the save batch, so its -99 key is not
        ' written.
        If Items(idxItems).IsAllSection Then Continue For
        numOrdre += 1
        Items(idxItems).NumOrdre = numOrdre
        delta.Add(Items(idxItems))
      Next
      ' Saves the whole renumbered batch in one call on the temporary collection.
      delta.SaveToDatabase()
    End Sub


#End Region

#Region " Fonctions statiques "

    ''' <summary>
    ''' Créer une nouvelle instance vide
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewInstance() As SectionCollection
      ' Returns an empty collection.
      Return New SectionCollection
    End Function

    ''' <summary>
    ''' Créer une nouvelle instance avec données
    ''' </summary>
    ''' <param name="queryResult"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Section)) As SectionCollection
      Dim entCol As SectionCollection = SectionCollection.NewInstance
      ' Fills the new collection from the given sections.
      entCol.InitializeCollection(queryResult)
      Return entCol
    End Function

    ''' <summary>
    ''' Charger la collection d'objets métiers associés à un groupe de manifestation ELevage
    ''' </summary>
    ''' <param name="grp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Load(ByVal grp As Groupe, ByVal withAllSection As Boolean) As SectionCollection
      ' Loads without a progress handler.
      Return InternalLoad(grp, withAllSection, Nothing)
    End Function

    ''' <summary>
    ''' Charger la collection d'objets métiers associés à un groupe de manifestation Elevage
    ''' </summary>
    ''' <param name="grp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Load(ByVal grp As Groupe, ByVal withAllSection As Boolean, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As SectionCollection
      Return InternalLoad(grp, withAllSection, handler)
    End Function

    Private Shared Function InternalLoad(ByVal grp As Groupe, ByVal withAllSection As Boolean, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As SectionCollection
      ' A null group is rejected here, while Section.AllSection returns Nothing for one.
      If grp Is Nothing Then Throw New ArgumentNullException("grp")

      Dim _worker As EdeDataWorker = EdeDataWorker.NewInstance
      Dim entCol As SectionCollection = SectionCollection.NewInstance
      ' Events are connected before the query so the handler can follow the load. They are
      ' disconnected after both branches below.
      ConnectDataProcessingEvents(entCol, _worker, handler)

      ' Chargement des données
      Dim dTable As DataTable = _worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, _
                                                     "ede.sp_getcol_MANELV_SECTION_Groupe", _
                                                     New SqlParameter("@CdGroupe", grp.IdGroupe))

      ' When no table comes back, the result is Nothing rather than an empty collection.
      If dTable Is Nothing Then
        entCol = Nothing
      Else
        If withAllSection Then
          ' The ALL section is added before the rows are filled in, and only when withAllSection
          ' is True.
          Dim _allSect As Section = Section.AllSection(grp)
          entCol.Add(_allSect)
        End If
        entCol.Fill(False, dTable)
      End If
      DisconnectDataProcessingEvents(entCol, _worker, handler)
      Return entCol
    End Function

#End Region
  End Class
End Namespace
