' Shows the unpaid invoices of one SuiviImpaye in a read-only detail window, in one of two modes
' chosen by the caller. The constructor only stores the follow-up, its invoice collection, the
' form loader and the mode. Load binds these to the grid and header fields. Activated sets the
' title and chooses between the sector field and the species panel for the mode. Opening an
' invoice, by button or double-click, goes through VisuFacture, which asks the loader for a
' contribution, order or invoice editor and shows it read-only. Printing reloads the Cheptel's
' invoices and passes them to a print dialog whose title and layout depend on the mode.
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Winforms.Krypton.Controls


Namespace Facturation.Winforms.Krypton.Forms.CompteTiers

    ''' <summary>
    ''' Only ControleLaitier and IpgFlagPasseport are handled. Any other mode is accepted by the
    ''' constructor but throws InvalidOperationException on activation and on print.
    ''' </summary>
    Public NotInheritable Class DetailImpayeTiers : Inherits BaseForm


        Private ReadOnly _Suivi As SuiviImpaye
        Private ReadOnly _FMajLoader As BaseMajFormLoader
        ''' <summary>
        ''' This is the same collection as suivi.Factures, captured once. Both the grid binding and
        ''' the detail button state read it.
        ''' </summary>
        Private ReadOnly _Factures As FactureCollection
        Private ReadOnly _Mode As ModeSuiviImpayeTiers


        Public Sub New(ByVal suivi As SuiviImpaye,
                       ByVal fMajLoader As BaseMajFormLoader,
                       ByVal mode As ModeSuiviImpayeTiers)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
            If suivi Is Nothing Then Throw New ArgumentNullException("suivi")
            ' mode is not checked here, so an unsupported value only fails later in Activated or
            ' when printing.
            If fMajLoader Is Nothing Then Throw New ArgumentNullException("fMajLoader")

            _Suivi = suivi
            _FMajLoader = fMajLoader
            ' This may be Nothing if suivi.Factures is, and OnCompteElements checks for that case
            ' before counting.
            _Factures = suivi.Factures
            _Mode = mode

        End Sub

        ''' <summary>
        ''' Activated fires every time the window regains focus, so the title and visibility are
        ''' reapplied on each activation, not just once.
        ''' </summary>
        Private Sub DetailImpayeTiers_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

            Select Case _Mode

                Case ModeSuiviImpayeTiers.ControleLaitier
                    Text = "Contrôle Laitier - Détail des impayés d'un cheptel"
                    txtSecteurCL.Visible = True
                    panEspeces.Visible = False

                Case ModeSuiviImpayeTiers.IpgFlagPasseport
                    Text = "IPG/CPB - Détail des impayés d'un cheptel"
                    txtSecteurCL.Visible = False
                    panEspeces.Visible = True

                Case Else
                    Throw New InvalidOperationException("Le mode '{0}' n'est pas pris en charge dans cette fenêtre.".ToFormatInvariant(_Mode))

            End Select


        End Sub

        Private Sub DetailImpayeTiers_Load(ByVal sender As Object,
                                           ByVal e As EventArgs) Handles Me.Load

            dBindFactures.DataSource = _Factures
            dBindSuivi.DataSource = _Suivi

            ' dBindTiers gets Nothing when there is no Cheptel. The visibility tests below
            ' short-circuit on that same case.
            dBindTiers.DataSource = _Suivi.Cheptel

            ' The tiers number is hidden when there is no cheptel, no NumeroTiers, or the tiers
            ' type is None.
            lblNumTiers.Visible = _Suivi.Cheptel IsNot Nothing _
                AndAlso _Suivi.Cheptel.NumeroTiers IsNot Nothing _
                AndAlso _Suivi.Cheptel.NumeroTiers.TypeTiers <> TypeTiersEnum.None

            ' The flag label needs both an InfoCheptel and EstFlaguePasseport set to True; any
            ' missing link hides it.
            lblCheptelFlague.Visible = _Suivi.Cheptel IsNot Nothing _
                AndAlso _Suivi.Cheptel.InfoCheptel IsNot Nothing _
                AndAlso _Suivi.Cheptel.InfoCheptel.EstFlaguePasseport


            txtSecteurCL.Text = _Suivi.NomAgentCL

            Dim dtDernPaiement As Date = _Suivi.DateDernierPaiement
            ' Date.MinValue is read as no payment recorded, so an unset DateDernierPaiement shows
            ' N/A instead of the minimum date.
            txtDtDernPaiement.Text = If(dtDernPaiement = Date.MinValue, "N/A", dtDernPaiement.ToShortDateString())

            lblMontantImpaye.Text = "{0:C2} TTC".ToFormat(_Suivi.TotalImpayeTtc)

            ' Called after all bindings are set, so the status count and button state reflect the
            ' loaded invoices.
            CompteElements()

        End Sub


        Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
            Close()
        End Sub

        Private Sub btnViewDetail_Click(sender As Object, e As EventArgs) Handles btnViewDetail.Click
            VisuFacture()
        End Sub

        Private Sub btnPrintListeFactImpaye_Click(sender As Object, e As EventArgs) Handles btnPrintListeFactImpaye.Click

            ' Without a Cheptel there is nothing to reload or print, so the click is ignored
            ' before the cursor or status changes.
            If _Suivi.Cheptel Is Nothing Then Return

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Imprime, "Impression des factures impayées en cours ...")

            Dim listOrga As New GallaTor.UI.Specialized.StringComboItemCollection
            Dim listOrganisme = OrganismeCollection.NewInstance
            listOrganisme.Add(Organisme.GetOrganisme("CAIAE"))
            listOrganisme.Add(Organisme.GetOrganisme("CARAE"))
            listOrganisme.Add(Organisme.GetOrganisme("CRAEL"))
            listOrganisme.Add(Organisme.GetOrganisme("EDE67"))

            ' A single combo entry, keyed X_ELE, groups the four organismes added above; the print
            ' dialog receives it as its organisation list.
            listOrga.Add("X_ELE", "Elevage uniquement (CAIA + CARA + CRA + CA67)", listOrganisme)


            Dim titre As String
            Dim modele As Lordaren.Facturation.Editions.Etats.ModeleListeFactureImpaye

            ' The mode picks both the dialog title and the report layout passed to
            ' PrintEtatFactureImpayeTiers.
            Select Case _Mode

                Case ModeSuiviImpayeTiers.ControleLaitier
                    titre = "Impression d'une liste d'impayés d'un tiers"
                    modele = Lordaren.Facturation.Editions.Etats.ModeleListeFactureImpaye.Standard

                Case ModeSuiviImpayeTiers.IpgFlagPasseport
                    titre = "Impression d'une liste d'impayés IPG/CPB d'un tiers"
                    modele = Lordaren.Facturation.Editions.Etats.ModeleListeFactureImpaye.BloquePasseportIpg

                Case Else
                    Throw New InvalidOperationException("Le mode '{0}' n'est pas pris en charge dans cette fenêtre.".ToFormatInvariant(_Mode))

            End Select

            ' Invoices are loaded again from the Cheptel rather than reusing the _Factures
            ' collection shown in the grid.
            Dim lstFacture As FactureCollection = FactureCollection.Load(_Suivi.Cheptel)
            Using fPrint As New Lordaren.Facturation.Winforms.Krypton.Forms.Editions.PrintEtatFactureImpayeTiers(lstFacture, _Suivi.Cheptel, listOrga, titre, modele)
                fPrint.ShowDialog(InitialFormPosition.CenterScreen, Me)
            End Using

            ' Status and cursor are restored only after the modal print dialog closes.
            ResetAllStatusInfo()
            CursorSetDefaut()

        End Sub

        Private Sub dGrid_Factures_DoubleClick(ByVal sender As Object,
                                               ByVal e As EventArgs) Handles dGrid_Factures.DoubleClick

            VisuFacture()

        End Sub

        Private Sub dGrid_Factures_DataError(ByVal sender As Object,
                                             ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_Factures.DataError

            ' Only errors raised while displaying a cell are cancelled; errors in other contexts
            ' leave the event arguments untouched.
            If e.Context = DataGridViewDataErrorContexts.Display Then
                e.Cancel = True
            End If

        End Sub

        Private Sub lblCodeBellemex_LinkClicked(ByVal sender As Object,
                                               ByVal e As EventArgs) Handles lblCodeBellemex.LinkClicked

            ' Without a Cheptel there is no link to open.
            If _Suivi.Cheptel Is Nothing Then Return

            ' The object returned by OpenUrl is disposed as soon as the call returns, since
            ' nothing else uses it.
            Using navigateur = GallaTor.Common.Navigateur.OpenUrl(_Suivi.Cheptel.LienHttpBellemex)
            End Using

        End Sub

        Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)

            MyBase.OnCompteElements(e)

            ' With no bound invoices, the total shown is a literal 0 rather than TotalImpayeTtc.
            ' For example, an empty grid shows 0 invoices and a zero amount.
            If dBindFactures.Count = 0 Then
                StatusSetInfo(FormIcons.Information, "Nb factures : {0} - Total : {1:C2}", 0, 0)
            Else
                StatusSetInfo(FormIcons.Information, "Nb factures : {0} - Total : {1:C2}", dBindFactures.Count, _Suivi.TotalImpayeTtc)
            End If

            ' The button state is based on _Factures rather than the binding count. A Nothing
            ' collection or a Count of 0 disables it.
            btnViewDetail.Enabled = (_Factures IsNot Nothing AndAlso _Factures.Count <> 0)

        End Sub


        Private Sub VisuFacture()

            ' Current is Nothing, or not a Facture, when no row is selected; in that case nothing
            ' opens.
            Dim currentFact = TryCast(dBindFactures.Current, Facture)
            If currentFact Is Nothing Then Return

            ' A contribution is checked before an order, so an invoice that has both opens the
            ' contribution editor.
            If currentFact.HasComplementCotisation Then

                Dim cotisation As Cotisation = currentFact.ComplementCotisation.Copy

                Dim fMajCotisation As IMajCotisationForm = _FMajLoader.NewMajCotisationForm(cotisation)
                ' A Nothing result from the loader is reported to the user, and no window opens.
                If fMajCotisation Is Nothing Then
                    UserMessage.MessageCritical("Affichage impossible",
                                                "Une erreur s'est produite dans le chargement de la fenêtre de mise à jour des cotisations à partir du 'Loader'.")
                    Return
                End If

                fMajCotisation.LectureSeule = True  ' On active le mode Lecture seule
                CType(fMajCotisation, GallaTor.Winforms.Krypton.IShowWinform).ShowDialog(InitialFormPosition.CenterScreen, Me)
                ' This form is held outside a Using block, so it is disposed explicitly once the
                ' modal call returns.
                fMajCotisation.Dispose()

            ElseIf currentFact.HasCommande Then

                ' The order editor receives the result of Copy rather than the invoice's own
                ' Commande instance.
                Dim commande As Commande = currentFact.Commande.Copy
                Dim fMajCommande As IMajCommandeForm = _FMajLoader.NewMajCommandeForm(commande)
                If fMajCommande Is Nothing Then
                    UserMessage.MessageCritical("Affichage impossible",
                                                "Une erreur s'est produite dans le chargement de la fenêtre de mise à jour des commandes à partir du 'Loader'.")
                    Return
                End If

                fMajCommande.LectureSeule = True  ' On active le mode Lecture seule
                CType(fMajCommande, GallaTor.Winforms.Krypton.IShowWinform).ShowDialog(InitialFormPosition.CenterScreen, Me)
                fMajCommande.Dispose()

            Else

                ' This branch disposes the form it opens through a Using block.
                Using fMajFacture As IMajFactureForm = _FMajLoader.NewMajFactureForm(currentFact)
                    ' A Nothing form is reported and skipped; Using does not call Dispose on a
                    ' Nothing resource, so returning here is fine.
                    If fMajFacture Is Nothing Then
                        UserMessage.MessageCritical("Affichage impossible",
                                                    "Une erreur s'est produite dans le chargement de la fenêtre de mise à jour des factures à partir du 'Loader'.")
                        Return
                    End If

                    fMajFacture.LectureSeule = True  ' On active le mode Lecture seule
                    ' The IMajFactureForm is cast to IShowWinform to get the positioned modal
                    ' ShowDialog, the same way as in the other two branches.
                    CType(fMajFacture, GallaTor.Winforms.Krypton.IShowWinform).ShowDialog(InitialFormPosition.CenterScreen, Me)
                End Using
            End If

        End Sub


    End Class


End Namespace
