Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton

Imports Lordaren.Elevage.Objets.ControlePerfLait

Namespace Elevage.Winforms.Krypton.Forms.Statistiques

    ''' <summary>
    ''' Suivi de l'activité des agents du contrôle laitier : les bilans d'activité de l'année choisie,
    ''' par contrôleur, mois et type d'activité.
    ''' </summary>
    Partial Public NotInheritable Class SuiviActiviteCL
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            txtAnnee.Value = Date.Today.Year

        End Sub

        Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
            Me.Close()
        End Sub

        Private Sub btnRechercher_Click(sender As Object, e As EventArgs) Handles btnRechercher.Click

            Me.CursorSetHourglass()
            dBindBilans.DataSource = BilanActiviteCLCollection.Load(New Annee(CInt(txtAnnee.Value)), AddressOf Me.HandleBaseFormEvents)
            Me.ResetAllStatusInfo()
            Me.CursorSetDefaut()
            Me.StatusSetInfo(FormIcons.Information, "Nb bilans : {0}", dBindBilans.Count)

        End Sub

        Private Sub dGrid_Bilans_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_Bilans.DataError
            If e.Context = DataGridViewDataErrorContexts.Display Then
                e.Cancel = True
            End If
        End Sub

    End Class

End Namespace
