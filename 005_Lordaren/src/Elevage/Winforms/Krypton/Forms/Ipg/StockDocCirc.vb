Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton

Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security

Namespace Elevage.Winforms.Krypton.Forms.Ipg

    ''' <summary>
    ''' Suivi du stock de documents de circulation : l'inventaire des mouvements (entrées et sorties
    ''' de documents), le stock restant et la saisie d'un mouvement.
    ''' </summary>
    Partial Public NotInheritable Class StockDocCirc
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' The operation types are added once, when the form loads. Charger then fills the
        ''' inventory grid and the stock label.
        ''' </summary>
        Private Sub StockDocCirc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            cmbTypeOperation.Items.AddRange(DictionarySpecialized.TypeOperationDocCircDictionary.NewInstance().Values.ToArray())
            Charger()
        End Sub

        Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
            Me.Close()
        End Sub

        Private Sub btnActualiser_Click(sender As Object, e As EventArgs) Handles btnActualiser.Click
            Charger()
        End Sub

        ''' <summary>
        ''' Loads the movements and the remaining stock through two separate calls, each reporting
        ''' through HandleBaseFormEvents. A Nothing from Load is replaced by an empty collection so
        ''' the grid stays bound. The status is reset before the count is written, so the count is
        ''' what remains shown.
        ''' </summary>
        Private Sub Charger()

            Me.CursorSetHourglass()
            dBindInventaire.DataSource = If(InventaireDocCircCollection.Load(AddressOf Me.HandleBaseFormEvents), InventaireDocCircCollection.NewInstance())
            ' N0 adds group separators and drops decimals; under an English culture, 12345 shows
            ' as "12,345".
            lblStockRestant.Text = String.Format("Stock restant : {0:N0} documents", InventaireDocCircCollection.GiveStockRestant(AddressOf Me.HandleBaseFormEvents))
            Me.ResetAllStatusInfo()
            Me.CursorSetDefaut()
            Me.StatusSetInfo(FormIcons.Information, "Nb mouvements : {0}", dBindInventaire.Count)

        End Sub

        ''' <summary>
        ''' Le mouvement saisi passe les contrôles de MvtDocCirc avant d'être enregistré ; le tiers est
        ''' du type par défaut de l'utilisateur.
        ''' </summary>
        Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
            ' A blank tiers number gives Nothing. Otherwise the trimmed text is paired with the
            ' current user's default tiers type, which requires CurrentUser to be a LordarenUser.
            ' TypeOperation is Nothing when no RefFacturationDivers is selected.
            Dim mvt As New MvtDocCirc() With {.TypeOperation = TryCast(cmbTypeOperation.SelectedItem, RefFacturationDivers),
                                              .ModeRetrait = ckRetrait.Checked,
                                              .NombreDocuments = nudNombreDocuments.Value,
                                              .DateOperation = dtpDateOperation.Value,
                                              .NumeroTiers = If(String.IsNullOrWhiteSpace(txtNumeroTiers.Text), Nothing,
                                                                New IdentifiantTiers(txtNumeroTiers.Text.Trim(), CType(CurrentUser, LordarenUser).DefaultTiersType)),
                                              .Commentaire = txtCommentaire.Text}
            ' On success, the count is reset to zero and the list is reloaded. On failure, every
            ' entry is kept so it can be corrected.
            If mvt.SaveToDatabase() Then
                nudNombreDocuments.Value = 0
                Charger()
            End If
        End Sub

        Private Sub dGrid_Inventaire_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_Inventaire.DataError
            ' Only display-time errors are cancelled, which suppresses the grid's default error
            ' dialog. Errors in other contexts keep the default handling.
            If e.Context = DataGridViewDataErrorContexts.Display Then
                e.Cancel = True
            End If
        End Sub

    End Class

End Namespace
