' Shows the invoices of one third party (tiers) found by the embedded search control ctlFindTiers,
' colours each grid row by invoice state, and shows the account state for the organisme chosen in
' ctlOrganisme. The three search events either reset or fill _Factures and the binding sources,
' then call MajEtatCompte, CompteElements and MajBoutons in turn. Double-clicking a row opens a
' cotisation, commande or facture edit dialog built by the loader given to the constructor. That
' dialog's update event reloads the invoice by id and merges it into _Factures through
' MajAfficheFacture, which uses _CurrentMajElementGuid to keep the edited row's identity.
Imports GallaTor.Extensions
Imports GallaTor.Common.Navigateur
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Compta
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Editions
Imports ComponentFactory.Krypton.Toolkit
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Winforms.Core
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.InterServices
Imports Lordaren.InterServices.Objets

Namespace Forms.CompteTiers
Public NotInheritable Class FactTiers
   Inherits BaseForm

#Region " Declaration des variables "

   ''' <summary>
   ''' Collection behind the grid and source of the per-organisme account state. Each search event
   ''' replaces it, with a new empty instance or with the search control's collection. It stays
   ''' Nothing until the first search event, which is why the print handlers test it.
   ''' </summary>
   Private _Factures As VisuFactureCollection
   ''' <summary>
   ''' Factory for the edit dialogs opened on double-click; the constructor rejects Nothing, so it
   ''' is always set.
   ''' </summary>
   Private ReadOnly _FMajLoader As BaseMajFormLoader
   ''' <summary>
   ''' ObjectId of the row whose edit dialog is open, and Guid.Empty otherwise. MajAfficheFacture
   ''' stamps it onto the reloaded invoice so the object given to UpdateElement carries the
   ''' double-clicked row's id.
   ''' </summary>
   Private _CurrentMajElementGuid As Guid
   ''' <summary>
   ''' True while a search handler swaps data sources, so CurrentChanged does not call MajBoutons
   ''' halfway through. Each handler calls MajBoutons itself once the flag is cleared.
   ''' </summary>
   Private _IsLoadingFactures As Boolean
   ''' <summary>
   ''' Set from the found tiers' cheptel info in RechercheTrouve and shown through lblCheptelFlague
   ''' when elements are counted.
   ''' </summary>
   Private _EstFlague As Boolean
#End Region


#Region " Constructeur "

   ''' <summary>
   ''' Throws ArgumentNullException when fMajLoader is Nothing; by then InitializeComponent has
   ''' already run.
   ''' </summary>
   Public Sub New(ByVal fMajLoader As BaseMajFormLoader)
      ' Cet appel est requis par le concepteur.
      InitializeComponent()

      ' Initialise les éléments dans InitializeComponent().
      _CurrentMajElementGuid = Guid.Empty
      If fMajLoader Is Nothing Then
         Throw New ArgumentNullException(NameOf(fMajLoader))
      End If
      _FMajLoader = fMajLoader
      _IsLoadingFactures = False
   End Sub

#End Region

#Region " Contrôles du formulaire "

   Private Sub For_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
      ' Each activation sends a Tab key press, which moves focus to the next control in tab order.
      SendKeys.Send("{TAB}")
   End Sub

   Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
      lblNumTiers.Text = String.Empty
      lblCodeBellemex.Text = String.Empty
      lblCoordCheptelSelect.Text = String.Empty
      With dGrid_Factures
         .AutoGenerateColumns = False
         .DataSource = dBindFactures
      End With
      MajEtatCompte()
      MajBoutons()
   End Sub

   ''' <summary>
   ''' After the base count, shows the passport-flag label and puts the number of bound invoices in
   ''' the status bar.
   ''' </summary>
   Protected Overrides Sub OnCompteElements(e As EventArgs)
      MyBase.OnCompteElements(e)
      lblCheptelFlague.Visible = _EstFlague
      StatusSetInfo(FormIcons.Information, "Nb factures : {0}", dBindFactures.Count)
   End Sub

   ''' <summary>
   ''' Raised when a search starts. It empties the grid and the tiers binding and sets the hourglass
   ''' cursor and a search status. Both the found and not-found handlers later restore the default
   ''' cursor.
   ''' </summary>
   Private Sub ctlFindTiers_NouvelleRecherche(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlFindTiers.NouvelleRecherche
      _IsLoadingFactures = True
      lblCoordCheptelSelect.Text = String.Empty

      lblNumTiers.Visible = False

      _Factures = VisuFactureCollection.NewInstance
      ' Setting a BindingSource's DataSource to a Type gives an empty list of that type, so the
      ' grid keeps its schema with no rows.
      dBindFactures.DataSource = GetType(VisuFacture)
      dBindTiers.DataSource = GetType(Lordaren.InterServices.Objets.Tiers)

      MajEtatCompte()
      CompteElements()
      _IsLoadingFactures = False
      StatusSetInfo(FormIcons.Loupe, "Recherche des factures du tiers ...")
      CursorSetHourglass()
      MajBoutons()
   End Sub

   ''' <summary>
   ''' Same reset as a new search, but it also clears the status and cursor because the search is
   ''' over.
   ''' </summary>
   Private Sub ctlFindTiers_RechercheNonTrouve(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlFindTiers.RechercheNonTrouve
      _IsLoadingFactures = True
      lblCoordCheptelSelect.Text = String.Empty

      lblNumTiers.Visible = False

      _Factures = VisuFactureCollection.NewInstance
      dBindFactures.DataSource = GetType(VisuFacture)
      dBindTiers.DataSource = GetType(Lordaren.InterServices.Objets.Tiers)

      MajEtatCompte()
      _IsLoadingFactures = False
      StatusClearInfo()
      CursorSetDefaut()
      CompteElements()
      MajBoutons()
   End Sub

   ''' <summary>
   ''' Takes both the invoices and the tiers from the search control. Totals are recomputed before
   ''' binding, so the first display already shows them.
   ''' </summary>
   Private Sub ctlFindTiers_RechercheTrouve(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlFindTiers.RechercheTrouve
      _IsLoadingFactures = True
      _Factures = ctlFindTiers.Factures
      _Factures.RefreshTotaux()
      dBindTiers.DataSource = ctlFindTiers.Tiers

      dBindFactures.DataSource = _Factures


      ' The tiers number label shows only when there is a tiers with a NumeroTiers whose TypeTiers
      ' is not None.
      lblNumTiers.Visible = ctlFindTiers.Tiers IsNot Nothing AndAlso ctlFindTiers.Tiers.NumeroTiers IsNot Nothing AndAlso ctlFindTiers.Tiers.NumeroTiers.TypeTiers <> TypeTiersEnum.None

      ' False when the cheptel info is Nothing; otherwise taken from EstFlaguePasseport.
      _EstFlague = ctlFindTiers.Tiers.InfoCheptel IsNot Nothing AndAlso ctlFindTiers.Tiers.InfoCheptel.EstFlaguePasseport

      ' Runs after _Factures is replaced, so the account state is looked up in the new collection.
      MajEtatCompte()
      _IsLoadingFactures = False
      StatusClearInfo()
      CursorSetDefaut()
      CompteElements()
      MajBoutons()
   End Sub

   ''' <summary>
   ''' Picks the dialog by the row's content: cotisation first, then commande, then the plain
   ''' invoice. If the loader returns Nothing, the user gets a critical message and nothing opens.
   ''' </summary>
   Private Sub dGrid_Factures_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Factures.DoubleClick
      Dim fact As VisuFacture = TryCast(dBindFactures.Current, VisuFacture)
      If fact IsNot Nothing Then
         ' ObjectId is parsed into a Guid and kept for MajAfficheFacture while the dialog is open.
         _CurrentMajElementGuid = New Guid(fact.ObjectId)
         If fact.HasCotisation Then
            Dim cotisation As Objets.Cotisation = fact.ComplementCotisation.Copy()
            Dim fMajCotisation = _FMajLoader.NewMajCotisationForm(cotisation)
            If fMajCotisation Is Nothing Then
               UserMessage.MessageCritical("Affichage impossible", "Une erreur s'est produite dans le chargement de la fenêtre de mise à jour des cotisations à partir du 'Loader'.")
               Exit Sub
            End If
            ' The update handler is attached only for the modal display and removed right after.
            ' Updates therefore reach this form only while its dialog is open.
            AddHandler fMajCotisation.CotisationUpdated, AddressOf fMajCotisation_CotisationUpdated
            fMajCotisation.ShowDialog(InitialFormPosition.CenterOnParent, Me)
            RemoveHandler fMajCotisation.CotisationUpdated, AddressOf fMajCotisation_CotisationUpdated
            ' Disposed explicitly because this dialog is not in a Using block, unlike the facture
            ' branch.
            fMajCotisation.Dispose()
         ElseIf fact.HasCommande Then
            Dim cde As Commande = fact.Commande.Copy
            Dim fMajCommande = _FMajLoader.NewMajCommandeForm(cde)
            If fMajCommande Is Nothing Then
               UserMessage.MessageCritical("Affichage impossible", "Une erreur s'est produite dans le chargement de la fenêtre de mise à jour des commandes à partir du 'Loader'.")
               Exit Sub
            End If
            AddHandler fMajCommande.CommandeUpdated, AddressOf fMajCommande_CommandeUpdated
            fMajCommande.ShowDialog(InitialFormPosition.CenterOnParent, Me)
            RemoveHandler fMajCommande.CommandeUpdated, AddressOf fMajCommande_CommandeUpdated
            fMajCommande.Dispose()
         Else
            Using fMajFacture = _FMajLoader.NewMajFactureForm(fact)
               If fMajFacture Is Nothing Then
                  UserMessage.MessageCritical("Affichage impossible", "Une erreur s'est produite dans le chargement de la fenêtre de mise à jour des factures à partir du 'Loader'.")
                  Exit Sub
               End If
               AddHandler fMajFacture.FactureUpdated, AddressOf fMajFacture_FactureUpdated
               fMajFacture.ShowDialog(InitialFormPosition.CenterOnParent, Me)
               RemoveHandler fMajFacture.FactureUpdated, AddressOf fMajFacture_FactureUpdated
            End Using
         End If
         ' Cleared after the dialog closes, so later updates are not restamped with this row's id.
         _CurrentMajElementGuid = Guid.Empty
      End If
   End Sub

   Private Sub dGrid_Factures_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
      Handles dGrid_Factures.CellFormatting

      ' Header cells report a negative row or column index and keep the grid's own style.
      If ((e.ColumnIndex < 0) Or (e.RowIndex < 0)) Then
         Exit Sub
      End If
      Dim fact = CType(dGrid_Factures.Rows(e.RowIndex).DataBoundItem, VisuFacture)
      ' For TransfertDette, Gratuit/Annule, Impaye and Paye the selection colour is the back
      ' colour less 50 on each channel, e.g. 255,192,203 becomes 205,142,153. Paye and Impaye
      ' use the PaleGreen and Pink of the totals table. NonDefini keeps the grid default.
      Select Case fact.Etat
         ' Row colour comes from Etat for every column; the column checks below can then override
         ' it.
         Case EtatFacture.TransfertDette
            e.CellStyle.BackColor = Color.FromArgb(255, 228, 196)
            e.CellStyle.SelectionBackColor = Color.FromArgb(205, 178, 146)
         Case EtatFacture.Gratuit, EtatFacture.Annule
            e.CellStyle.BackColor = Color.FromArgb(220, 220, 220)
            e.CellStyle.SelectionBackColor = Color.FromArgb(170, 170, 170)
         Case EtatFacture.Impaye
            e.CellStyle.BackColor = Color.FromArgb(255, 192, 203)
            e.CellStyle.SelectionBackColor = Color.FromArgb(205, 142, 153)
         Case EtatFacture.Paye
            e.CellStyle.BackColor = Color.FromArgb(152, 251, 152)
            e.CellStyle.SelectionBackColor = Color.FromArgb(102, 201, 102)
         Case EtatFacture.Transmis
            e.CellStyle.BackColor = Color.FromArgb(234, 212, 255)
            e.CellStyle.SelectionBackColor = Color.FromArgb(211, 162, 255)
         Case EtatFacture.Attente
            e.CellStyle.BackColor = Color.FromArgb(255, 210, 51)
            e.CellStyle.SelectionBackColor = Color.FromArgb(255, 160, 0)
         ' NonDefini sets nothing, so the row keeps the grid default style.
         Case EtatFacture.NonDefini
      End Select

      ' Runs after the state colours, so grey wins in these columns. For example, an Impaye
      ' invoice without a title shows 150,150,150 in Col_NumTitre and Col_DtTitre and stays pink
      ' in the other columns.
      Select Case dGrid_Factures.Columns(e.ColumnIndex).Name
         Case "Col_NumTitre", "Col_DtTitre"
            If Not fact.HasTitre Then
               e.CellStyle.BackColor = Color.FromArgb(150, 150, 150)
               e.CellStyle.SelectionBackColor = Color.FromArgb(100, 100, 100)
            End If
         Case "col_LibelleAnneeMoisCL"
            If String.IsNullOrEmpty(fact.AnneeMoisCL) Then
               e.CellStyle.BackColor = Color.FromArgb(150, 150, 150)
               e.CellStyle.SelectionBackColor = Color.FromArgb(100, 100, 100)
            End If
         Case Else
      End Select
   End Sub

   ''' <summary>
   ''' Ignored during a search swap; the search handler refreshes the buttons itself at the end.
   ''' </summary>
   Private Sub dBindFactures_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dBindFactures.CurrentChanged
      If Not _IsLoadingFactures Then
         MajBoutons()
      End If
   End Sub

   Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
      Me.Close()
   End Sub

   ''' <summary>
   ''' Builds the organisme choices for the unpaid report in a fixed order: the X_ELE group of four
   ''' organismes, the X_GDS group of two, the [TOUT] entry, then one entry per organisme from
   ''' GetOrganismeCollection(False). It opens the report with the Standard model and restores
   ''' status and cursor after the dialog closes.
   ''' </summary>
   Private Sub btnPrintListeFactImpaye_Click(sender As Object, e As EventArgs) Handles btnPrintListeFactImpaye.Click
      If _Factures IsNot Nothing Then
         CursorSetHourglass()
         StatusSetInfo(FormIcons.Imprime, "Impression des factures impayées en cours ...")
         Dim organimesCollection As New StringComboItemCollection
         Dim organisme1Collection = OrganismeCollection.NewInstance
         organisme1Collection.Add(Organisme.GetOrganisme("CAIAE"))
         organisme1Collection.Add(Organisme.GetOrganisme("CARAE"))
         organisme1Collection.Add(Organisme.GetOrganisme("CRAEL"))
         organisme1Collection.Add(Organisme.GetOrganisme("EDE67"))
         organimesCollection.Add("X_ELE", "Elevage uniquement (CAIA + CARA + CRA + CA67)", organisme1Collection)
         Dim organisme2Collection = OrganismeCollection.NewInstance
         organisme2Collection.Add(Organisme.GetOrganisme("GDSAL"))
         organisme2Collection.Add(Organisme.GetOrganisme("GDS67"))
         organimesCollection.Add("X_GDS", "GDS uniquement (GDS Quarelia + GDS67)", organisme2Collection)
         ' This entry has an empty key and, unlike every other entry, no organisme collection.
         organimesCollection.Add("", "[TOUT]")
         For Each organisme In OrganismeCollection.GetOrganismeCollection(False)
            Dim co = OrganismeCollection.NewInstance
            co.Add(organisme)
            organimesCollection.Add(organisme.IdOrganisme, organisme.LibelleLong, co)
         Next
         Using fPrintEtatFactureImpayeTiers As New PrintEtatFactureImpayeTiers(_Factures, ctlFindTiers.Tiers, organimesCollection, "Impression d'une liste d'impayés d'un tiers", ModeleListeFactureImpaye.Standard)
            fPrintEtatFactureImpayeTiers.ShowDialog(InitialFormPosition.CenterOnParent, Me)
         End Using
         ResetAllStatusInfo()
         CursorSetDefaut()
      End If
   End Sub


   ''' <summary>
   ''' Variant of the unpaid report for passport blocking. It offers only the X_ELE group and uses
   ''' the BloquePasseportIpg model.
   ''' </summary>
   Private Sub btnPrintListeFactImpayeFlagPasseports_Click(sender As Object, e As EventArgs) Handles btnPrintListeFactImpayeFlagPasseports.Click
      If _Factures IsNot Nothing Then
         CursorSetHourglass()
         StatusSetInfo(FormIcons.Imprime, "Impression des factures impayées en cours ...")
         Dim organimesCollection As New StringComboItemCollection
         Dim organisme1Collection = OrganismeCollection.NewInstance
         organisme1Collection.Add(Organisme.GetOrganisme("CAIAE"))
         organisme1Collection.Add(Organisme.GetOrganisme("CARAE"))
         organisme1Collection.Add(Organisme.GetOrganisme("CRAEL"))
         organisme1Collection.Add(Organisme.GetOrganisme("EDE67"))
         organimesCollection.Add("X_ELE", "Elevage uniquement (CAIA + CARA + CRA + CA67)", organisme1Collection)
         Using fPrintEtatFactureImpayeTiers As New PrintEtatFactureImpayeTiers(_Factures, ctlFindTiers.Tiers, organimesCollection, "Impression d'une liste d'impayés d'un tiers", ModeleListeFactureImpaye.BloquePasseportIpg)
            fPrintEtatFactureImpayeTiers.ShowDialog(InitialFormPosition.CenterOnParent, Me)
         End Using
         ResetAllStatusInfo()
         CursorSetDefaut()
      End If
   End Sub

   ''' <summary>
   ''' With exactly one linked order, its link is opened directly; with several, a choice dialog
   ''' lists them.
   ''' </summary>
   Private Sub btnLinkCdeBellemex_Click(sender As Object, e As EventArgs) Handles btnLinkCdeBellemex.Click
      Dim fact = CType(dBindFactures.Current, VisuFacture)
      If fact IsNot Nothing AndAlso fact.HasCommandesBellemex Then
         If fact.CommandesBellemex.Count = 1 Then
            ' The value returned by OpenUrl is disposed as soon as the empty block ends.
            Using OpenUrl(fact.CommandesBellemex.Item(0).LienHttpBellemex)
            End Using
         Else
            Using fChxCdeBellemex As New ChoixCdeBellemex(fact.CommandesBellemex)
               fChxCdeBellemex.ShowDialog(InitialFormPosition.CenterOnParent, Me)
            End Using
         End If

      End If

   End Sub

   ''' <summary>
   ''' A change of organisme refreshes only the account panel; the invoice grid is untouched.
   ''' </summary>
   Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged
      MajEtatCompte()
   End Sub

   Private Sub lblCodeBellemex_LinkClicked(sender As Object, e As EventArgs) Handles lblCodeBellemex.LinkClicked
      Dim tiers = ctlFindTiers.Tiers
      If tiers IsNot Nothing Then
         Using OpenUrl(tiers.LienHttpBellemex)
         End Using
      End If
   End Sub

#End Region

#Region " Méthode interne "

   Private Sub MajBoutons()
      ' The print buttons need a current row, which means at least one invoice is listed. The
      ' Bellemex button also needs linked orders on that row.
      Dim fact As VisuFacture = CType(dBindFactures.Current, VisuFacture)
      If fact Is Nothing Then
         btnPrintListeFactImpaye.Enabled = False
         btnPrintListeFactImpayeFlagPasseports.Enabled = False
         btnLinkCdeBellemex.Enabled = False
      Else
         btnPrintListeFactImpaye.Enabled = True
         btnPrintListeFactImpayeFlagPasseports.Enabled = True
         btnLinkCdeBellemex.Enabled = fact.HasCommandesBellemex
      End If
   End Sub

   ''' <summary>
   ''' Has two parts. The sync panel is shown only when the options valid at DateDebutValidite use
   ''' the MUSE accounting and the accounting is also CA Quarelia. Then the account state bound is
   ''' the entry of _Factures.EtatCompte for the organisme's Id, or an empty EtatCompteEleveur list
   ''' otherwise.
   ''' </summary>
   Private Sub MajEtatCompte()
      If Me.ctlOrganisme.Organisme IsNot Nothing AndAlso ctlOrganisme.Organisme.Comptabilite IsNot Nothing Then
         Dim compta = ctlOrganisme.Organisme.Comptabilite
         Dim organismeCompta = compta.GetOptions(compta.DateDebutValidite)
         If organismeCompta.EstComptabiliteMuse And compta.EstComptabiliteCAQuarelia Then
            grpMajEtatRestes.Visible = True
            Dim DtDernMajRestes As Date = compta.GetLastSyncDate("MUSE")
            Dim USerDernMajRestes As String = compta.GetLastSyncUser("MUSE")
            ' Comparing a Date with Nothing compares it with the default Date value, so a missing
            ' sync shows N/A in both fields.
            If DtDernMajRestes = Nothing Then
               txtDtDernMajRestes.Text = "N/A"
               txtUserMajRestes.Text = "N/A"
            Else
               txtDtDernMajRestes.Text = DtDernMajRestes.ToShortDateString & " " & DtDernMajRestes.ToShortTimeString
               txtUserMajRestes.Text = USerDernMajRestes
            End If
         Else
            grpMajEtatRestes.Visible = False
         End If
         ' Exits early when an entry is found. The empty fallback below therefore runs only when
         ' there is no organisme, no accounting, no collection or no entry for that Id.
         If _Factures IsNot Nothing AndAlso _Factures.EtatCompte.ContainsKey(ctlOrganisme.Organisme.IdOrganisme) Then
            dBindEtatCompte.DataSource = _Factures.EtatCompte.Item(ctlOrganisme.Organisme.IdOrganisme)
            dBindEtatCompte.ResetBindings(False)
            Exit Sub
         End If
      End If
      dBindEtatCompte.DataSource = GetType(EtatCompteEleveur)
      dBindEtatCompte.ResetBindings(False)

   End Sub

   ''' <summary>
   ''' Applies one dialog update to the list. It restamps the id, lets UpdateElement apply the
   ''' action unless it is None, redraws the current row, then recomputes totals and the account
   ''' state. Only the two caught exception types are shown to the user; others propagate to the
   ''' dialog raising the event.
   ''' </summary>
   Private Sub MajAfficheFacture(ByVal fact As VisuFacture, ByVal action As ActionRealiseSurObjet)
      Try
         If _CurrentMajElementGuid <> Guid.Empty Then
            fact = CType(fact.ReplaceObjectId(_CurrentMajElementGuid), VisuFacture)
         End If

         If action <> ActionRealiseSurObjet.None Then
            _Factures.UpdateElement(fact, action)
         End If
         ' ResetCurrentItem makes the grid reread the current item, so the row shows the updated
         ' values and colours.
         dBindFactures.ResetCurrentItem()
         _Factures.RefreshTotaux()
         MajEtatCompte()
      Catch ex As ArgumentNullException
         UserMessage.MessageException(ex)
      Catch ex As UpdateEntityCollectionException(Of Facture)
         UserMessage.MessageException(ex)
      End Try
   End Sub
#End Region

#Region " evenement féclenché par les forms majfact et majcommande "

   ''' <summary>
   ''' Events without a current invoice are ignored; otherwise the invoice is reloaded by IdFacture
   ''' before merging.
   ''' </summary>
   Private Sub fMajFacture_FactureUpdated(ByVal sender As Object, ByVal e As FactureUpdatedEventArgs)
      If e.CurrentFacture IsNot Nothing Then
         Dim fact As VisuFacture = VisuFacture.Load(e.CurrentFacture.IdFacture)
         MajAfficheFacture(fact, e.Action)
      End If
   End Sub
   ''' <summary>
   ''' Only commandes linked to an invoice are merged, using that invoice's IdFacture.
   ''' </summary>
   Private Sub fMajCommande_CommandeUpdated(sender As Object, e As CommandeUpdatedEventArgs)
      If e.CurrentCommande IsNot Nothing AndAlso e.CurrentCommande.Facture IsNot Nothing Then
         Dim fact As VisuFacture = VisuFacture.Load(e.CurrentCommande.Facture.IdFacture)
         MajAfficheFacture(fact, e.Action)
      End If
   End Sub
   ''' <summary>
   ''' A deleted cotisation reruns the tiers search instead of merging a single row. Any other
   ''' action merges the reloaded invoice like the other handlers do.
   ''' </summary>
   Private Sub fMajCotisation_CotisationUpdated(sender As Object, e As CotisationUpdatedEventArgs)
      If e.CurrentCotisation IsNot Nothing AndAlso e.CurrentCotisation.Facture IsNot Nothing Then
         Dim fact = VisuFacture.Load(e.CurrentCotisation.Facture.IdFacture)
         If e.Action = ActionRealiseSurObjet.Delete Then
            ctlFindTiers.LancerRecherche()
         Else
            MajAfficheFacture(fact, e.Action)
         End If
      End If
   End Sub

#End Region


End Class
End Namespace
