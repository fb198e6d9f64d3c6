Imports GallaTor.Winforms.Krypton.Forms

Imports Lordaren.Krypton

Imports ComponentFactory.Krypton.Toolkit
Imports GallaTor.Winforms.Krypton.Controls

Partial Public NotInheritable Class GestBovinInscritManif
    Inherits BaseForm


    Friend WithEvents InfoBulle As System.Windows.Forms.ToolTip
    Friend WithEvents Btn_PrintPanneauBovin As KryptonButton
    Friend WithEvents dGridBovins As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents dBindEvenement As BindingSource
    Friend WithEvents dBindBovin As BindingSource

    Friend WithEvents Pan_MajBovin As Panel
    Friend WithEvents Btn_Fermer As KryptonButton
    Friend WithEvents Txt_DET_Adresse2 As KryptonTextBox
    Friend WithEvents Txt_DET_Ville As KryptonTextBox
    Friend WithEvents Txt_DET_CPostal As KryptonTextBox
    Friend WithEvents uChep_DET_NumChep As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Friend WithEvents Txt_DET_NomEleveur As KryptonTextBox
    Friend WithEvents Txt_DET_Adresse1 As KryptonTextBox
    Friend WithEvents DtPick_ECB_DtNaiss As LabeledDateSelector
    Friend WithEvents Btn_SupprimerBovin As KryptonButton
    Friend WithEvents Btn_ModifierBovin As KryptonButton
    Friend WithEvents Btn_AjouterBovin As KryptonButton
    Friend WithEvents Btn_EffacerBovin As KryptonButton
    Friend WithEvents btnAddBovin As KryptonButton
    Friend WithEvents Btn_RechargeAdresse As KryptonButton
    Friend WithEvents dBindListeBovin As BindingSource
    Friend WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Friend WithEvents hdrIdentite As KryptonHeaderGroup
    Friend WithEvents hdrDetenteur As KryptonHeaderGroup
    Friend WithEvents hdrPerformance As KryptonHeaderGroup
    Friend WithEvents hdrListeBovins As KryptonHeaderGroup
    Friend WithEvents Txt_Date_Manifestation As LabeledDateSelector
    Friend WithEvents grpDivers As GroupBox


    Friend WithEvents DtPick_DerniereIA As LabeledDateSelector
    Friend WithEvents txt_ECB_NomGPM As LabeledTextBox
    Friend WithEvents DtPick_PremierVelage As LabeledDateSelector
    Friend WithEvents btnActualiserCategorie As KryptonButton

    Friend WithEvents ctlBovin_Sujet As Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.LabeledBovinSelector
    Friend WithEvents ctlBovin_Mere As Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.LabeledBovinSelector
    Friend WithEvents ctlBovin_Pere As Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.LabeledBovinSelector
    Friend WithEvents txtNom_Mere As LabeledTextBox
    Friend WithEvents txtNom_Pere As LabeledTextBox
    Friend WithEvents txtNom_Sujet As LabeledTextBox
    Friend WithEvents txtRace_Mere As LabeledTextBox
    Friend WithEvents txtRace_Pere As LabeledTextBox
    Friend WithEvents txtRace_Sujet As LabeledTextBox
    Friend WithEvents txtAge_Sujet As LabeledDecimalTextBox
    Friend WithEvents cmbSexe_Sujet As LabeledComboBox
    Friend WithEvents ctlBovin_LoadBovin As Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.LabeledBovinSelector
    Friend WithEvents cmbManifestation As LabeledComboBox
    Friend WithEvents txtNumTravail As LabeledTextBox
    Friend WithEvents cmbCategorie As LabeledComboBox
    Friend WithEvents txtNbRangLactActuelle As LabeledDecimalTextBox
    Friend WithEvents grpPerfLaitieres As GroupBox
    Friend WithEvents txtNbPerfTA As LabeledDecimalTextBox
    Friend WithEvents txtNbPerfTB As LabeledDecimalTextBox
    Friend WithEvents txtNbPerfLait As LabeledDecimalTextBox
    Friend WithEvents txtNbPerfDureeLact As LabeledDecimalTextBox
    Friend WithEvents txtNbPerfNumLact As LabeledDecimalTextBox
End Class
