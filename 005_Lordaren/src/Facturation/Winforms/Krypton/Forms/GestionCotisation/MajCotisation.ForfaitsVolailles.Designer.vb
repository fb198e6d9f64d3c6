#Region "Imports"

Imports Lordaren.Facturation.Winforms.Krypton.Controls

#End Region

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation

    Partial Public NotInheritable Class MajCotisation
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
        Implements Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCotisationForm

#Region "Declaration des variables d'objets graphiques"

#Region "Onglet 20 - Editions"

        Private WithEvents btnEditionRelance As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents btnReeditionEdition As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents btnSupprimerEdition As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents Col_LblRelance As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_LblTypeEdition As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_DtHeEdition As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_Libelle As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Col_CdReponse As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents dBindEditions As System.Windows.Forms.BindingSource
#End Region

#Region "Onglet 21 - Choix Factures"

        Private WithEvents txtTypeFacture As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Private WithEvents lblRemise As ComponentFactory.Krypton.Toolkit.KryptonLabel
#End Region

#Region "Onglet 21 - Sous-onglet Services AGV/Entr'Avé/Notif Elec"

        Private WithEvents dBindServiceNotifElec As System.Windows.Forms.BindingSource
        Private WithEvents dGridNotifAboNotifElec As GallaTor.Winforms.Krypton.Controls.DataGridView
        Private WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn

        Private WithEvents ctlDetenteur As Lordaren.Winforms.Krypton.Controls.TiersDetenteurSelector
#End Region

#Region "Onglet 21bis - Choix Factures"

        Private WithEvents TabPage25 As System.Windows.Forms.TabPage
#Region "Documentation circulaire OC"
        Private WithEvents panDocCircOC As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents dtxtFinDocCircOC As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        Private WithEvents dtxtDebDocCircOC As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
        Private WithEvents txtNbDocCircOC As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Private WithEvents KryptonLabel92 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents btnRechargeDocCircOC As ComponentFactory.Krypton.Toolkit.KryptonButton
#End Region
#Region "Transfert Detettes ATM"
        Private WithEvents lblTransfertDetteATM As System.Windows.Forms.Label
        Private WithEvents panTransfertDetteATM As System.Windows.Forms.Panel
        Private WithEvents lblTransfertDetteAtmMontant As System.Windows.Forms.Label
#End Region
#End Region

#Region "Onglet Forfait Elevage bovin"
        Private WithEvents TabPage26 As System.Windows.Forms.TabPage
        Private WithEvents panForfaitElevageBovin As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents KryptonWrapLabel8 As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Private WithEvents KryptonLabel94 As ComponentFactory.Krypton.Toolkit.KryptonLabel
#End Region

#Region "Onglet Forfait Elevage Volaille"
        Private WithEvents TabPage27 As System.Windows.Forms.TabPage
        Private WithEvents panForfaitElevageVolaille As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents lblExplicationForfaitElevageVolailles As ComponentFactory.Krypton.Toolkit.KryptonWrapLabel
        Private WithEvents KryptonLabel95 As ComponentFactory.Krypton.Toolkit.KryptonLabel
#End Region

#Region "Diffusion CVO Volaille"
        Private WithEvents TabPage28 As System.Windows.Forms.TabPage
        Private WithEvents panCvoVolaille As ComponentFactory.Krypton.Toolkit.KryptonPanel
        Private WithEvents KryptonLabel97 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents lblDtAboInternet As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
#End Region


#Region "Détail Cotisations volailles"
        Private WithEvents dBindDetailVolaille As System.Windows.Forms.BindingSource
        Private WithEvents dGridVolailles As GallaTor.Winforms.Krypton.Controls.DataGridView
        Private WithEvents btnRechargerDetailVolailles As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents ctlDetailVolaille As Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajDetailCotisationVolaille

        Private WithEvents CodeTypeVolaille As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents DateDebutPeriode As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents DateFinPeriode As System.Windows.Forms.DataGridViewTextBoxColumn
        Private WithEvents Quantite As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region

#Region "Facturation Boucle N10"
        Private WithEvents TabPage29 As System.Windows.Forms.TabPage
        Private WithEvents panFacturationBouclesN10 As ComponentFactory.Krypton.Toolkit.KryptonPanel

        Private WithEvents PictureBox8 As System.Windows.Forms.PictureBox
        Private WithEvents btnReloadFacturationN10 As ComponentFactory.Krypton.Toolkit.KryptonButton
        Private WithEvents lblTitFacturationBoucleN10 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Private WithEvents txtNbFactBouclesN10FDX_BN10 As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Private WithEvents txtNbFactBouclesN10_BN10 As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Private WithEvents txtNbFactBouclesN10HDX_BN10 As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
#End Region

#Region "Facturation Entr'avé - Onglet partie gauche"
        Private WithEvents TabPage30 As System.Windows.Forms.TabPage
        Private WithEvents panFacturationBouclesR2Elec As ComponentFactory.Krypton.Toolkit.KryptonPanel
#End Region
#End Region

    End Class

End Namespace
