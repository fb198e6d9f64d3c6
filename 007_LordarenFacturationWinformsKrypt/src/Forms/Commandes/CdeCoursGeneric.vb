' Lets the user pick an organisme and a year, lists the prestation categories that have at least
' one prestation valid on the first day of that year, and opens a modal CommandesActives dialog
' for the chosen year and category. The category list is rebuilt by LoadCategories whenever the
' form finishes loading or either selector changes. The injected facture worker is kept for the
' form's lifetime and handed to each dialog it opens.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers
Imports GallaTor.Objets.References

Namespace Forms.Commandes

Partial Public NotInheritable Class CdeCoursGeneric

#Region "Champs privés"
  Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker
#End Region

#Region "Constructeurs"
  Public Sub New(ByVal factureUIWorker As IEditionFactureUIWorker)

    MyBase.New()

    'Cet appel est requis par le concepteur.
    InitializeComponent()

    ' A null worker is rejected here, so every later dialog can rely on receiving one.
    If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")

    Me._FactureUIWorker = factureUIWorker

  End Sub
#End Region

#Region "Gestion des évènements du formulaire"
  Private Sub LotCommandes_FormLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.FormLoaded
    LoadCategories()
  End Sub


  Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Me.ctlAnnee.FillAnnees(2000)
  End Sub

  Private Sub btnFermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFermer.Click
    Me.Close()
  End Sub

  Private Sub btnVisualiser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVisualiser.Click

    ' Both a category and a year are required; otherwise the click does nothing.
    If Me.cmbCategorie.SelectedModel Is Nothing Or Me.ctlAnnee.Annee Is Nothing Then Exit Sub

    Me.Cursor = Cursors.WaitCursor

    ' A single entry maps the selected year to the selected category; it is the only input the
    ' dialog gets apart from the worker.
    Dim labaseanneedebut As New CommandeActivesInitDictionary From {
      {Me.ctlAnnee.Annee, Me.cmbCategorie.SelectedModel}
    }

    ' Using disposes the modal dialog once ShowDialog returns.
    Using commandeactivesform As New CommandesActives(labaseanneedebut, Me._FactureUIWorker)

      commandeactivesform.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent)

    End Using

    Me.Cursor = Cursors.Default

  End Sub
#End Region

#Region "Gestion des évènements du sélecteur d'Organisme"

  Private Sub LoadCategories()

    ' Without both an organisme and a year there is nothing to filter, so the combo is emptied
    ' rather than left showing stale categories.
    If Me.ctlOrganisme.Organisme Is Nothing Or Me.ctlAnnee.Annee Is Nothing Then
      Me.cmbCategorie.Clear()
      Exit Sub
    End If

    Dim anneecible As Annee = Me.ctlAnnee.Annee

    Dim lescatsprestorga As CategoriePrestationCollection = CategoriePrestationCollection.Load(Me.ctlOrganisme.Organisme, False)
    Dim lescatsprestiter As CategoriePrestationCollection = CategoriePrestationCollection.NewInstance()
    ' A category is kept if any of its prestations is active on the year's first day: it started
    ' on or before that day, and either has no end date or ends after that day.
    For Each catprest As CategoriePrestation In lescatsprestorga
      Dim lesprestations As PrestationCollection = PrestationCollection.Load(catprest)
      Dim Iter As Int32 = 0
      For Each laprestation As Prestation In lesprestations
        If laprestation.DateDebutValidite <= anneecible.PremierJour Then
          ' DateTime.MinValue stands for an open-ended prestation, so it counts as still valid.
          If laprestation.DateFinValidite = System.DateTime.MinValue Then
            Iter += 1
          ElseIf laprestation.DateFinValidite > anneecible.PremierJour Then
            Iter += 1
          End If
        End If
      Next
      ' Only the count being above zero matters; categories with no active prestation are dropped.
      If Iter > 0 Then lescatsprestiter.Add(catprest)
    Next

    Dim lesprestations2 As New GallaTor.UI.Specialized.StringComboItemCollection

    For Each catprest As CategoriePrestation In lescatsprestiter
      lesprestations2.Add(catprest.IdCategorie, catprest.LibelleCategorie, catprest)
    Next

    Me.cmbCategorie.Initialize(lesprestations2)

  End Sub

  Private Sub CtlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
    LoadCategories()
  End Sub

  Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
    LoadCategories()
  End Sub
#End Region

End Class

#Region "Classes annexes"
<Serializable()> Public NotInheritable Class CommandeActivesInitDictionary
  Inherits Dictionary(Of GallaTor.Objets.References.Annee, CategoriePrestation)

#Region "Constructeurs"
  Public Sub New()
    MyBase.New()
  End Sub
  ''' <summary>
  ''' Dictionary is ISerializable, so this constructor is what lets a serialized instance be
  ''' rebuilt.
  ''' </summary>
  Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
    MyBase.New(info, context)
  End Sub
#End Region

#Region "Méthodes publiques"
  Public Sub Fill(ByVal anDebut As GallaTor.Objets.References.Annee, ByVal catPrest As CategoriePrestation)
    ' The range ends at the current year, so a start year later than that throws.
    Me.Fill(anDebut, GallaTor.Objets.References.Annee.CurrentAnnee(), catPrest)
  End Sub
  Public Sub Fill(ByVal anDebut As GallaTor.Objets.References.Annee, ByVal anFin As GallaTor.Objets.References.Annee, ByVal catPrest As CategoriePrestation)
    If anDebut Is Nothing Then Throw New ArgumentNullException("anDebut")
    If anFin Is Nothing Then Throw New ArgumentNullException("anFin")
    If catPrest Is Nothing Then Throw New ArgumentNullException("catPrest")
    ' After the null checks, a start later than the end is refused.
    If anDebut > anFin Then Throw New InvalidOperationException("L'année de début de la fonction Fill() ne peut être supérieure à l'année de fin !")

    Dim AnTmp As GallaTor.Objets.References.Annee = anDebut
    ' Do…Loop Until runs the body at least once, so equal start and end years give one entry, and
    ' every year in the range maps to the same category. A year already present makes
    ' Dictionary.Add throw.
    Do
      MyBase.Add(AnTmp, catPrest)
      AnTmp += 1
    Loop Until AnTmp > anFin
  End Sub
#End Region

End Class
#End Region

End Namespace
