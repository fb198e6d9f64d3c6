Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton

Imports Lordaren.Facturation.Objets

Namespace Elevage.Winforms.Krypton.Forms.Ipg

    ''' <summary>
    ''' Suivi du stock de documents de circulation : l'inventaire des mouvements (entrées et sorties
    ''' de documents) et le stock restant.
    ''' </summary>
    Partial Public NotInheritable Class StockDocCirc
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

        End Sub

        Private Sub StockDocCirc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Charger()
        End Sub

        Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
            Me.Close()
        End Sub

        Private Sub btnActualiser_Click(sender As Object, e As EventArgs) Handles btnActualiser.Click
            Charger()
        End Sub

        Private Sub Charger()

            Me.CursorSetHourglass()
            dBindInventaire.DataSource = If(InventaireDocCircCollection.Load(AddressOf Me.HandleBaseFormEvents), InventaireDocCircCollection.NewInstance())
            lblStockRestant.Text = String.Format("Stock restant : {0:N0} documents", InventaireDocCircCollection.GiveStockRestant(AddressOf Me.HandleBaseFormEvents))
            Me.ResetAllStatusInfo()
            Me.CursorSetDefaut()
            Me.StatusSetInfo(FormIcons.Information, "Nb mouvements : {0}", dBindInventaire.Count)

        End Sub

        Private Sub dGrid_Inventaire_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_Inventaire.DataError
            If e.Context = DataGridViewDataErrorContexts.Display Then
                e.Cancel = True
            End If
        End Sub

    End Class

End Namespace
