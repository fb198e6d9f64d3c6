Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets

Namespace Objets
''' <summary>
''' Décrit les prestations pour lesquelles aucune facture n'a été éditée depuis au moins 36 mois.<br />
''' Le critère d'affectation des prestations à cette liste est : Prestation avec au moins une adhésion non
''' annulée et échue et pour laquelle aucune facture (hors factures d'annulation) n'a été éditée depuis au moins
''' 36 mois.
''' </summary>
<Serializable()> _
Public NotInheritable Class AttenteFacturation
   Inherits DataEntity
   Implements ICopyable(Of AttenteFacturation)

#Region "Constructeur"
   ''' <summary>
   ''' Constructeur de base.
   ''' </summary>
   Public Sub New()
      ' Creates an empty state; the data is only filled from a database row.
      MyBase.New()
   End Sub
   ''' <summary>
   ''' Constructeur initialisant les données depuis les données issues de la base de données.
   ''' </summary>
   ''' <param name="dRow">Données source de l'objet issues de la base de données.</param>
   ''' <param name="rowPosition">Position de l'objet dans la DataTable d'origine.</param>
   Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      MyBase.New(dRow, rowPosition)
   End Sub
#End Region

#Region "Sérialisation"
   ''' <summary>Constructeur de désérialisation pour le remoting (cf. ISerializable)</summary>
   Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
      MyBase.New(info, context)
   End Sub
   ''' <summary>Sérialise les données spécifiques de l'objet pour le Remoting</summary>
   <System.Security.SecurityCritical()> _
   Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
   End Sub
   ''' <summary>
   ''' Serialisation rapide de données spécifiques à cette classe.
   ''' </summary>
   Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
      If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
      MyBase.InternalSerializeOwnedData(writer, context)
      With writer
         ' The order and the write methods must match InternalDeserializeOwnedData field for
         ' field, or every field after a mismatch is read wrongly.
         .WriteOptimized(_CdPrestation)
         .WriteOptimized(_NbFactures)
         .WriteOptimized(_TypeFacture)
         .WriteOptimized(_LibTypeFacture)
         .WriteOptimized(_CdAnnee)
         .WriteObject(_Annee)
         ' The loaded flag is sent with the invoices, so a deserialised object does not reload
         ' invoices it already carried.
         .Write(_Loaded_Factures)
         .WriteObject(_Factures)
      End With
   End Sub
   ''' <summary>
   ''' Déserialisation rapide de données spécifiques à cette classe.
   ''' </summary>
   Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
      If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
      MyBase.InternalDeserializeOwnedData(reader, context)
      With reader
         _CdPrestation = .ReadOptimizedInt32()
         _NbFactures = .ReadOptimizedInt32()
         _TypeFacture = .ReadOptimizedString()
         _LibTypeFacture = .ReadOptimizedString()
         _CdAnnee = .ReadOptimizedString()
         ' ReadObject gives back Nothing when Nothing was written, and DirectCast accepts Nothing.
         _Annee = DirectCast(.ReadObject(), Annee)
         _Loaded_Factures = .ReadBoolean()
         _Factures = DirectCast(.ReadObject(), FactureCollection)
      End With
   End Sub
#End Region

#Region "Copie"
   ''' <summary>Retourne une copie de cet objet.</summary>
   Public Shadows Function Copy() As AttenteFacturation Implements ICopyable(Of AttenteFacturation).Copy
      Return CopyCore()
   End Function
#End Region

#Region "Accesseurs aux données de la base de données"
   ''' <summary>Retourne la ligne de données de cette instance de la classe <see cref="AttenteFacturation" />.</summary>
   Protected Overrides ReadOnly Property ReloadDataRow As DataRow
      Get
         ' Reloading is not supported and always throws; the Return below only satisfies the
         ' property signature.
         ThrowNoReloadSupportException()
         Return Nothing
      End Get
   End Property
#End Region

#Region "Remplissage de l'objet depuis une ligne de données de la base de données"
   ''' <summary>
   ''' Rempli l'objet <see cref="AttenteFacturation" /> depuis une ligne de données de la base de données.
   ''' </summary>
   ''' <param name="dRow">Ligne de la table de données d'origine.</param>
   ''' <param name="rowPosition">La position de la ligne de données.</param>
   ''' <remarks>La position de la ligne de données est utilisée pour identifier les messages d'erreur.<br />
   ''' Dans le cas où cette procédure de remplissage n'est pas utilisée dans un contexte de chargement multiple d'objets, 
   ''' il suffit de passer la valeur 1 pour ce paramètre <paramref name="rowPosition" />.</remarks>
   Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
      If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")
      ' IdPrestation must not be null, while a null NbFactures becomes 0.
      _CdPrestation = CInt(dRow("IdPrestation"))
      _NbFactures = If(dRow.IsNull("NbFactures"), 0, CInt(dRow("NbFactures")))
      ' A null CdAnnee becomes String.Empty through DBNull.ToString, and that value is passed to
      ' Annee.
      _CdAnnee = dRow("CdAnnee").ToString()
      _Annee = New Annee(_CdAnnee)
      _TypeFacture = dRow("TypeFact").ToString()
      ' Without an invoice type the label is left empty and the dictionary is not consulted.
      If (Not String.IsNullOrEmpty(_TypeFacture)) Then
         Dim dic As TypeFactureDictionary = TypeFactureDictionary.NewInstance()
         _LibTypeFacture = dic(_TypeFacture).LibRef
      Else : _LibTypeFacture = String.Empty
      End If
      ' Invoices are not loaded with the row; they load on the first read of Factures.
      _Loaded_Factures = False
   End Sub
#End Region

#Region "Propriétés"
   ''' <summary>
   ''' Accesseur en lecture seule sur la representation de type chaine de la prestation attente de production sous la forme de
   ''' son identifiant unique numérique en base de données.
   ''' </summary>
   ''' <value>Une chaine de caractère non vide.</value>
   ''' <remarks>L'identité métier d'une <see cref="AttenteFacturation" /> est l'identifiant unique en base de données
   ''' de la prestation à qui appartient cet état d'attente.</remarks>
   Public Overrides ReadOnly Property IdentiteEntiteMetier As String
      Get
         ' The identity comes only from the service id, so two states for the same service in
         ' different years share it.
         Return IdPrestation.ToNumberInvariantString()
      End Get
   End Property

   ''' <summary>
   ''' Retourne toujours la valeur "Prestation en attente de facturation".
   ''' </summary>
   Public Overrides ReadOnly Property TypeEntiteMetier As String
      Get
         Return "Prestation en attente de facturation"
      End Get
   End Property

   ''' <summary>
   ''' Renvoie la prestation pour laquelle cet état d'attente de facturation existe.
   ''' </summary>
   Public ReadOnly Property Prestation() As Prestation
      Get
         ' Every read looks up the service again; the properties below read it once into a local
         ' and use that.
         Return Prestation.GetPrestation(_CdPrestation)
      End Get
   End Property
   ''' <summary>
   ''' Renvoie l'identifiant unique en base de données de la prestation pour lequel il y a cet état d'attente.
   ''' </summary>
   Public ReadOnly Property IdPrestation As Integer
      Get
         Return _CdPrestation
      End Get
   End Property
   ''' <summary>
   ''' Renvoie le libellé de la prestation à pour laquelle il y a cet état d'attente.
   ''' </summary>
   Public ReadOnly Property LibellePrestation As String
      Get
         Dim pr As Prestation = Me.Prestation
         If (pr IsNot Nothing) Then Return pr.LibellePrestation Else Return String.Empty
      End Get
   End Property
   ''' <summary>
   ''' Renvoie le libellé de la prestation, prêt à être affiché et allégé, à pour laquelle il y a cet état d'attente.
   ''' </summary>
   ''' <remarks>Equivalent à la fonction <see cref="Prestation.LibellePrestationForPrint()" />.</remarks>
   Public ReadOnly Property LibellePrestationForPrint As String
      Get
         Dim pr As Prestation = Me.Prestation
         If (pr IsNot Nothing) Then Return pr.LibellePrestationForPrint Else Return String.Empty
      End Get
   End Property
   ''' <summary>
   ''' Renvoie la date de début de validité de la prestation.
   ''' </summary>
   Public ReadOnly Property DateDebutValidite() As Date
      Get
         Dim pr As Prestation = Me.Prestation
         ' Both validity dates fall back to Date.MinValue when the service cannot be found.
         If (pr IsNot Nothing) Then Return pr.DateDebutValidite Else Return Date.MinValue
      End Get
   End Property
   ''' <summary>
   ''' Renvoie la date de fin de validité de la prestation.
   ''' </summary>
   Public ReadOnly Property DateFinValidite() As Date
      Get
         Dim pr As Prestation = Me.Prestation
         If (pr IsNot Nothing) Then Return pr.DateFinValidite Else Return Date.MinValue
      End Get
   End Property
   ''' <summary>
   ''' Renvoie l'organisme dont dépend la prestation de cet état d'attente.
   ''' </summary>
   Public ReadOnly Property Organisme As Lordaren.InterServices.Objets.Organisme
      Get
         Dim pr As Prestation = Me.Prestation
         Return If(pr IsNot Nothing, pr.Organisme, Nothing)
      End Get
   End Property
   ''' <summary>
   ''' Renvoie le code de l'organisme dont dépend la prestation de cet état d'attente de facturation.
   ''' </summary>
   Public ReadOnly Property CodeOrganisme() As String
      Get
         Dim pr As Prestation = Me.Prestation
         If (pr IsNot Nothing) Then Return pr.CodeOrganisme Else Return String.Empty
      End Get
   End Property
   ''' <summary>
   ''' Renvoie le nombre de factures génerées pour cet état d'attente de facturation.
   ''' </summary>
   Public ReadOnly Property NombreFactures As Integer
      Get
         ' Comes from the loaded row and is not kept in sync with the Factures collection.
         Return _NbFactures
      End Get
   End Property

   ''' <summary>
   ''' Renvoie le code de l'année d'échéance de cette prestation attente de production, sous la forme
   ''' de deux chiffres. L'année englobe les 12 mois de l'année antérieure (mois de juillet à juin)
   ''' </summary>
   Public ReadOnly Property CodeAnnee As String
      Get
         Return _CdAnnee
      End Get
   End Property
   ''' <summary>
   ''' Renvoie l'année d'échéance de cette prestation attente de production. L'année englobe les 12
   ''' mois de l'année antérieure (mois de juillet à juin)
   ''' </summary>
   Public ReadOnly Property Annee As Annee
      Get
         Return _Annee
      End Get
   End Property

   ''' <summary>
   ''' Renvoie le code du type de facturation sous forme d'une chaine de deux caractères pour cette
   ''' prestation avant sa facturation en masse.
   ''' </summary>
   Public ReadOnly Property TypeFacture As String
      Get
         Return _TypeFacture
      End Get
   End Property
   ''' <summary>Renvoie le libellé du type de facturation à utiliser pour l'ensemble des factures liées à cet état d'attente de facturation.</summary>
   ''' <value>Une chaine de caractères.</value>
   Public ReadOnly Property LibelleTypeFacture As String
      Get
         Return _LibTypeFacture
      End Get
   End Property

   ''' <summary>Renvoie l'ensemble des factures chargées depuis la base de données.</summary>
   Public ReadOnly Property Factures() As FactureCollection
      Get
         ' The first read triggers the database load; later reads return the same collection.
         LoadRelatedFactures()
         Return _Factures
      End Get
   End Property
   ''' <summary>Renvoie le nombre de factures contenues dans cet état d'attente, qui ne sont pas sélectionnées.</summary>
   ''' <value>Un valeur entière positive ou nulle.</value>
   ''' <remarks>Le chargement des factures liées à cet état d'attente est déclanché à l'appel de cette propriété.</remarks>
   Public ReadOnly Property NombreFacturesUnselected() As Integer
      Get
         ' Unselected is the total minus the selected count, for example 5 invoices with 2
         ' selected give 3.
         Return Me.Factures.Count - Me.Factures.SelectedItems.Count
      End Get
   End Property
   ''' <summary>Renvoie le nombre de factures contenues dans cet état d'attente, qui sont sélectionnées.</summary>
   ''' <value>Un valeur entière positive ou nulle.</value>
   ''' <remarks>Le chargement des factures liées à cet état d'attente est déclanché à l'appel de cette propriété.</remarks>
   Public ReadOnly Property NombreFacturesSelected() As Integer
      Get
         Return Me.Factures.SelectedItems.Count
      End Get
   End Property
#End Region

#Region "Données"
   Private _CdPrestation As Integer
   Private _NbFactures As Integer
   Private _TypeFacture As String
   Private _LibTypeFacture As String
   Private _CdAnnee As String
   Private _Annee As Annee
   Private _Loaded_Factures As Boolean
   Private _Factures As FactureCollection
#End Region

#Region "Factures"
   ''' <summary>
   ''' Charge l'ensemble des factures liées à cette prestation en attente de facturation, et 
   ''' concernant l'annee et le type de facturation concernés.
   ''' </summary>
   Public Sub LoadRelatedFactures()
      ' The flag is set only after a load succeeds, so if the load throws the next access tries
      ' again.
      If (Not _Loaded_Factures) Then
         _Factures = FactureCollection.LoadAttenteFacturation(Me)
         ' An empty collection replaces Nothing, so Factures never returns Nothing once loaded.
         If _Factures Is Nothing Then _Factures = FactureCollection.NewInstance()
         ' A load always starts with nothing selected.
         _Factures.SelectNone()
         _Loaded_Factures = True
      End If
   End Sub
   ''' <summary>Sélectionne l'ensemble des factures contenues dans cet objet.</summary>
   ''' <remarks>Deux evènements <see cref="PropertiesChanging" /> puis <see cref="PropertiesChanged" /> sont émis.</remarks>
   Public Sub FacturesSelectAll()
      ' Both counts move together, so both names are signalled before and after the change.
      ' Reading Factures here may trigger the invoice load.
      OnPropertyChanging("NombreFacturesUnselected", "NombreFacturesSelected")
      Factures.SelectAll()
      OnPropertyChanged("NombreFacturesUnselected", "NombreFacturesSelected")
   End Sub
   ''' <summary>Désélectionne l'ensemble des factures contenues dans cet objet.</summary>
   ''' <remarks>Deux evènements <see cref="PropertiesChanging" /> puis <see cref="PropertiesChanged" /> sont émis.</remarks>
   Public Sub FacturesSelectNone()
      OnPropertyChanging("NombreFacturesUnselected", "NombreFacturesSelected")
      Factures.SelectNone()
      OnPropertyChanged("NombreFacturesUnselected", "NombreFacturesSelected")
   End Sub

#End Region
End Class
End Namespace
