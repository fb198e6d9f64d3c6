' Builds the edit history records for the billing document groups. FacturationBaseGroupeDocument
' holds the mandatory year, exposes the model code as an IdPublipostage and records a reminder on
' an existing history. Five sealed-method subclasses, one per entity kind (direct-debit
' membership, order, contribution, invoice, third party), each create the first history with one
' initial follow-up. They differ only in the third party they copy and the object they link to.
' Every subclass loads follow-ups from the database and allows history.
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions

Namespace Editions.GroupeDocuments
  ''' <summary>
  ''' Base for billing document groups; subclasses supply the years, document type and organisation
  ''' code required by IFacturationCapaciteGroupeDocument.
  ''' </summary>
  Public MustInherit Class FacturationBaseGroupeDocument(Of TEntity As BaseEntity)
    Inherits BaseOfficeGroupeDocument(Of TEntity)
    Implements IFacturationCapaciteGroupeDocument
    Private _Annee As Annee
    Public MustOverride ReadOnly Property Annees As AnneeCollection Implements IFacturationCapaciteGroupeDocument.Annees
    Public MustOverride ReadOnly Property TypeDocument As TypeDocEdit Implements IFacturationCapaciteGroupeDocument.TypeDocument
    Public MustOverride ReadOnly Property CodeOrganisme As String Implements IFacturationCapaciteGroupeDocument.CodeOrganisme
    ''' <summary>
    ''' The year is required: a null year throws before any state is kept. The tracking behaviour
    ''' goes to the base constructor unchanged.
    ''' </summary>
    Protected Sub New(ByVal annee As Annee,
                      ByVal comportementSuivi As SuiviBehaviour)
      MyBase.New(comportementSuivi)
      If annee Is Nothing Then Throw New ArgumentNullException("annee")
      _Annee = annee
    End Sub
    ''' <summary>
    ''' Records a reminder on an existing history and returns the same object, not a copy. The
    ''' current last follow-up is closed as answered with code "RE" at the current time. A new
    ''' follow-up with no answer yet is then appended.
    ''' </summary>
    Protected Overrides Function CreateEditionRelance(edit As IEditHisto, ByVal suiviReponse As Boolean) As IEditHisto
      If edit Is Nothing Then Throw New ArgumentNullException("edit")
      Dim dateDuJour As Date = Now
      ' Precondition: edit must already hold at least one follow-up, otherwise the index is -1.
      ' The last entry in the list is taken as the current one.
      Dim suiviActu As IEditHistoSuivi = edit.Suivis(edit.Suivis.Count - 1)
      suiviActu.DateReponse = dateDuJour
      suiviActu.CodeReponse = "RE"
      suiviActu.SuiviReponse = True
      ' The new follow-up points back to the history through edit.Id. An empty CodeReponse and
      ' Date.MinValue form the same "not answered" state set by the initial follow-up.
      Dim newSuivi As New EditHistoSuiviFact With {
       .CodeEditHisto = edit.Id}
      With newSuivi
        .DateHeureEdition = dateDuJour
        ' Rank is the count read before AddSuivi. With two existing follow-ups (ranks 0 and 1) the
        ' new one gets 2, so ranks stay consecutive from 0. CByte throws OverflowException once
        ' the count passes 255.
        .Rang = CByte(edit.Suivis.Count)
        .SuiviReponse = suiviReponse
        .CodeReponse = String.Empty
        .DateReponse = Date.MinValue
        edit.AddSuivi(newSuivi)
      End With
      Return edit
    End Function
    Public ReadOnly Property Annee As Annee
      Get
        Return _Annee
      End Get
    End Property
    ''' <summary>
    ''' Casts the model code inherited from the base group into the IdPublipostage type.
    ''' </summary>
    Public ReadOnly Property FacturationEditionId As IdPublipostage
      Get
        Return CType(CodeModele, IdPublipostage)
      End Get
    End Property
  End Class
  ''' <summary>
  ''' Group for direct-debit membership entities; follow-ups are loaded from the database and
  ''' history is always enabled.
  ''' </summary>
  Public MustInherit Class GrpBaseAdhesionPrelAuto
    Inherits FacturationBaseGroupeDocument(Of Objets.AdhesionPrelAuto)

    Protected Sub New(ByVal annee As Annee)
      MyBase.New(annee, SuiviBehaviour.LoadSuiviFromDatabase)
    End Sub
    Protected Overrides ReadOnly Property CanHistoriseEdition As Boolean
      Get
        Return True
      End Get
    End Property
    ''' <summary>
    ''' Sealed so every subclass builds the same first history. It copies the model code, year,
    ''' organisation code and edition mode, plus the entity's third party. It then attaches one
    ''' follow-up of rank 0 that has no answer, dated now.
    ''' </summary>
    Protected NotOverridable Overrides Function CreateEditionInitiale(entity As Objets.AdhesionPrelAuto, modeEdition As ModeEdition, suiviReponse As Boolean) As IEditHisto
      If entity Is Nothing Then Throw New ArgumentNullException("entity")
      ' The initial follow-up carries -1 as its history code, whereas a reminder follow-up uses
      ' the history's Id.
      Const intCodeEditHisto As Integer = -1
      Dim setHisto As New EditHistoSuiviFact()
      Dim histo As New EditHistoFact()
      With setHisto
        .CodeEditHisto = intCodeEditHisto
        .CodeReponse = String.Empty
        .DateHeureEdition = Date.Now
        .DateReponse = Date.MinValue
        .Rang = 0
        .SuiviReponse = suiviReponse
      End With
      With histo
        .CodeModele = CodeModele
        .Annee = Annee
        .Tiers = entity.Tiers
        .TypeEdition = modeEdition
        ' Membership histories carry no external link: id 0 with LinkedObject.NoLink.
        .ExternalLink = New EditLinkedObjectFact(0, LinkedObject.NoLink)
        .CodeOrganisme = CodeOrganisme
        .AddSuivi(setHisto)
      End With
      Return histo
    End Function
  End Class
  Public MustInherit Class GrpBaseCommande
    Inherits FacturationBaseGroupeDocument(Of Objets.Commande)

    Protected Sub New(ByVal annee As Annee)
      MyBase.New(annee, SuiviBehaviour.LoadSuiviFromDatabase)
    End Sub
    Protected Overrides ReadOnly Property CanHistoriseEdition As Boolean
      Get
        Return True
      End Get
    End Property
    Protected NotOverridable Overrides Function CreateEditionInitiale(entity As Objets.Commande, modeEdition As ModeEdition, suiviReponse As Boolean) As IEditHisto
      If entity Is Nothing Then Throw New ArgumentNullException("entity")
      Const intCodeEditHisto As Integer = -1
      Dim setHisto As New EditHistoSuiviFact()
      Dim histo As New EditHistoFact()
      ' Order histories are linked to the order through its IdCommande.
      Dim lienObjet As New EditLinkedObjectFact(entity.IdCommande, LinkedObject.Commande)
      With setHisto
        .CodeEditHisto = intCodeEditHisto
        .CodeReponse = String.Empty
        .DateHeureEdition = Date.Now
        .DateReponse = Date.MinValue
        .Rang = 0
        .SuiviReponse = suiviReponse
      End With
      With histo
        .CodeModele = CodeModele
        .Annee = Annee
        .Tiers = entity.Tiers
        .TypeEdition = modeEdition
        .ExternalLink = lienObjet
        .CodeOrganisme = CodeOrganisme
        .AddSuivi(setHisto)
      End With
      Return histo
    End Function
  End Class
  Public MustInherit Class GrpBaseCotisation
    Inherits FacturationBaseGroupeDocument(Of Objets.Cotisation)

    Protected Sub New(ByVal annee As Annee)
      MyBase.New(annee, SuiviBehaviour.LoadSuiviFromDatabase)
    End Sub
    Protected Overrides ReadOnly Property CanHistoriseEdition As Boolean
      Get
        Return True
      End Get
    End Property
    Protected NotOverridable Overrides Function CreateEditionInitiale(entity As Objets.Cotisation, modeEdition As ModeEdition, suiviReponse As Boolean) As IEditHisto
      If entity Is Nothing Then Throw New ArgumentNullException("entity")
      Const intCodeEditHisto As Integer = -1
      Dim setHisto As New EditHistoSuiviFact()
      Dim histo As New EditHistoFact()
      ' Contribution histories are linked to the contribution's invoice rather than to the
      ' contribution itself, so entity.Facture must be set.
      Dim lienObjet As New EditLinkedObjectFact(entity.Facture.IdFacture, LinkedObject.Facture)
      With setHisto
        .CodeEditHisto = intCodeEditHisto
        .CodeReponse = String.Empty
        .DateHeureEdition = Date.Now
        .DateReponse = Date.MinValue
        .Rang = 0
        .SuiviReponse = suiviReponse
      End With
      With histo
        .CodeModele = CodeModele
        .Annee = Annee
        .Tiers = entity.Tiers
        .TypeEdition = modeEdition
        .ExternalLink = lienObjet
        .CodeOrganisme = CodeOrganisme
        .AddSuivi(setHisto)
      End With
      Return histo
    End Function
  End Class
  Public MustInherit Class GrpBaseFacture
    Inherits FacturationBaseGroupeDocument(Of Objets.Facture)

    Protected Sub New(ByVal annee As Annee)
      MyBase.New(annee, SuiviBehaviour.LoadSuiviFromDatabase)
    End Sub
    Protected Overrides ReadOnly Property CanHistoriseEdition As Boolean
      Get
        Return True
      End Get
    End Property
    Protected NotOverridable Overrides Function CreateEditionInitiale(entity As Objets.Facture, modeEdition As ModeEdition, suiviReponse As Boolean) As IEditHisto
      If entity Is Nothing Then Throw New ArgumentNullException("entity")
      Const intCodeEditHisto As Integer = -1
      Dim setHisto As New EditHistoSuiviFact()
      Dim histo As New EditHistoFact()
      ' Invoice histories are linked directly to the invoice's IdFacture.
      Dim lienObjet As New EditLinkedObjectFact(entity.IdFacture, LinkedObject.Facture)
      With setHisto
        .CodeEditHisto = intCodeEditHisto
        .CodeReponse = String.Empty
        .DateHeureEdition = Date.Now
        .DateReponse = Date.MinValue
        .Rang = 0
        .SuiviReponse = suiviReponse
      End With
      With histo
        .CodeModele = CodeModele
        .Annee = Annee
        .Tiers = entity.Tiers
        .TypeEdition = modeEdition
        .ExternalLink = lienObjet
        .CodeOrganisme = CodeOrganisme
        .AddSuivi(setHisto)
      End With
      Return histo
    End Function
  End Class
  Public MustInherit Class GrpBaseTiers
    Inherits FacturationBaseGroupeDocument(Of InterServices.Objets.Tiers)

    Protected Sub New(ByVal annee As Annee)
      MyBase.New(annee, SuiviBehaviour.LoadSuiviFromDatabase)
    End Sub
    Protected Overrides ReadOnly Property CanHistoriseEdition As Boolean
      Get
        Return True
      End Get
    End Property
    ''' <summary>
    ''' For the third-party group, the entity is itself the third party stored on the history, and
    ''' no external link is set.
    ''' </summary>
    Protected NotOverridable Overrides Function CreateEditionInitiale(entity As InterServices.Objets.Tiers, modeEdition As ModeEdition, suiviReponse As Boolean) As IEditHisto
      If entity Is Nothing Then Throw New ArgumentNullException("entity")
      Const intCodeEditHisto As Integer = -1
      Dim setHisto As New EditHistoSuiviFact()
      Dim histo As New EditHistoFact()

      With setHisto
        .CodeEditHisto = intCodeEditHisto
        .CodeReponse = String.Empty
        .DateHeureEdition = Date.Now
        .DateReponse = Date.MinValue
        .Rang = 0
        .SuiviReponse = suiviReponse
      End With
      With histo
        .CodeModele = CodeModele
        .Annee = Annee
        .Tiers = entity
        .TypeEdition = modeEdition
        .ExternalLink = New EditLinkedObjectFact(0, LinkedObject.NoLink)
        .CodeOrganisme = CodeOrganisme
        .AddSuivi(setHisto)
      End With
      Return histo
    End Function
  End Class
End Namespace
