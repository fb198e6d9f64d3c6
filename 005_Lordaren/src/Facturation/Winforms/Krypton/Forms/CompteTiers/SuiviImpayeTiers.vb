Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Extensions


Namespace Facturation.Winforms.Krypton.Forms.CompteTiers

    ''' <summary>
    ''' Suivi des impayés des cheptels : la liste des cheptels ayant des factures impayées, chargée
    ''' selon le mode (contrôle laitier : factures émises depuis plus de n mois ; IPG/CPB : titres
    ''' antérieurs à une date), dont chaque ligne ouvre le détail <see cref="DetailImpayeTiers"/>.
    ''' </summary>
    Public NotInheritable Class SuiviImpayeTiers : Inherits BaseForm


        ''' <summary>
        ''' Passed on to each DetailImpayeTiers opened from this list. It is required to be
        ''' non-Nothing.
        ''' </summary>
        Private ReadOnly _FMajLoader As BaseMajFormLoader
        ''' <summary>
        ''' Fixed at construction. It chooses the title, the visible filter, the loader and the
        ''' print model.
        ''' </summary>
        Private ReadOnly _Mode As ModeSuiviImpayeTiers
        ''' <summary>
        ''' The last loaded list. It is Nothing before the first search, or when the loader returns
        ''' Nothing; printing and the total both check for that.
        ''' </summary>
        Private _Suivis As SuiviImpayeCollection


        Public Sub New(ByVal fMajLoader As BaseMajFormLoader,
                       ByVal mode As ModeSuiviImpayeTiers)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' The check comes after InitializeComponent, so a missing loader fails after the
            ' controls have been created.
            If fMajLoader Is Nothing Then Throw New ArgumentNullException("fMajLoader")

            _FMajLoader = fMajLoader
            _Mode = mode

        End Sub

        Private Sub SuiviImpayeTiers_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

            ' Only two modes are supported. Any other mode fails when the form loads, not when it
            ' is constructed.
            Select Case _Mode

                Case ModeSuiviImpayeTiers.ControleLaitier
                    Text = "Contrôle Laitier - Suivi des impayés des cheptels"
                    txtNbMois.Visible = True
                    txtDtMaxTitre.Visible = False

                Case ModeSuiviImpayeTiers.IpgFlagPasseport
                    Text = "IPG/CPB - Suivi des impayés des cheptels"
                    txtNbMois.Visible = False
                    txtDtMaxTitre.Visible = True

                Case Else
                    Throw New InvalidOperationException("Le mode '{0}' n'est pas pris en charge dans cette fenêtre.".ToFormatInvariant(_Mode))

            End Select

            ' With no data yet, the status shows zero rows and a zero total, and both buttons are
            ' disabled.
            CompteElements()

        End Sub


        Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
            Close()
        End Sub

        Private Sub btnRechercher_Click(sender As Object, e As EventArgs) Handles btnRechercher.Click

            CursorSetHourglass()

            ' The contrôle laitier mode filters on the number of months in txtNbMois. The other
            ' mode, which Load limits to IpgFlagPasseport, uses only the date part of
            ' txtDtMaxTitre.
            If _Mode = ModeSuiviImpayeTiers.ControleLaitier Then
                _Suivis = SuiviImpayeCollection.LoadCL(txtNbMois.Value, AddressOf HandleBaseFormEvents)
            Else
                _Suivis = SuiviImpayeCollection.LoadIpg(txtDtMaxTitre.Value.Date, AddressOf HandleBaseFormEvents)
            End If

            ' The loaders return Nothing when the query gives no table.
            dBindSuivis.DataSource = If(_Suivis, SuiviImpayeCollection.NewInstance())

            ResetAllStatusInfo()
            CursorSetDefaut()
            ' Refreshes the row count, the total and the button states for the new list.
            CompteElements()

        End Sub

        Private Sub btnViewDetail_Click(sender As Object, e As EventArgs) Handles btnViewDetail.Click
            VisuDetail()
        End Sub

        Private Sub dGrid_Suivis_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Suivis.DoubleClick
            VisuDetail()
        End Sub

        Private Sub btnPrintListe_Click(sender As Object, e As EventArgs) Handles btnPrintListe.Click

            ' Printing does nothing when there is no list or the list is empty.
            If _Suivis Is Nothing OrElse _Suivis.Count = 0 Then Return

            Dim listOrganisme = OrganismeCollection.NewInstance
            ' The four organism codes are gathered into one combo entry, X_ELE, so the print form
            ' offers a single choice that covers all four.
            For Each cdOrga In {"CAIAE", "CARAE", "CRAEL", "EDE67"}
                listOrganisme.Add(Organisme.GetOrganisme(cdOrga))
            Next
            Dim listOrga As New GallaTor.UI.Specialized.StringComboItemCollection
            listOrga.Add("X_ELE", "Elevage uniquement (CAIA + CARA + CRA + CA67)", listOrganisme)

            ' The print model follows the mode: Standard for contrôle laitier, and the
            ' passport-blocking model otherwise.
            Dim modele = If(_Mode = ModeSuiviImpayeTiers.ControleLaitier,
                            Lordaren.Facturation.Editions.Etats.ModeleListeFactureImpaye.Standard,
                            Lordaren.Facturation.Editions.Etats.ModeleListeFactureImpaye.BloquePasseportIpg)

            Using fPrint As New Lordaren.Facturation.Winforms.Krypton.Forms.Editions.PrintEtatFactureImpayeGroupeTiers(_Suivis, listOrga, Text, modele)
                fPrint.ShowDialog(InitialFormPosition.CenterScreen, Me)
            End Using

        End Sub

        Private Sub dGrid_Suivis_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_Suivis.DataError
            If e.Context = DataGridViewDataErrorContexts.Display Then
                e.Cancel = True
            End If
        End Sub

        Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)

            MyBase.OnCompteElements(e)

            ' The total sums TotalImpayeTtc over the loaded list; for example, 120.50 and 79.50
            ' give 200.00, shown as currency with two decimals in the current culture. The row
            ' count comes from the binding source.
            Dim total As Decimal = If(_Suivis Is Nothing, 0D, _Suivis.Sum(Function(s) s.TotalImpayeTtc))
            StatusSetInfo(FormIcons.Information, "Nb cheptels : {0} - Total : {1:C2}", dBindSuivis.Count, total)

            ' Detail and print are enabled only when the grid has rows.
            btnViewDetail.Enabled = dBindSuivis.Count <> 0
            btnPrintListe.Enabled = dBindSuivis.Count <> 0

        End Sub


        Private Sub VisuDetail()

            ' Current is not a SuiviImpaye when no row is selected, and then nothing opens. The
            ' detail form is shown modally and disposed when it closes.
            Dim currentSuivi = TryCast(dBindSuivis.Current, SuiviImpaye)
            If currentSuivi Is Nothing Then Return

            Using fDetail As New DetailImpayeTiers(currentSuivi, _FMajLoader, _Mode)
                fDetail.ShowDialog(InitialFormPosition.CenterScreen, Me)
            End Using

        End Sub


    End Class


End Namespace
