Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements CompteTiers.IMajCotisationForm

    'Required by the Windows Form Designer
    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.dtxtUbeVache = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.dtxtUbeBovins = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.panRemboursementN98 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.dtxtStockN98 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.dtxtStockN98Rembourse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.dtxtFranchise = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel13 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel14 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnRechargerStockN98 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblStockN98 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel16 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.txtNbPages = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtDtEditLivreBovin = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtNbBovins = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtSectCL = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.cmbCategorie = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.txtAnnee = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtTypeCotisation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtNbArticles = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtTotalTTC = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtTotalTva = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtTotalHT = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtOrganisme = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.chkElevageVeauxBoucherie = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.lblElevageVeauxBoucherie = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.panElevageVeauxBoucherie = New System.Windows.Forms.Panel()
        Me.tabPanels = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.panForfaitElevageOC = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel15 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblExplicationForfaitOC = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.panCvoOvins = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblCvoOvins = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtOvinsEngr = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.KryptonLabel18 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel17 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtOvinReproLait = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.lblTitreOvinsEngr = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtOvinReproViande = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.lblTitreOvinsRepro = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel26 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel25 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtUbeOvinsEngr = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtUbeOvinRepro = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtTotalOvinsEngr = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtTotalOvinRepro = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.LabeledTextBox1 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.KryptonLabel27 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblValeurUBEOvinRepro = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblValeurUBEOvinEngr = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage9 = New System.Windows.Forms.TabPage()
        Me.panCvoCaprins = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtUbeCaprinsEngr = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtUbeCaprinRepro = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtTotalCaprinsEngr = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtTotalCaprinRepro = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.panFacturationBouclesR2 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtNbFactBouclesR2_BREB = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesR2Conv_BREB = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesR2FDX_BREB = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesR2Elec_BREB = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesR2HDX_BREB = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.btnReloadFacturationR2 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTitFacturationBouclesR2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.panFacturationBouclesR2Conv = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtNbFactBouclesR2Conv_BR2C = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.btnReloadFacturationR2Conv = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTitFacturationBouclesR2Conv = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.panFacturationVeauxCPB = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtNbFactVeauxCPB = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.btnReloadVeauxCPB = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTitFacturationVeauxCPB = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnCvoOvinsReloadRecensement = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnCvoCaprinsReloadRecensement = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.LabeledTextBox12 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.LabeledTextBox11 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.LabeledTextBox8 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.btnRazCieOvins = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnRazCieCaprins = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.cmbEspeceRegroupement = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.KryptonLabel10 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblTitreCaprinsEngr = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtCaprinReproViande = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel20 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtCaprinsEngr = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel21 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtCaprinReproLait = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.lblTitreCaprinsRepro = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel30 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel31 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblValeurUBECaprinRepro = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblValeurUBECaprinEngr = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblCvoCaprins = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.LabeledTextBox2 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.TabPage10 = New System.Windows.Forms.TabPage()
        Me.panCvoForfaitOC = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.btnAppliquerCvoForfaitOC = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnRechargerCvoOC = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel44 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonCheckBox3 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel35 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonWrapLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonBorderEdge4 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.KryptonLabel36 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblStatutPaiement = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonHeaderGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.Btn_RechargerAdresseCour = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.TabPage11 = New System.Windows.Forms.TabPage()
        Me.panNbBovinsSuiviAPCA = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtNbBovinSuiviAPCA = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.KryptonLabel38 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnRechargerSuiviAPCA = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.txtDtFinSuiviAPCA = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtDtDebSuiviAPCA = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtArticleToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabPage23 = New System.Windows.Forms.TabPage()
        Me.panForfNotElec = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel93 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage24 = New System.Windows.Forms.TabPage()
        Me.panCotisCPB = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel96 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage12 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel2 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonButton1 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.LabeledTextBox3 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.LabeledTextBox4 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.LabeledDateSelector1 = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.KryptonBorderEdge5 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.KryptonCheckBox4 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonTextBox1 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonButton2 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonTextBox2 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel37 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonTextBox3 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel39 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonTextBox4 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel40 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonTextBox5 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel41 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonTextBox6 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TiersSelector1 = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
        Me.TabPage13 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel4 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.KryptonLabel42 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonCheckBox5 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.LabeledDecimalTextBox1 = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.LabeledDecimalTextBox2 = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.LabeledDateSelector2 = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.KryptonLabel43 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonButton3 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.TabPage14 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel5 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonButton4 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel45 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel46 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.KryptonLabel47 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel48 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel49 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonTextBox7 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonTextBox8 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonLabel55 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonTextBox9 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TabPage15 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel6 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.DecimalTextBox15 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox16 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox17 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel56 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel57 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonButton5 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel58 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel59 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage16 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel7 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.DecimalTextBox18 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox19 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox20 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel60 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel61 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonButton6 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel62 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel63 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage17 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel8 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel64 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel65 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DecimalTextBox21 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.TabPage18 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel9 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonWrapLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonLabel67 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage19 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel10 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonPanel11 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.KryptonWrapLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonCheckBox6 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.DecimalTextBox22 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox23 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox24 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox25 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel68 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel69 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DecimalTextBox26 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel70 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DecimalTextBox27 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel71 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DecimalTextBox28 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel72 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel73 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel74 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel75 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel76 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel77 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.LabeledTextBox5 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.TabPage20 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel12 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonPanel13 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.KryptonWrapLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonCheckBox7 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.DecimalTextBox29 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox30 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox31 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.DecimalTextBox32 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel78 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel79 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DecimalTextBox33 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel80 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DecimalTextBox34 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel81 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DecimalTextBox35 = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel82 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel83 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel84 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel85 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel86 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel87 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.LabeledTextBox6 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.TabPage21 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel14 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel88 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonWrapLabel7 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonBorderEdge6 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.KryptonLabel89 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonCheckBox8 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonButton7 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonButton8 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel90 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage22 = New System.Windows.Forms.TabPage()
        Me.KryptonPanel15 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.LabeledDateSelector3 = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.LabeledDateSelector4 = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.LabeledDecimalTextBox3 = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.KryptonLabel91 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonButton9 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ckSiteNeutreOvin = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.ckLogicielFTP = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.ckSiteNeutreBovin = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.ckEstElevageBovin = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.ckEstElevageOvin = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.btnRechargerForfaitNotifElect = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblContratCpb = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.dgwContratCpb = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.dBindContratCpb = New System.Windows.Forms.BindingSource(Me.components)
        Me.CodeRace = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateDebutContrat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateFinContrat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Editions = New System.Windows.Forms.TabPage()
        Me.panEditions = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblTitGridEditions = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnPrintLettreAnomalieCheque = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_Editions = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.btnEditionRelance = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnReeditionEdition = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.btnSupprimerEdition = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Col_LblRelance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LblTypeEdition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_DtHeEdition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Libelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_CdReponse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBindEditions = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtTypeFacture = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.lblRemise = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.dBindServiceNotifElec = New System.Windows.Forms.BindingSource(Me.components)
        Me.dGridNotifAboNotifElec = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ctlDetenteur = New Lordaren.Winforms.Krypton.Controls.TiersDetenteurSelector()
        Me.TabPage25 = New System.Windows.Forms.TabPage()
        Me.panDocCircOC = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.dtxtFinDocCircOC = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.dtxtDebDocCircOC = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.txtNbDocCircOC = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.KryptonLabel92 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnRechargeDocCircOC = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTransfertDetteATM = New System.Windows.Forms.Label()
        Me.panTransfertDetteATM = New System.Windows.Forms.Panel()
        Me.lblTransfertDetteAtmMontant = New System.Windows.Forms.Label()
        Me.TabPage26 = New System.Windows.Forms.TabPage()
        Me.panForfaitElevageBovin = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonWrapLabel8 = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonLabel94 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage27 = New System.Windows.Forms.TabPage()
        Me.panForfaitElevageVolaille = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblExplicationForfaitElevageVolailles = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonLabel95 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage28 = New System.Windows.Forms.TabPage()
        Me.panCvoVolaille = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel97 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblDtAboInternet = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.dBindDetailVolaille = New System.Windows.Forms.BindingSource(Me.components)
        Me.dGridVolailles = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.btnRechargerDetailVolailles = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ctlDetailVolaille = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajDetailCotisationVolaille()
        Me.CodeTypeVolaille = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateDebutPeriode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DateFinPeriode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Quantite = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage29 = New System.Windows.Forms.TabPage()
        Me.panFacturationBouclesN10 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.btnReloadFacturationN10 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTitFacturationBoucleN10 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtNbFactBouclesN10FDX_BN10 = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesN10_BN10 = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesN10HDX_BN10 = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.TabPage30 = New System.Windows.Forms.TabPage()
        Me.panFacturationBouclesR2Elec = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtNbFactBouclesR2FDX_BR2E = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesR2Elec_BR2E = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesR2HDX_BR2E = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.btnReloadFacturationR2Elec = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTitFacturationBouclesR2Elec = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnSpecForcerFacture = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.cmdModeFacture = New ComponentFactory.Krypton.Toolkit.KryptonCommand(Me.components)
        Me.btnSpecPasserPrelevement = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.cmdModePrelevement = New ComponentFactory.Krypton.Toolkit.KryptonCommand(Me.components)
        Me.lblLivreBovinsNombreArrondi = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblSuiviNombreArrondi = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblArticleFacultatif = New System.Windows.Forms.Label()
        Me.TabPage31 = New System.Windows.Forms.TabPage()
        Me.panAnnulation = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.picboxAnnulation = New System.Windows.Forms.PictureBox()
        Me.KryptonLabel98 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtMotifAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtUserAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDtAnnulation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.Ck_Annule = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonTextBox16 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonTextBox15 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonTextBox14 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonTextBox13 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KryptonTextBox11 = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txtCommune = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtCodePostal = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDistributionSpeciale = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtPays = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtAdressePrincipale = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtComplementAdresse = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDestinataire2 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.txtDestinataire1 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.btnTransfertATM = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.panScinderCVO = New System.Windows.Forms.Panel()
        Me.lblInfoMontantSansCVO = New System.Windows.Forms.Label()
        Me.DataGridView1 = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage33 = New System.Windows.Forms.TabPage()
        Me.panRecensementOC = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtNum_CaprinsViandeAnneePasse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtNum_OvinsViandeAnneePasse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtNum_OvinsLaitAnneePasse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtNum_TotalEngraisse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtNum_OvinsEngraisse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel105 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtNum_CaprinsViandeReproducteurs = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtNum_TotalAnneePasse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtNum_TotalReproducteurs = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtNum_CaprinsLaitAnneePasse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.txtNum_CaprinsLaitReproducteurs = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel29 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel99 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtNum_OvinsViandeReproducteurs = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel100 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtNum_CaprinsEngraisse = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel101 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtNum_OvinsLaitReproducteurs = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel102 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel103 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel104 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel107 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.LabeledTextBox7 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.btnRechargerRecensementOC = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.TabPage34 = New System.Windows.Forms.TabPage()
        Me.panCvoForfait_2015 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.btn_ReloadRecensement = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel109 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel110 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ckAvecCvoOvinsCaprins = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel111 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ckAvecCvoOvinsCaprins2015 = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.radCvoOvinsCaprinsForfait = New System.Windows.Forms.RadioButton()
        Me.radCvoOvinsCaprins = New System.Windows.Forms.RadioButton()
        Me.LabeledTextBox9 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.LabeledTextBox10 = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.lblMessageCVOForfaitOvinsCaprins = New System.Windows.Forms.Label()
        Me.btnSpecModeSpecial = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.cmdModeSpecial = New ComponentFactory.Krypton.Toolkit.KryptonCommand(Me.components)
        Me.TabPage35 = New System.Windows.Forms.TabPage()
        Me.panCaisseCoupDurVolailles = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblExplicationCaisseCoupDurVolailles = New ComponentFactory.Krypton.Toolkit.KryptonWrapLabel()
        Me.KryptonLabel108 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Lbl_Tbl_NbMvt = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Lbl_Tbl_Taux = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Lbl_Tbl_Papier = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Lbl_Tbl_Electronique = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Lbl_Tbl_Total = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel7 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnImprDetailTitre = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.TabPage36 = New System.Windows.Forms.TabPage()
        Me.TabPage37 = New System.Windows.Forms.TabPage()
        Me.TabPage38 = New System.Windows.Forms.TabPage()
        Me.TabPage39 = New System.Windows.Forms.TabPage()
        Me.panFacturationBouclesNaisBovin = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtNbFactBouclesN10FDX_BNAI = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesN10_BNAI = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBouclesN10HDX_BNAI = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.btnReloadFacturationBouclesNaisBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTitFacturationBouclesNaisBovin = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtNbFactBouclesN98_BNAI = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.txtNbFactBoucles_BNAI = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.panFacturationBouclesN98 = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.txtNbFactBouclesN98_BN98 = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox()
        Me.btnReloadFacturationBouclesN98 = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.lblTitFacturationBouclesN98 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.dBindCotisation = New System.Windows.Forms.BindingSource(Me.components)
        Me.chkAdherentInternet = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.Btn_Actualiser_LivreBovin = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_Mvt_Ignore = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Btn_Actualiser_NotifMvt = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Txt_NbMvtIgnore = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TblPan_NotifElectronique = New System.Windows.Forms.TableLayoutPanel()
        Me.Lbl_Tbl_TxtElectronique = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Lbl_Tbl_TxTotal = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Lbl_Tbl_NbMvtTotal = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Txt_NbMvtPapier = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.txt_NbMvtElectronique = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.Lbl_Tbl_TxPapier = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Pan_AvertModifInterdite = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.PicBox_Avertissement = New System.Windows.Forms.PictureBox()
        Me.Lbl_Avertissement = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.HeadGrp_Main = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.KryptonHeaderGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.Btn_Annuler = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Enregistrer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonHeaderGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.ListBox_Rubriques = New ComponentFactory.Krypton.Toolkit.KryptonListBox()
        Me.panAdresse = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.panFacturer = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.chkAFacturer = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox()
        Me.KryptonLabel9 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel8 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel6 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblTauxTva = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel5 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblTotalHT = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonBorderEdge2 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.lblTotalTva = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblTotalTtc = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblNombrePrix = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.panLivreBovins = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.panStatNotif = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.lblTitreStatNotifs = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.dBindArticle = New System.Windows.Forms.BindingSource(Me.components)
        Me.Btn_RechargerAdresseDet = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Lbl_Tiers = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.uTiers_NumTiers = New Lordaren.Winforms.Krypton.Controls.TiersSelector()
        Me.panRemise = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.txtQuantiteRemise = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.btnVoirFacture = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.panCvoBovins = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.dtxtUbeAutresBovins = New GallaTor.Winforms.Krypton.Controls.DecimalTextBox()
        Me.KryptonLabel12 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonLabel11 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnRechargerCvoBovins = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel4 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblTitreCvoBovins = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.TabPage40 = New System.Windows.Forms.TabPage()
        Me.Pan_AvertModifInterdite.SuspendLayout()
        Me.KryptonHeaderGroup1.Panel.SuspendLayout()
        Me.KryptonHeaderGroup1.SuspendLayout()
        Me.KryptonHeaderGroup2.Panel.SuspendLayout()
        Me.KryptonHeaderGroup2.SuspendLayout()
        Me.HeadGrp_Main.Panel.SuspendLayout()
        Me.HeadGrp_Main.SuspendLayout()
        Me.panFacturer.SuspendLayout()
        Me.tabPanels.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.panAdresse.SuspendLayout()
        Me.KryptonHeaderGroup3.Panel.SuspendLayout()
        Me.KryptonHeaderGroup3.SuspendLayout()
        Me.panTransfertDetteATM.SuspendLayout()
        Me.panScinderCVO.SuspendLayout()
        Me.TabPage31.SuspendLayout()
        Me.panAnnulation.SuspendLayout()
        Me.Editions.SuspendLayout()
        Me.panEditions.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.panLivreBovins.SuspendLayout()
        Me.panElevageVeauxBoucherie.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.panStatNotif.SuspendLayout()
        Me.TblPan_NotifElectronique.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.panRemise.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.panRemboursementN98.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.panCvoBovins.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.panForfaitElevageOC.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.panCvoOvins.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.panCvoCaprins.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.panCvoForfaitOC.SuspendLayout()
        Me.TabPage11.SuspendLayout()
        Me.panNbBovinsSuiviAPCA.SuspendLayout()
        Me.TabPage23.SuspendLayout()
        Me.panForfNotElec.SuspendLayout()
        Me.TabPage24.SuspendLayout()
        Me.panCotisCPB.SuspendLayout()
        Me.TabPage12.SuspendLayout()
        Me.KryptonPanel2.SuspendLayout()
        Me.TabPage13.SuspendLayout()
        Me.KryptonPanel4.SuspendLayout()
        Me.TabPage14.SuspendLayout()
        Me.KryptonPanel5.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TabPage15.SuspendLayout()
        Me.KryptonPanel6.SuspendLayout()
        Me.TabPage16.SuspendLayout()
        Me.KryptonPanel7.SuspendLayout()
        Me.TabPage17.SuspendLayout()
        Me.KryptonPanel8.SuspendLayout()
        Me.TabPage18.SuspendLayout()
        Me.KryptonPanel9.SuspendLayout()
        Me.TabPage19.SuspendLayout()
        Me.KryptonPanel10.SuspendLayout()
        Me.KryptonPanel11.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TabPage20.SuspendLayout()
        Me.KryptonPanel12.SuspendLayout()
        Me.KryptonPanel13.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TabPage21.SuspendLayout()
        Me.KryptonPanel14.SuspendLayout()
        Me.TabPage22.SuspendLayout()
        Me.KryptonPanel15.SuspendLayout()
        Me.TabPage25.SuspendLayout()
        Me.panDocCircOC.SuspendLayout()
        Me.TabPage26.SuspendLayout()
        Me.panForfaitElevageBovin.SuspendLayout()
        Me.TabPage27.SuspendLayout()
        Me.panForfaitElevageVolaille.SuspendLayout()
        Me.TabPage28.SuspendLayout()
        Me.panCvoVolaille.SuspendLayout()
        Me.TabPage29.SuspendLayout()
        Me.panFacturationBouclesN10.SuspendLayout()
        Me.TabPage30.SuspendLayout()
        Me.panFacturationBouclesR2Elec.SuspendLayout()
        Me.TabPage33.SuspendLayout()
        Me.panRecensementOC.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.TabPage34.SuspendLayout()
        Me.panCvoForfait_2015.SuspendLayout()
        Me.TabPage35.SuspendLayout()
        Me.panCaisseCoupDurVolailles.SuspendLayout()
        Me.TabPage36.SuspendLayout()
        Me.panFacturationBouclesNaisBovin.SuspendLayout()
        Me.TabPage37.SuspendLayout()
        Me.panFacturationBouclesN98.SuspendLayout()
        Me.TabPage38.SuspendLayout()
        Me.panFacturationBouclesR2.SuspendLayout()
        Me.TabPage39.SuspendLayout()
        Me.panFacturationBouclesR2Conv.SuspendLayout()
        Me.TabPage40.SuspendLayout()
        Me.panFacturationVeauxCPB.SuspendLayout()
        CType(Me.dBindCotisation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindArticle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.panRemboursementN98.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel13.Values.Text = "Stock :"
        Me.KryptonLabel14.Values.Text = "Remboursé :"
        Me.btnRechargerStockN98.Values.Text = "Recharger le stock N98"
        Me.lblStockN98.Values.Text = "Stock N98"
        Me.KryptonLabel16.Values.Text = "Franchise :"
        Me.txtNbPages.LabelText = "Nombre de pages"
        Me.txtDtEditLivreBovin.LabelText = "Date d'édition"
        Me.txtNbBovins.LabelText = "Nombre de bovins"
        Me.txtSectCL.Size = New System.Drawing.Size(400, 20)
        Me.txtSectCL.LabelText = "Secteur CL"
        Me.cmbCategorie.Titre = "Catégorie"
        Me.txtAnnee.Size = New System.Drawing.Size(400, 20)
        Me.txtAnnee.LabelText = "Année"
        Me.txtTypeCotisation.Size = New System.Drawing.Size(400, 20)
        Me.txtTypeCotisation.LabelText = "Type de cotisation"
        Me.txtNbArticles.LabelText = "Nombre d'articles"
        Me.txtTotalTTC.Size = New System.Drawing.Size(400, 20)
        Me.txtTotalTTC.LabelText = "Total TTC"
        Me.txtTotalTva.Size = New System.Drawing.Size(400, 20)
        Me.txtTotalTva.LabelText = "Total TVA"
        Me.txtTotalHT.Size = New System.Drawing.Size(400, 20)
        Me.txtTotalHT.LabelText = "Total HT"
        Me.txtOrganisme.Size = New System.Drawing.Size(400, 20)
        Me.txtOrganisme.LabelText = "Organisme"
        Me.chkElevageVeauxBoucherie.Values.Text = "Oui"
        Me.lblElevageVeauxBoucherie.Values.Text = "Elevage de veaux de boucherie"
        Me.panForfaitElevageOC.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel15.Values.Text = "Forfait élevage Ovins/Caprins"
        Me.lblExplicationForfaitOC.Size = New System.Drawing.Size(520, 44)
        Me.lblExplicationForfaitOC.AutoSize = False
        Me.panCvoOvins.Size = New System.Drawing.Size(580, 330)
        Me.lblCvoOvins.Values.Text = "C.V.O Ovins"
        Me.KryptonLabel18.Values.Text = "Lait"
        Me.KryptonLabel17.Values.Text = "Viande"
        Me.lblTitreOvinsEngr.Values.Text = "Engraissés"
        Me.lblTitreOvinsRepro.Values.Text = "Reproducteurs"
        Me.KryptonLabel26.Values.Text = "Total"
        Me.KryptonLabel25.Values.Text = "UBE"
        Me.LabeledTextBox1.Size = New System.Drawing.Size(400, 20)
        Me.LabeledTextBox1.LabelText = "Recensement"
        Me.panCvoCaprins.Size = New System.Drawing.Size(580, 330)
        Me.panFacturationBouclesR2.Size = New System.Drawing.Size(580, 330)
        Me.txtNbFactBouclesR2_BREB.LabelText = "Total boucles R2"
        Me.txtNbFactBouclesR2Conv_BREB.LabelText = "Boucles R2 Conv."
        Me.txtNbFactBouclesR2FDX_BREB.LabelText = "Boucles R2 FDX"
        Me.txtNbFactBouclesR2Elec_BREB.LabelText = "Boucles R2 Elec."
        Me.txtNbFactBouclesR2HDX_BREB.LabelText = "Boucles R2 HDX"
        Me.btnReloadFacturationR2.Values.Text = "Recharger"
        Me.panFacturationBouclesR2Conv.Size = New System.Drawing.Size(580, 330)
        Me.txtNbFactBouclesR2Conv_BR2C.LabelText = "Boucles R2 Conv."
        Me.btnReloadFacturationR2Conv.Values.Text = "Recharger"
        Me.panFacturationVeauxCPB.Size = New System.Drawing.Size(580, 330)
        Me.txtNbFactVeauxCPB.LabelText = "Nombre de veaux"
        Me.btnReloadVeauxCPB.Values.Text = "Recharger"
        Me.btnCvoOvinsReloadRecensement.Values.Text = "Recharger le recensement"
        Me.btnCvoCaprinsReloadRecensement.Values.Text = "Recharger le recensement"
        Me.LabeledTextBox12.Size = New System.Drawing.Size(400, 20)
        Me.LabeledTextBox11.Size = New System.Drawing.Size(400, 20)
        Me.LabeledTextBox8.Size = New System.Drawing.Size(400, 20)
        Me.btnRazCieOvins.Values.Text = "Remettre à zéro"
        Me.btnRazCieCaprins.Values.Text = "Remettre à zéro"
        Me.cmbEspeceRegroupement.Titre = "Espèces"
        Me.KryptonLabel10.Values.Text = "Lait"
        Me.lblTitreCaprinsEngr.Values.Text = "Engraissés"
        Me.KryptonLabel20.Values.Text = "Viande"
        Me.KryptonLabel21.Values.Text = "Total"
        Me.lblTitreCaprinsRepro.Values.Text = "Reproducteurs"
        Me.KryptonLabel31.Values.Text = "UBE"
        Me.lblCvoCaprins.Values.Text = "C.V.O Caprins"
        Me.LabeledTextBox2.Size = New System.Drawing.Size(400, 20)
        Me.LabeledTextBox2.LabelText = "Recensement"
        Me.panCvoForfaitOC.Size = New System.Drawing.Size(580, 330)
        Me.btnAppliquerCvoForfaitOC.Values.Text = "Appliquer le forfait"
        Me.btnRechargerCvoOC.Values.Text = "Recharger le recensement"
        Me.KryptonLabel44.Values.Text = "C.I.E forfaitaire Ovins/Caprins"
        Me.KryptonWrapLabel3.Size = New System.Drawing.Size(520, 44)
        Me.KryptonWrapLabel3.AutoSize = False
        Me.KryptonLabel36.Values.Text = "Statut du paiement :"
        Me.lblStatutPaiement.Size = New System.Drawing.Size(520, 44)
        Me.lblStatutPaiement.AutoSize = False
        Me.KryptonHeaderGroup3.Size = New System.Drawing.Size(560, 250)
        Me.KryptonHeaderGroup3.ValuesPrimary.Heading = "Adresse de facturation"
        Me.Btn_RechargerAdresseCour.Values.Text = "Recharger l'adresse de courrier"
        Me.panNbBovinsSuiviAPCA.Size = New System.Drawing.Size(580, 330)
        Me.txtNbBovinSuiviAPCA.LabelText = "Nombre de bovins"
        Me.KryptonLabel38.Values.Text = "Suivi A.P.C.A"
        Me.btnRechargerSuiviAPCA.Values.Text = "Recharger le suivi A.P.C.A"
        Me.txtDtFinSuiviAPCA.LabelText = "Fin du suivi"
        Me.txtDtDebSuiviAPCA.LabelText = "Début du suivi"
        Me.panForfNotElec.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel93.Values.Text = "Forfait notifications électroniques"
        Me.panCotisCPB.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel96.Values.Text = "Cotisation C.P.B"
        Me.LabeledTextBox3.Size = New System.Drawing.Size(400, 20)
        Me.LabeledTextBox4.Size = New System.Drawing.Size(400, 20)
        Me.KryptonWrapLabel4.Size = New System.Drawing.Size(520, 44)
        Me.KryptonWrapLabel4.AutoSize = False
        Me.KryptonWrapLabel5.Size = New System.Drawing.Size(520, 44)
        Me.KryptonWrapLabel5.AutoSize = False
        Me.LabeledTextBox5.Size = New System.Drawing.Size(400, 20)
        Me.KryptonWrapLabel6.Size = New System.Drawing.Size(520, 44)
        Me.KryptonWrapLabel6.AutoSize = False
        Me.LabeledTextBox6.Size = New System.Drawing.Size(400, 20)
        Me.KryptonWrapLabel7.Size = New System.Drawing.Size(520, 44)
        Me.KryptonWrapLabel7.AutoSize = False
        Me.ckSiteNeutreOvin.Values.Text = "Site neutre Ovin"
        Me.ckLogicielFTP.Values.Text = "Logiciel (FTP)"
        Me.ckSiteNeutreBovin.Values.Text = "Site neutre Bovin"
        Me.ckEstElevageBovin.Values.Text = "Est-Elevage Bovin"
        Me.ckEstElevageOvin.Values.Text = "Est-Elevage Ovin"
        Me.btnRechargerForfaitNotifElect.Values.Text = "Recharger les abonnements"
        Me.lblContratCpb.Values.Text = "Contrats C.P.B"
        Me.dgwContratCpb.Size = New System.Drawing.Size(560, 140)
        Me.dgwContratCpb.AutoGenerateColumns = False
        Me.dgwContratCpb.ReadOnly = True
        Me.dgwContratCpb.AllowUserToAddRows = False
        Me.dgwContratCpb.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CodeRace, Me.DateDebutContrat, Me.DateFinContrat})
        Me.dgwContratCpb.DataSource = Me.dBindContratCpb
        Me.panEditions.Size = New System.Drawing.Size(580, 330)
        Me.btnPrintLettreAnomalieCheque.Values.Text = "Lettre d'anomalie chèque"
        Me.dGrid_Editions.Size = New System.Drawing.Size(560, 140)
        Me.dGrid_Editions.AutoGenerateColumns = False
        Me.dGrid_Editions.ReadOnly = True
        Me.dGrid_Editions.AllowUserToAddRows = False
        Me.dGrid_Editions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_DtHeEdition, Me.Col_LblTypeEdition,
                Me.Col_Libelle, Me.Col_LblRelance, Me.Col_CdReponse})
        Me.dGrid_Editions.DataSource = Me.dBindEditions
        Me.btnEditionRelance.Values.Text = "Relancer"
        Me.btnReeditionEdition.Values.Text = "Rééditer"
        Me.btnSupprimerEdition.Values.Text = "Supprimer l'édition"
        Me.txtTypeFacture.Size = New System.Drawing.Size(400, 20)
        Me.txtTypeFacture.LabelText = "Type de facture"
        Me.dGridNotifAboNotifElec.Size = New System.Drawing.Size(560, 140)
        Me.dGridNotifAboNotifElec.AutoGenerateColumns = False
        Me.dGridNotifAboNotifElec.ReadOnly = True
        Me.dGridNotifAboNotifElec.AllowUserToAddRows = False
        Me.dGridNotifAboNotifElec.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1,
                Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.dGridNotifAboNotifElec.DataSource = Me.dBindServiceNotifElec
        Me.panDocCircOC.Size = New System.Drawing.Size(580, 330)
        Me.dtxtFinDocCircOC.LabelText = "Fin"
        Me.dtxtDebDocCircOC.LabelText = "Début"
        Me.txtNbDocCircOC.LabelText = "Nombre de documents"
        Me.KryptonLabel92.Values.Text = "Documents de circulation Ovins/Caprins"
        Me.btnRechargeDocCircOC.Values.Text = "Recharger les documents"
        Me.panForfaitElevageBovin.Size = New System.Drawing.Size(580, 330)
        Me.KryptonWrapLabel8.Size = New System.Drawing.Size(520, 44)
        Me.KryptonWrapLabel8.AutoSize = False
        Me.KryptonLabel94.Values.Text = "Forfait élevage Bovin"
        Me.panForfaitElevageVolaille.Size = New System.Drawing.Size(580, 330)
        Me.lblExplicationForfaitElevageVolailles.Size = New System.Drawing.Size(520, 44)
        Me.lblExplicationForfaitElevageVolailles.AutoSize = False
        Me.KryptonLabel95.Values.Text = "Forfait élevage Volailles"
        Me.panCvoVolaille.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel97.Values.Text = "C.V.O Volailles"
        Me.lblDtAboInternet.LabelText = "Abonnés au"
        Me.dGridVolailles.Size = New System.Drawing.Size(560, 140)
        Me.dGridVolailles.AutoGenerateColumns = False
        Me.dGridVolailles.ReadOnly = True
        Me.dGridVolailles.AllowUserToAddRows = False
        Me.dGridVolailles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CodeTypeVolaille, Me.DateDebutPeriode,
                Me.DateFinPeriode, Me.Quantite})
        Me.dGridVolailles.DataSource = Me.dBindDetailVolaille
        Me.btnRechargerDetailVolailles.Values.Text = "Recharger les mises en place"
        Me.panFacturationBouclesN10.Size = New System.Drawing.Size(580, 330)
        Me.btnReloadFacturationN10.Values.Text = "Recharger"
        Me.txtNbFactBouclesN10FDX_BN10.LabelText = "Boucles N10 FDX"
        Me.txtNbFactBouclesN10_BN10.LabelText = "Boucles N10"
        Me.txtNbFactBouclesN10HDX_BN10.LabelText = "Boucles N10 HDX"
        Me.panFacturationBouclesR2Elec.Size = New System.Drawing.Size(580, 330)
        Me.txtNbFactBouclesR2FDX_BR2E.LabelText = "Boucles R2 FDX"
        Me.txtNbFactBouclesR2Elec_BR2E.LabelText = "Boucles R2 Elec."
        Me.txtNbFactBouclesR2HDX_BR2E.LabelText = "Boucles R2 HDX"
        Me.btnReloadFacturationR2Elec.Values.Text = "Recharger"
        Me.lblLivreBovinsNombreArrondi.Values.Text = "(nombre arrondi)"
        Me.lblSuiviNombreArrondi.Values.Text = "(nombre arrondi)"
        Me.lblArticleFacultatif.Text = "Article facultatif"
        Me.panAnnulation.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel98.Values.Text = "Annulation de la cotisation"
        Me.txtMotifAnnulation.Size = New System.Drawing.Size(400, 20)
        Me.txtMotifAnnulation.LabelText = "Motif"
        Me.txtUserAnnulation.Size = New System.Drawing.Size(400, 20)
        Me.txtUserAnnulation.LabelText = "Annulée par"
        Me.txtDtAnnulation.LabelText = "Date d'annulation"
        Me.Ck_Annule.Values.Text = "Cotisation annulée"
        Me.txtCommune.Size = New System.Drawing.Size(400, 20)
        Me.txtCommune.LabelText = "Commune"
        Me.txtCodePostal.Size = New System.Drawing.Size(400, 20)
        Me.txtCodePostal.LabelText = "Code postal"
        Me.txtDistributionSpeciale.Size = New System.Drawing.Size(400, 20)
        Me.txtDistributionSpeciale.LabelText = "Distribution"
        Me.txtPays.Size = New System.Drawing.Size(400, 20)
        Me.txtPays.LabelText = "Pays"
        Me.txtAdressePrincipale.Size = New System.Drawing.Size(400, 20)
        Me.txtAdressePrincipale.LabelText = "Adresse"
        Me.txtComplementAdresse.Size = New System.Drawing.Size(400, 20)
        Me.txtComplementAdresse.LabelText = "Complément"
        Me.txtDestinataire2.Size = New System.Drawing.Size(400, 20)
        Me.txtDestinataire2.LabelText = "Destinataire 2"
        Me.txtDestinataire1.Size = New System.Drawing.Size(400, 20)
        Me.txtDestinataire1.LabelText = "Destinataire 1"
        Me.btnTransfertATM.Values.Text = "Transférer la C.V.O à l'A.T.M"
        Me.DataGridView1.Size = New System.Drawing.Size(560, 140)
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn4,
                Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6})
        Me.panRecensementOC.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel105.Values.Text = "Recensement Ovins/Caprins"
        Me.KryptonLabel29.Values.Text = "Caprins viande"
        Me.KryptonLabel100.Values.Text = "Reproducteurs"
        Me.KryptonLabel101.Values.Text = "Nés l'année passée"
        Me.KryptonLabel102.Values.Text = "Engraissés"
        Me.KryptonLabel103.Values.Text = "Ovins lait"
        Me.KryptonLabel104.Values.Text = "Ovins viande"
        Me.KryptonLabel107.Values.Text = "Caprins lait"
        Me.LabeledTextBox7.Size = New System.Drawing.Size(400, 20)
        Me.LabeledTextBox7.LabelText = "Recensement"
        Me.btnRechargerRecensementOC.Values.Text = "Recharger le recensement"
        Me.panCvoForfait_2015.Size = New System.Drawing.Size(580, 330)
        Me.btn_ReloadRecensement.Values.Text = "Recharger le recensement"
        Me.KryptonLabel109.Values.Text = "C.I.E Ovins/Caprins"
        Me.KryptonLabel110.Values.Text = "Bilan toutes espèces"
        Me.ckAvecCvoOvinsCaprins.Values.Text = "Avec C.I.E Ovins/Caprins"
        Me.ckAvecCvoOvinsCaprins2015.Values.Text = "Avec C.I.E"
        Me.radCvoOvinsCaprinsForfait.Text = "Forfait C.I.E"
        Me.radCvoOvinsCaprins.Text = "C.I.E calculée"
        Me.LabeledTextBox9.Size = New System.Drawing.Size(400, 20)
        Me.LabeledTextBox10.Size = New System.Drawing.Size(400, 20)
        Me.panCaisseCoupDurVolailles.Size = New System.Drawing.Size(580, 330)
        Me.lblExplicationCaisseCoupDurVolailles.Size = New System.Drawing.Size(520, 44)
        Me.lblExplicationCaisseCoupDurVolailles.AutoSize = False
        Me.KryptonLabel108.Values.Text = "Caisse ""Coup dur"" Volailles"
        Me.Lbl_Tbl_NbMvt.Values.Text = "Nombre"
        Me.Lbl_Tbl_Taux.Values.Text = "Taux"
        Me.Lbl_Tbl_Papier.Values.Text = "Papier"
        Me.Lbl_Tbl_Electronique.Values.Text = "Electronique"
        Me.Lbl_Tbl_Total.Values.Text = "Total"
        Me.btnImprDetailTitre.Values.Text = "Imprimer le détail du titre"
        Me.panFacturationBouclesNaisBovin.Size = New System.Drawing.Size(580, 330)
        Me.txtNbFactBouclesN10FDX_BNAI.LabelText = "Boucles N10 FDX"
        Me.txtNbFactBouclesN10_BNAI.LabelText = "Boucles N10"
        Me.txtNbFactBouclesN10HDX_BNAI.LabelText = "Boucles N10 HDX"
        Me.btnReloadFacturationBouclesNaisBovin.Values.Text = "Recharger"
        Me.txtNbFactBouclesN98_BNAI.LabelText = "Boucles N98"
        Me.txtNbFactBoucles_BNAI.LabelText = "Total boucles"
        Me.panFacturationBouclesN98.Size = New System.Drawing.Size(580, 330)
        Me.txtNbFactBouclesN98_BN98.LabelText = "Boucles N98"
        Me.btnReloadFacturationBouclesN98.Values.Text = "Recharger"
        Me.chkAdherentInternet.Values.Text = "Adhérent Internet"
        Me.Btn_Actualiser_LivreBovin.Values.Text = "Recharger le livre des bovins"
        Me.Lbl_Mvt_Ignore.Values.Text = "Mouvements ignorés"
        Me.Btn_Actualiser_NotifMvt.Values.Text = "Recharger les notifications"
        Me.btnFermer.Values.Text = "Fermer"
        Me.Btn_Annuler.Values.Text = "Annuler"
        Me.Btn_Enregistrer.Values.Text = "Enregistrer"
        Me.KryptonHeaderGroup1.ValuesPrimary.Heading = "Rubriques"
        Me.panAdresse.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel1.Values.Text = "Cotisation"
        Me.chkAFacturer.Values.Text = "A facturer"
        Me.KryptonLabel9.Values.Text = "Nombre x Prix :"
        Me.KryptonLabel8.Values.Text = "Total HT :"
        Me.KryptonLabel6.Values.Text = "TVA :"
        Me.KryptonLabel5.Values.Text = "Total TTC :"
        Me.panLivreBovins.Size = New System.Drawing.Size(580, 330)
        Me.panStatNotif.Size = New System.Drawing.Size(580, 330)
        Me.Btn_RechargerAdresseDet.Values.Text = "Recharger l'adresse de facturation"
        Me.Lbl_Tiers.Values.Text = "Tiers"
        Me.panRemise.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel3.Values.Text = "Remise exceptionnelle"
        Me.KryptonLabel2.Values.Text = "Quantité :"
        Me.btnVoirFacture.Values.Text = "Voir la facture"
        Me.panCvoBovins.Size = New System.Drawing.Size(580, 330)
        Me.KryptonLabel12.Values.Text = "UBE total :"
        Me.KryptonLabel11.Values.Text = "UBE autres bovins :"
        Me.btnRechargerCvoBovins.Values.Text = "Recharger les UBE"
        Me.KryptonLabel4.Values.Text = "UBE vaches :"
        Me.lblTitreCvoBovins.Values.Text = "C.I.E Bovins"
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage4.Text = "TabPage4"
        Me.TabPage5.Text = "TabPage5"
        Me.TabPage6.Text = "TabPage6"
        Me.TabPage7.Text = "TabPage7"
        Me.TabPage8.Text = "TabPage8"
        Me.TabPage9.Text = "TabPage9"
        Me.TabPage10.Text = "TabPage10"
        Me.TabPage11.Text = "TabPage11"
        Me.TabPage23.Text = "TabPage23"
        Me.TabPage24.Text = "TabPage24"
        Me.TabPage12.Text = "TabPage12"
        Me.TabPage13.Text = "TabPage13"
        Me.TabPage14.Text = "TabPage14"
        Me.TabPage15.Text = "TabPage15"
        Me.TabPage16.Text = "TabPage16"
        Me.TabPage17.Text = "TabPage17"
        Me.TabPage18.Text = "TabPage18"
        Me.TabPage19.Text = "TabPage19"
        Me.TabPage20.Text = "TabPage20"
        Me.TabPage21.Text = "TabPage21"
        Me.TabPage22.Text = "TabPage22"
        Me.Editions.Text = "Editions"
        Me.TabPage25.Text = "TabPage25"
        Me.TabPage26.Text = "TabPage26"
        Me.TabPage27.Text = "TabPage27"
        Me.TabPage28.Text = "TabPage28"
        Me.TabPage29.Text = "TabPage29"
        Me.TabPage30.Text = "TabPage30"
        Me.TabPage31.Text = "TabPage31"
        Me.TabPage33.Text = "TabPage33"
        Me.TabPage34.Text = "TabPage34"
        Me.TabPage35.Text = "TabPage35"
        Me.TabPage36.Text = "TabPage36"
        Me.TabPage37.Text = "TabPage37"
        Me.TabPage38.Text = "TabPage38"
        Me.TabPage39.Text = "TabPage39"
        Me.TabPage40.Text = "TabPage40"
        Me.TblPan_NotifElectronique.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnCount = 4
        Me.TableLayoutPanel5.ColumnCount = 4
        Me.TableLayoutPanel6.ColumnCount = 4
        Me.Col_DtHeEdition.DataPropertyName = "DateHeureEdition"
        Me.Col_DtHeEdition.HeaderText = "Date/heure"
        Me.Col_LblTypeEdition.DataPropertyName = "Modele"
        Me.Col_LblTypeEdition.HeaderText = "Edition"
        Me.Col_Libelle.DataPropertyName = "Rang"
        Me.Col_Libelle.HeaderText = "Rang"
        Me.Col_LblRelance.DataPropertyName = "EstDernierRang"
        Me.Col_LblRelance.HeaderText = "Dernière"
        Me.Col_CdReponse.DataPropertyName = "CodeReponse"
        Me.Col_CdReponse.HeaderText = "Réponse"
        Me.CodeRace.DataPropertyName = "CodeRace"
        Me.CodeRace.HeaderText = "Race"
        Me.DateDebutContrat.DataPropertyName = "DateDebutContrat"
        Me.DateDebutContrat.HeaderText = "Début"
        Me.DateFinContrat.DataPropertyName = "DateFinContrat"
        Me.DateFinContrat.HeaderText = "Fin"
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Service"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Service"
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "DateDebutAbonnement"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Début"
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "DateFinAbonnement"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Fin"
        Me.CodeTypeVolaille.DataPropertyName = "LibelleTypeVolaille"
        Me.CodeTypeVolaille.HeaderText = "Type"
        Me.DateDebutPeriode.DataPropertyName = "DateDebutPeriode"
        Me.DateDebutPeriode.HeaderText = "Début"
        Me.DateFinPeriode.DataPropertyName = "DateFinPeriode"
        Me.DateFinPeriode.HeaderText = "Fin"
        Me.Quantite.DataPropertyName = "Quantite"
        Me.Quantite.HeaderText = "Quantité"
        Me.btnSpecForcerFacture.KryptonCommand = Me.cmdModeFacture
        Me.btnSpecForcerFacture.Text = "Passer en facture"
        Me.btnSpecForcerFacture.UniqueName = "btnSpecForcerFacture"
        Me.cmdModeFacture.Text = "Passer en facture"
        Me.btnSpecPasserPrelevement.KryptonCommand = Me.cmdModePrelevement
        Me.btnSpecPasserPrelevement.Text = "Passer en prélèvement"
        Me.btnSpecPasserPrelevement.UniqueName = "btnSpecPasserPrelevement"
        Me.cmdModePrelevement.Text = "Passer en prélèvement"
        Me.btnSpecModeSpecial.KryptonCommand = Me.cmdModeSpecial
        Me.btnSpecModeSpecial.Text = "Mode spécial"
        Me.btnSpecModeSpecial.UniqueName = "btnSpecModeSpecial"
        Me.cmdModeSpecial.Text = "Mode spécial"
        Me.HeadGrp_Main.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnSpecForcerFacture,
                Me.btnSpecPasserPrelevement, Me.btnSpecModeSpecial})
        Me.dBindEditions.DataMember = "Editions"
        Me.dBindEditions.DataSource = Me.dBindCotisation
        Me.dBindDetailVolaille.DataMember = "DetailVolailles"
        Me.dBindDetailVolaille.DataSource = Me.dBindCotisation
        Me.dBindCotisation.DataSource = GetType(Lordaren.Facturation.Objets.Cotisation)
        Me.dBindArticle.DataSource = GetType(Lordaren.Facturation.Objets.CotisationArticle)
        Me.uTiers_NumTiers.DataBindings.Add(New System.Windows.Forms.Binding("NumeroTiers", Me.dBindCotisation, "NumeroTiers", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtOrganisme.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "CodeOrganisme", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtAnnee.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleAnnee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtTypeCotisation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleTypeCotisation", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtTypeFacture.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleTypeFacture", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtSectCL.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "SecteurCL", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.chkAdherentInternet.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindCotisation, "AdherantNotificationElectronique", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbArticles.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreArticles", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtTotalHT.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "TotalHT", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, "C2"))
        Me.txtTotalTva.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "TotalTva", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, "C2"))
        Me.txtTotalTTC.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "TotalTtc", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, "C2"))
        Me.lblStatutPaiement.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureLibelleStatutLong", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtDestinataire1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureDestinataire1", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtDestinataire2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureDestinataire2", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtComplementAdresse.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureComplementAdresse", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtAdressePrincipale.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureAdresseVoie", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtDistributionSpeciale.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureDistributionSpeciale", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtCodePostal.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureCodePostal", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtCommune.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureCommune", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtPays.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FacturePays", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.Ck_Annule.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindCotisation, "FactureAnnule", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtDtAnnulation.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "FactureDateAnnulation", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtUserAnnulation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureUserAnnulation", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtMotifAnnulation.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "FactureMotifAnnulation", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtDtEditLivreBovin.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "DateEditionLivreBovin", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbBovins.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBovins", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbPages.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombrePagesLivreBovins", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.Txt_NbMvtPapier.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "NombreMouvementPapier", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txt_NbMvtElectronique.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "NombreMouvementElectronique", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.Txt_NbMvtIgnore.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "NombreMouvementIgnore", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.Lbl_Tbl_NbMvtTotal.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "NombreTotalMouvement", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.Lbl_Tbl_TxPapier.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleTauxMouvementPapier", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.Lbl_Tbl_TxtElectronique.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleTauxMouvementElectronique", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.Lbl_Tbl_TxTotal.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleTauxMouvementTotal", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtQuantiteRemise.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "QuantiteRemise", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.dtxtStockN98.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreTotalN98", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.dtxtFranchise.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreFranchiseRemboursementN98", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.dtxtStockN98Rembourse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreRemboursementN98", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.dtxtUbeVache.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "UbeVache", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.dtxtUbeAutresBovins.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "UbeAutreBovins", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.dtxtUbeBovins.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "UbeTotalBovins", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.LabeledTextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleAnneeRecensementOC", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtOvinReproLait.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsLaitReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtOvinReproViande.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsViandeReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtTotalOvinRepro.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "TotalOvinsReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtUbeOvinRepro.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "UbeOvinsReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtOvinsEngr.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsEngraissesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtTotalOvinsEngr.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsEngraissesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtUbeOvinsEngr.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "UbeOvinsEngraissement", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.LabeledTextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleAnneeRecensementOC", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtCaprinReproLait.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsLaitReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtCaprinReproViande.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsViandeReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtTotalCaprinRepro.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "TotalCaprinsReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtUbeCaprinRepro.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "UbeCaprinsReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtCaprinsEngr.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsEngraissesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtTotalCaprinsEngr.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsEngraissesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtUbeCaprinsEngr.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "UbeCaprinsEngraissement", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.LabeledTextBox7.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindCotisation, "LibelleAnneeRecensementOC", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_OvinsLaitReproducteurs.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsLaitReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_OvinsViandeReproducteurs.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsViandeReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_CaprinsLaitReproducteurs.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsLaitReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_CaprinsViandeReproducteurs.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsViandeReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_OvinsLaitAnneePasse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsLaitNesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_OvinsViandeAnneePasse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsViandeNesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_CaprinsLaitAnneePasse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsLaitNesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_CaprinsViandeAnneePasse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsViandeNesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_OvinsEngraisse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "OvinsEngraissesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_CaprinsEngraisse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "CaprinsEngraissesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_TotalReproducteurs.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "TotalReproducteurs", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_TotalAnneePasse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "TotalNesAnneePassee", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNum_TotalEngraisse.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "TotalEngraissement", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNbBovinSuiviAPCA.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBovins", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtDtDebSuiviAPCA.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "DateDebutSuiviApca", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtDtFinSuiviAPCA.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "DateFinSuiviApca", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.ckEstElevageBovin.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindCotisation, "EstAbonneEstElevageBovin", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.ckEstElevageOvin.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindCotisation, "EstAbonneEstElevageOvin", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.ckSiteNeutreBovin.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindCotisation, "EstAbonneSiteNeutreBovin", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.ckSiteNeutreOvin.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindCotisation, "EstAbonneSiteNeutreOvin", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.ckLogicielFTP.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindCotisation, "EstAbonneFtp", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactVeauxCPB.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreVeauxCPB", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.dtxtDebDocCircOC.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "DateDebutDocCirculationOC", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.dtxtFinDocCircOC.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "DateFinDocCirculationOC", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNbDocCircOC.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreDocumentCirculationOC", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesN10HDX_BN10.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesN10Hdx", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesN10FDX_BN10.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesN10Fdx", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesN10_BN10.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesN10", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNbFactBouclesR2HDX_BR2E.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2Hdx", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesR2FDX_BR2E.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2Fdx", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesR2Elec_BR2E.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2Elec", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNbFactBouclesN98_BNAI.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesN98", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesN10HDX_BNAI.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesN10Hdx", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesN10FDX_BNAI.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesN10Fdx", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesN10_BNAI.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesN10", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNbFactBoucles_BNAI.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesNaissanceBovins", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNbFactBouclesN98_BN98.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesN98", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesR2Conv_BREB.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2Conv", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesR2HDX_BREB.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2Hdx", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesR2FDX_BREB.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2Fdx", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.txtNbFactBouclesR2Elec_BREB.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2Elec", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNbFactBouclesR2_BREB.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2", True, System.Windows.Forms.DataSourceUpdateMode.Never, Nothing, String.Empty))
        Me.txtNbFactBouclesR2Conv_BR2C.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindCotisation, "NombreBouclesR2Conv", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.chkAFacturer.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.dBindArticle, "Selectionne", True, System.Windows.Forms.DataSourceUpdateMode.OnValidation, Nothing, String.Empty))
        Me.HeadGrp_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonHeaderGroup1.Dock = System.Windows.Forms.DockStyle.Left
        Me.KryptonHeaderGroup1.Width = 190
        Me.ListBox_Rubriques.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_AvertModifInterdite.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pan_AvertModifInterdite.Height = 28
        Me.Lbl_Avertissement.ForeColor = System.Drawing.Color.Red
        Me.KryptonHeaderGroup2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.KryptonHeaderGroup2.Height = 62
        Me.KryptonHeaderGroup2.HeaderVisibleSecondary = False
        Me.panFacturer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tabPanels.Location = New System.Drawing.Point(0, 0)
        Me.tabPanels.Size = New System.Drawing.Size(600, 360)
        Me.txtArticleToolTip.ShowAlways = True
        Me.radCvoOvinsCaprins.AutoSize = True
        Me.radCvoOvinsCaprinsForfait.AutoSize = True
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.HeadGrp_Main, Me.KryptonHeaderGroup1, Me.Pan_AvertModifInterdite,
                Me.KryptonHeaderGroup2, Me.tabPanels})
        Me.PicBox_Avertissement.Location = New System.Drawing.Point(4, 6)
        Me.Lbl_Avertissement.Location = New System.Drawing.Point(26, 6)
        Me.Pan_AvertModifInterdite.Controls.AddRange(New System.Windows.Forms.Control() {Me.PicBox_Avertissement, Me.Lbl_Avertissement})
        Me.KryptonHeaderGroup1.Panel.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListBox_Rubriques})
        Me.Btn_Enregistrer.Location = New System.Drawing.Point(8, 6)
        Me.Btn_Annuler.Location = New System.Drawing.Point(174, 6)
        Me.btnVoirFacture.Location = New System.Drawing.Point(340, 6)
        Me.btnFermer.Location = New System.Drawing.Point(506, 6)
        Me.KryptonHeaderGroup2.Panel.Controls.AddRange(New System.Windows.Forms.Control() {Me.Btn_Enregistrer, Me.Btn_Annuler,
                Me.btnVoirFacture, Me.btnFermer})
        Me.HeadGrp_Main.Panel.Controls.AddRange(New System.Windows.Forms.Control() {Me.panFacturer})
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Location = New System.Drawing.Point(560, 8)
        Me.chkAFacturer.Location = New System.Drawing.Point(8, 8)
        Me.KryptonLabel9.Location = New System.Drawing.Point(120, 8)
        Me.lblNombrePrix.Location = New System.Drawing.Point(220, 8)
        Me.KryptonLabel8.Location = New System.Drawing.Point(8, 30)
        Me.lblTotalHT.Location = New System.Drawing.Point(80, 30)
        Me.KryptonLabel6.Location = New System.Drawing.Point(180, 30)
        Me.lblTauxTva.Location = New System.Drawing.Point(220, 30)
        Me.lblTotalTva.Location = New System.Drawing.Point(290, 30)
        Me.KryptonLabel5.Location = New System.Drawing.Point(390, 30)
        Me.lblTotalTtc.Location = New System.Drawing.Point(470, 30)
        Me.KryptonBorderEdge2.Location = New System.Drawing.Point(0, 50)
        Me.lblArticleFacultatif.Location = New System.Drawing.Point(8, 54)
        Me.lblRemise.Location = New System.Drawing.Point(160, 54)
        Me.panFacturer.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonBorderEdge1, Me.PictureBox1, Me.chkAFacturer,
                Me.KryptonLabel9, Me.lblNombrePrix, Me.KryptonLabel8, Me.lblTotalHT, Me.KryptonLabel6, Me.lblTauxTva, Me.lblTotalTva,
                Me.KryptonLabel5, Me.lblTotalTtc, Me.KryptonBorderEdge2, Me.lblArticleFacultatif, Me.lblRemise})
        Me.tabPanels.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2, Me.TabPage3, Me.TabPage4, Me.TabPage5,
                Me.TabPage6, Me.TabPage7, Me.TabPage8, Me.TabPage9, Me.TabPage10, Me.TabPage11, Me.TabPage12, Me.TabPage13, Me.TabPage14,
                Me.TabPage15, Me.TabPage16, Me.TabPage17, Me.TabPage18, Me.TabPage19, Me.TabPage20, Me.TabPage21, Me.TabPage22, Me.TabPage23,
                Me.TabPage24, Me.TabPage25, Me.TabPage26, Me.TabPage27, Me.TabPage28, Me.TabPage29, Me.TabPage30, Me.TabPage31, Me.TabPage33,
                Me.TabPage34, Me.TabPage35, Me.TabPage36, Me.TabPage37, Me.TabPage38, Me.TabPage39, Me.TabPage40, Me.Editions})
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.panAdresse})
        Empiler(Me.panAdresse.Controls, Me.KryptonLabel1, Me.Lbl_Tiers, Me.uTiers_NumTiers, Me.ctlDetenteur, Me.txtOrganisme, Me.txtAnnee,
                Me.txtTypeCotisation, Me.txtTypeFacture, Me.cmbCategorie, Me.txtSectCL, Me.chkAdherentInternet, Me.cmbEspeceRegroupement,
                Me.txtNbArticles, Me.txtTotalHT, Me.txtTotalTva, Me.txtTotalTTC, Me.KryptonLabel36, Me.lblStatutPaiement,
                Me.KryptonHeaderGroup3, Me.panTransfertDetteATM, Me.panScinderCVO)
        Empiler(Me.KryptonHeaderGroup3.Panel.Controls, Me.txtDestinataire1, Me.txtDestinataire2, Me.txtComplementAdresse,
                Me.txtAdressePrincipale, Me.txtDistributionSpeciale, Me.txtCodePostal, Me.txtCommune, Me.txtPays, Me.Btn_RechargerAdresseDet,
                Me.Btn_RechargerAdresseCour)
        Empiler(Me.panTransfertDetteATM.Controls, Me.lblTransfertDetteATM, Me.lblTransfertDetteAtmMontant)
        Empiler(Me.panScinderCVO.Controls, Me.lblInfoMontantSansCVO, Me.btnTransfertATM)
        Me.TabPage31.Controls.AddRange(New System.Windows.Forms.Control() {Me.panAnnulation, Me.DataGridView1, Me.KryptonTextBox11,
                Me.KryptonTextBox13, Me.KryptonTextBox14, Me.KryptonTextBox15, Me.KryptonTextBox16})
        Empiler(Me.panAnnulation.Controls, Me.picboxAnnulation, Me.KryptonLabel98, Me.Ck_Annule, Me.txtDtAnnulation, Me.txtUserAnnulation,
                Me.txtMotifAnnulation)
        Me.Editions.Controls.AddRange(New System.Windows.Forms.Control() {Me.panEditions})
        Empiler(Me.panEditions.Controls, Me.lblTitGridEditions, Me.dGrid_Editions, Me.btnSupprimerEdition, Me.btnReeditionEdition,
                Me.btnEditionRelance, Me.btnPrintLettreAnomalieCheque, Me.btnImprDetailTitre)
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.panLivreBovins})
        Empiler(Me.panLivreBovins.Controls, Me.txtDtEditLivreBovin, Me.txtNbBovins, Me.lblLivreBovinsNombreArrondi, Me.txtNbPages,
                Me.Btn_Actualiser_LivreBovin, Me.panElevageVeauxBoucherie)
        Empiler(Me.panElevageVeauxBoucherie.Controls, Me.lblElevageVeauxBoucherie, Me.chkElevageVeauxBoucherie)
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.panStatNotif})
        Empiler(Me.panStatNotif.Controls, Me.lblTitreStatNotifs, Me.TblPan_NotifElectronique, Me.Lbl_Mvt_Ignore, Me.Txt_NbMvtIgnore,
                Me.Btn_Actualiser_NotifMvt)
        Me.TblPan_NotifElectronique.AutoSize = True
        Me.TblPan_NotifElectronique.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonLabel7, Me.Lbl_Tbl_NbMvt,
                Me.Lbl_Tbl_Taux, Me.Lbl_Tbl_Papier, Me.Txt_NbMvtPapier, Me.Lbl_Tbl_TxPapier, Me.Lbl_Tbl_Electronique,
                Me.txt_NbMvtElectronique, Me.Lbl_Tbl_TxtElectronique, Me.Lbl_Tbl_Total, Me.Lbl_Tbl_NbMvtTotal, Me.Lbl_Tbl_TxTotal})
        Me.TabPage4.Controls.AddRange(New System.Windows.Forms.Control() {Me.panRemise})
        Empiler(Me.panRemise.Controls, Me.KryptonLabel3, Me.KryptonLabel2, Me.txtQuantiteRemise)
        Me.TabPage5.Controls.AddRange(New System.Windows.Forms.Control() {Me.panRemboursementN98})
        Empiler(Me.panRemboursementN98.Controls, Me.PictureBox2, Me.lblStockN98, Me.KryptonLabel13, Me.dtxtStockN98, Me.KryptonLabel16,
                Me.dtxtFranchise, Me.KryptonLabel14, Me.dtxtStockN98Rembourse, Me.btnRechargerStockN98)
        Me.TabPage6.Controls.AddRange(New System.Windows.Forms.Control() {Me.panCvoBovins})
        Empiler(Me.panCvoBovins.Controls, Me.lblTitreCvoBovins, Me.KryptonLabel4, Me.dtxtUbeVache, Me.KryptonLabel11, Me.dtxtUbeAutresBovins,
                Me.KryptonLabel12, Me.dtxtUbeBovins, Me.btnRechargerCvoBovins)
        Me.TabPage7.Controls.AddRange(New System.Windows.Forms.Control() {Me.panForfaitElevageOC})
        Empiler(Me.panForfaitElevageOC.Controls, Me.KryptonLabel15, Me.lblExplicationForfaitOC)
        Me.TabPage8.Controls.AddRange(New System.Windows.Forms.Control() {Me.panCvoOvins})
        Empiler(Me.panCvoOvins.Controls, Me.lblCvoOvins, Me.LabeledTextBox1, Me.TableLayoutPanel1, Me.LabeledTextBox8,
                Me.btnCvoOvinsReloadRecensement, Me.btnRazCieOvins)
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonLabel27, Me.KryptonLabel18, Me.KryptonLabel17,
                Me.KryptonLabel26, Me.KryptonLabel25, Me.lblTitreOvinsRepro, Me.txtOvinReproLait, Me.txtOvinReproViande,
                Me.txtTotalOvinRepro, Me.lblValeurUBEOvinRepro, Me.txtUbeOvinRepro, Me.lblTitreOvinsEngr, Me.txtOvinsEngr,
                Me.txtTotalOvinsEngr, Me.lblValeurUBEOvinEngr, Me.txtUbeOvinsEngr})
        Me.TabPage9.Controls.AddRange(New System.Windows.Forms.Control() {Me.panCvoCaprins})
        Empiler(Me.panCvoCaprins.Controls, Me.lblCvoCaprins, Me.LabeledTextBox2, Me.TableLayoutPanel2, Me.LabeledTextBox11,
                Me.btnCvoCaprinsReloadRecensement, Me.btnRazCieCaprins)
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonLabel10, Me.KryptonLabel20, Me.KryptonLabel21,
                Me.KryptonLabel30, Me.KryptonLabel31, Me.lblTitreCaprinsRepro, Me.txtCaprinReproLait, Me.txtCaprinReproViande,
                Me.txtTotalCaprinRepro, Me.lblValeurUBECaprinRepro, Me.txtUbeCaprinRepro, Me.lblTitreCaprinsEngr, Me.txtCaprinsEngr,
                Me.txtTotalCaprinsEngr, Me.lblValeurUBECaprinEngr, Me.txtUbeCaprinsEngr})
        Me.TabPage10.Controls.AddRange(New System.Windows.Forms.Control() {Me.panCvoForfaitOC})
        Empiler(Me.panCvoForfaitOC.Controls, Me.KryptonLabel44, Me.KryptonWrapLabel3, Me.KryptonBorderEdge4, Me.KryptonLabel35,
                Me.KryptonCheckBox3, Me.ckAvecCvoOvinsCaprins, Me.LabeledTextBox12, Me.btnRechargerCvoOC, Me.btnAppliquerCvoForfaitOC)
        Me.TabPage11.Controls.AddRange(New System.Windows.Forms.Control() {Me.panNbBovinsSuiviAPCA})
        Empiler(Me.panNbBovinsSuiviAPCA.Controls, Me.KryptonLabel38, Me.txtDtDebSuiviAPCA, Me.txtDtFinSuiviAPCA, Me.txtNbBovinSuiviAPCA,
                Me.lblSuiviNombreArrondi, Me.btnRechargerSuiviAPCA)
        Me.TabPage23.Controls.AddRange(New System.Windows.Forms.Control() {Me.panForfNotElec})
        Empiler(Me.panForfNotElec.Controls, Me.KryptonLabel93, Me.lblDtAboInternet, Me.ckEstElevageBovin, Me.ckEstElevageOvin,
                Me.ckSiteNeutreBovin, Me.ckSiteNeutreOvin, Me.ckLogicielFTP, Me.btnRechargerForfaitNotifElect, Me.dGridNotifAboNotifElec)
        Me.TabPage24.Controls.AddRange(New System.Windows.Forms.Control() {Me.panCotisCPB})
        Empiler(Me.panCotisCPB.Controls, Me.KryptonLabel96, Me.lblContratCpb, Me.dgwContratCpb)
        Me.TabPage12.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel2})
        Empiler(Me.KryptonPanel2.Controls, Me.TiersSelector1, Me.LabeledTextBox3, Me.LabeledTextBox4, Me.LabeledDateSelector1,
                Me.KryptonBorderEdge5, Me.KryptonCheckBox4, Me.KryptonLabel37, Me.KryptonTextBox1, Me.KryptonLabel39, Me.KryptonTextBox2,
                Me.KryptonLabel40, Me.KryptonTextBox3, Me.KryptonLabel41, Me.KryptonTextBox4, Me.KryptonTextBox5, Me.KryptonTextBox6,
                Me.KryptonButton1, Me.KryptonButton2)
        Me.TabPage13.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel4})
        Empiler(Me.KryptonPanel4.Controls, Me.Panel1, Me.KryptonLabel42, Me.KryptonCheckBox5, Me.LabeledDecimalTextBox1,
                Me.LabeledDecimalTextBox2, Me.LabeledDateSelector2, Me.KryptonLabel43, Me.KryptonButton3)
        Me.TabPage14.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel5})
        Empiler(Me.KryptonPanel5.Controls, Me.KryptonLabel45, Me.KryptonLabel46, Me.TableLayoutPanel3, Me.KryptonButton4)
        Me.TableLayoutPanel3.AutoSize = True
        Me.TableLayoutPanel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonLabel47, Me.KryptonTextBox7, Me.KryptonLabel48,
                Me.KryptonTextBox8, Me.KryptonLabel49, Me.KryptonTextBox9, Me.KryptonLabel55})
        Me.TabPage15.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel6})
        Empiler(Me.KryptonPanel6.Controls, Me.PictureBox5, Me.KryptonLabel56, Me.DecimalTextBox15, Me.KryptonLabel57, Me.DecimalTextBox16,
                Me.KryptonLabel58, Me.DecimalTextBox17, Me.KryptonLabel59, Me.KryptonButton5)
        Me.TabPage16.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel7})
        Empiler(Me.KryptonPanel7.Controls, Me.KryptonLabel60, Me.DecimalTextBox18, Me.KryptonLabel61, Me.DecimalTextBox19, Me.KryptonLabel62,
                Me.DecimalTextBox20, Me.KryptonLabel63, Me.KryptonButton6)
        Me.TabPage17.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel8})
        Empiler(Me.KryptonPanel8.Controls, Me.KryptonLabel64, Me.KryptonLabel65, Me.DecimalTextBox21)
        Me.TabPage18.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel9})
        Empiler(Me.KryptonPanel9.Controls, Me.KryptonLabel67, Me.KryptonWrapLabel4)
        Me.TabPage19.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel10})
        Empiler(Me.KryptonPanel10.Controls, Me.KryptonPanel11, Me.KryptonCheckBox6, Me.TableLayoutPanel4, Me.KryptonLabel72,
                Me.KryptonLabel73, Me.KryptonLabel74, Me.KryptonLabel75, Me.KryptonLabel76, Me.KryptonLabel77, Me.LabeledTextBox5)
        Empiler(Me.KryptonPanel11.Controls, Me.PictureBox6, Me.KryptonWrapLabel5)
        Me.TableLayoutPanel4.AutoSize = True
        Me.TableLayoutPanel4.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonLabel68, Me.KryptonLabel69, Me.KryptonLabel70,
                Me.KryptonLabel71, Me.DecimalTextBox22, Me.DecimalTextBox23, Me.DecimalTextBox24, Me.DecimalTextBox25, Me.DecimalTextBox26,
                Me.DecimalTextBox27, Me.DecimalTextBox28})
        Me.TabPage20.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel12})
        Empiler(Me.KryptonPanel12.Controls, Me.KryptonPanel13, Me.KryptonCheckBox7, Me.TableLayoutPanel5, Me.KryptonLabel82,
                Me.KryptonLabel83, Me.KryptonLabel84, Me.KryptonLabel85, Me.KryptonLabel86, Me.KryptonLabel87, Me.LabeledTextBox6)
        Empiler(Me.KryptonPanel13.Controls, Me.PictureBox7, Me.KryptonWrapLabel6)
        Me.TableLayoutPanel5.AutoSize = True
        Me.TableLayoutPanel5.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonLabel78, Me.KryptonLabel79, Me.KryptonLabel80,
                Me.KryptonLabel81, Me.DecimalTextBox29, Me.DecimalTextBox30, Me.DecimalTextBox31, Me.DecimalTextBox32, Me.DecimalTextBox33,
                Me.DecimalTextBox34, Me.DecimalTextBox35})
        Me.TabPage21.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel14})
        Empiler(Me.KryptonPanel14.Controls, Me.KryptonLabel88, Me.KryptonWrapLabel7, Me.KryptonBorderEdge6, Me.KryptonLabel89,
                Me.KryptonCheckBox8, Me.KryptonLabel90, Me.KryptonButton7, Me.KryptonButton8)
        Me.TabPage22.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonPanel15})
        Empiler(Me.KryptonPanel15.Controls, Me.KryptonLabel91, Me.LabeledDateSelector3, Me.LabeledDateSelector4, Me.LabeledDecimalTextBox3,
                Me.KryptonButton9)
        Me.TabPage25.Controls.AddRange(New System.Windows.Forms.Control() {Me.panDocCircOC})
        Empiler(Me.panDocCircOC.Controls, Me.KryptonLabel92, Me.dtxtDebDocCircOC, Me.dtxtFinDocCircOC, Me.txtNbDocCircOC, Me.btnRechargeDocCircOC)
        Me.TabPage26.Controls.AddRange(New System.Windows.Forms.Control() {Me.panForfaitElevageBovin})
        Empiler(Me.panForfaitElevageBovin.Controls, Me.KryptonLabel94, Me.KryptonWrapLabel8)
        Me.TabPage27.Controls.AddRange(New System.Windows.Forms.Control() {Me.panForfaitElevageVolaille})
        Empiler(Me.panForfaitElevageVolaille.Controls, Me.KryptonLabel95, Me.lblExplicationForfaitElevageVolailles)
        Me.TabPage28.Controls.AddRange(New System.Windows.Forms.Control() {Me.panCvoVolaille})
        Empiler(Me.panCvoVolaille.Controls, Me.KryptonLabel97, Me.dGridVolailles, Me.btnRechargerDetailVolailles, Me.ctlDetailVolaille)
        Me.TabPage29.Controls.AddRange(New System.Windows.Forms.Control() {Me.panFacturationBouclesN10})
        Empiler(Me.panFacturationBouclesN10.Controls, Me.PictureBox8, Me.lblTitFacturationBoucleN10, Me.txtNbFactBouclesN10HDX_BN10,
                Me.txtNbFactBouclesN10FDX_BN10, Me.txtNbFactBouclesN10_BN10, Me.btnReloadFacturationN10)
        Me.TabPage30.Controls.AddRange(New System.Windows.Forms.Control() {Me.panFacturationBouclesR2Elec})
        Empiler(Me.panFacturationBouclesR2Elec.Controls, Me.PictureBox9, Me.lblTitFacturationBouclesR2Elec, Me.txtNbFactBouclesR2HDX_BR2E,
                Me.txtNbFactBouclesR2FDX_BR2E, Me.txtNbFactBouclesR2Elec_BR2E, Me.btnReloadFacturationR2Elec)
        Me.TabPage33.Controls.AddRange(New System.Windows.Forms.Control() {Me.panRecensementOC})
        Empiler(Me.panRecensementOC.Controls, Me.KryptonLabel105, Me.LabeledTextBox7, Me.TableLayoutPanel6, Me.btnRechargerRecensementOC)
        Me.TableLayoutPanel6.AutoSize = True
        Me.TableLayoutPanel6.Controls.AddRange(New System.Windows.Forms.Control() {Me.KryptonLabel99, Me.KryptonLabel100, Me.KryptonLabel101,
                Me.KryptonLabel102, Me.KryptonLabel103, Me.txtNum_OvinsLaitReproducteurs, Me.txtNum_OvinsLaitAnneePasse,
                Me.txtNum_OvinsEngraisse, Me.KryptonLabel104, Me.txtNum_OvinsViandeReproducteurs, Me.txtNum_OvinsViandeAnneePasse,
                Me.txtNum_CaprinsEngraisse, Me.KryptonLabel107, Me.txtNum_CaprinsLaitReproducteurs, Me.txtNum_CaprinsLaitAnneePasse,
                Me.KryptonLabel29, Me.txtNum_CaprinsViandeReproducteurs, Me.txtNum_CaprinsViandeAnneePasse, Me.txtNum_TotalReproducteurs,
                Me.txtNum_TotalAnneePasse, Me.txtNum_TotalEngraisse})
        Me.TabPage34.Controls.AddRange(New System.Windows.Forms.Control() {Me.panCvoForfait_2015})
        Empiler(Me.panCvoForfait_2015.Controls, Me.KryptonLabel109, Me.KryptonLabel110, Me.ckAvecCvoOvinsCaprins2015, Me.KryptonLabel111,
                Me.radCvoOvinsCaprins, Me.radCvoOvinsCaprinsForfait, Me.LabeledTextBox9, Me.LabeledTextBox10,
                Me.lblMessageCVOForfaitOvinsCaprins, Me.btn_ReloadRecensement)
        Me.TabPage35.Controls.AddRange(New System.Windows.Forms.Control() {Me.panCaisseCoupDurVolailles})
        Empiler(Me.panCaisseCoupDurVolailles.Controls, Me.KryptonLabel108, Me.lblExplicationCaisseCoupDurVolailles)
        Me.TabPage36.Controls.AddRange(New System.Windows.Forms.Control() {Me.panFacturationBouclesNaisBovin})
        Empiler(Me.panFacturationBouclesNaisBovin.Controls, Me.lblTitFacturationBouclesNaisBovin, Me.txtNbFactBouclesN98_BNAI,
                Me.txtNbFactBouclesN10HDX_BNAI, Me.txtNbFactBouclesN10FDX_BNAI, Me.txtNbFactBouclesN10_BNAI, Me.txtNbFactBoucles_BNAI,
                Me.btnReloadFacturationBouclesNaisBovin)
        Me.TabPage37.Controls.AddRange(New System.Windows.Forms.Control() {Me.panFacturationBouclesN98})
        Empiler(Me.panFacturationBouclesN98.Controls, Me.lblTitFacturationBouclesN98, Me.txtNbFactBouclesN98_BN98, Me.btnReloadFacturationBouclesN98)
        Me.TabPage38.Controls.AddRange(New System.Windows.Forms.Control() {Me.panFacturationBouclesR2})
        Empiler(Me.panFacturationBouclesR2.Controls, Me.lblTitFacturationBouclesR2, Me.txtNbFactBouclesR2Conv_BREB,
                Me.txtNbFactBouclesR2HDX_BREB, Me.txtNbFactBouclesR2FDX_BREB, Me.txtNbFactBouclesR2Elec_BREB, Me.txtNbFactBouclesR2_BREB,
                Me.btnReloadFacturationR2)
        Me.TabPage39.Controls.AddRange(New System.Windows.Forms.Control() {Me.panFacturationBouclesR2Conv})
        Empiler(Me.panFacturationBouclesR2Conv.Controls, Me.lblTitFacturationBouclesR2Conv, Me.txtNbFactBouclesR2Conv_BR2C,
                Me.btnReloadFacturationR2Conv)
        Me.TabPage40.Controls.AddRange(New System.Windows.Forms.Control() {Me.panFacturationVeauxCPB})
        Empiler(Me.panFacturationVeauxCPB.Controls, Me.lblTitFacturationVeauxCPB, Me.txtNbFactVeauxCPB, Me.btnReloadVeauxCPB)
        '
        'MajCotisation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(789, 535)
        Me.Name = "MajCotisation"
        Me.Text = "Mise à jour d'une cotisation"
        CType(Me.dBindCotisation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindArticle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panFacturationVeauxCPB.ResumeLayout(False)
        Me.TabPage40.ResumeLayout(False)
        Me.panFacturationBouclesR2Conv.ResumeLayout(False)
        Me.TabPage39.ResumeLayout(False)
        Me.panFacturationBouclesR2.ResumeLayout(False)
        Me.TabPage38.ResumeLayout(False)
        Me.panFacturationBouclesN98.ResumeLayout(False)
        Me.TabPage37.ResumeLayout(False)
        Me.panFacturationBouclesNaisBovin.ResumeLayout(False)
        Me.TabPage36.ResumeLayout(False)
        Me.panCaisseCoupDurVolailles.ResumeLayout(False)
        Me.TabPage35.ResumeLayout(False)
        Me.panCvoForfait_2015.ResumeLayout(False)
        Me.TabPage34.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.panRecensementOC.ResumeLayout(False)
        Me.TabPage33.ResumeLayout(False)
        Me.panFacturationBouclesR2Elec.ResumeLayout(False)
        Me.TabPage30.ResumeLayout(False)
        Me.panFacturationBouclesN10.ResumeLayout(False)
        Me.TabPage29.ResumeLayout(False)
        Me.panCvoVolaille.ResumeLayout(False)
        Me.TabPage28.ResumeLayout(False)
        Me.panForfaitElevageVolaille.ResumeLayout(False)
        Me.TabPage27.ResumeLayout(False)
        Me.panForfaitElevageBovin.ResumeLayout(False)
        Me.TabPage26.ResumeLayout(False)
        Me.panDocCircOC.ResumeLayout(False)
        Me.TabPage25.ResumeLayout(False)
        Me.KryptonPanel15.ResumeLayout(False)
        Me.TabPage22.ResumeLayout(False)
        Me.KryptonPanel14.ResumeLayout(False)
        Me.TabPage21.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.KryptonPanel13.ResumeLayout(False)
        Me.KryptonPanel12.ResumeLayout(False)
        Me.TabPage20.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.KryptonPanel11.ResumeLayout(False)
        Me.KryptonPanel10.ResumeLayout(False)
        Me.TabPage19.ResumeLayout(False)
        Me.KryptonPanel9.ResumeLayout(False)
        Me.TabPage18.ResumeLayout(False)
        Me.KryptonPanel8.ResumeLayout(False)
        Me.TabPage17.ResumeLayout(False)
        Me.KryptonPanel7.ResumeLayout(False)
        Me.TabPage16.ResumeLayout(False)
        Me.KryptonPanel6.ResumeLayout(False)
        Me.TabPage15.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.KryptonPanel5.ResumeLayout(False)
        Me.TabPage14.ResumeLayout(False)
        Me.KryptonPanel4.ResumeLayout(False)
        Me.TabPage13.ResumeLayout(False)
        Me.KryptonPanel2.ResumeLayout(False)
        Me.TabPage12.ResumeLayout(False)
        Me.panCotisCPB.ResumeLayout(False)
        Me.TabPage24.ResumeLayout(False)
        Me.panForfNotElec.ResumeLayout(False)
        Me.TabPage23.ResumeLayout(False)
        Me.panNbBovinsSuiviAPCA.ResumeLayout(False)
        Me.TabPage11.ResumeLayout(False)
        Me.panCvoForfaitOC.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.panCvoCaprins.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.panCvoOvins.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.panForfaitElevageOC.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.panCvoBovins.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.panRemboursementN98.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.panRemise.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TblPan_NotifElectronique.ResumeLayout(False)
        Me.panStatNotif.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.panElevageVeauxBoucherie.ResumeLayout(False)
        Me.panLivreBovins.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.panEditions.ResumeLayout(False)
        Me.Editions.ResumeLayout(False)
        Me.panAnnulation.ResumeLayout(False)
        Me.TabPage31.ResumeLayout(False)
        Me.panScinderCVO.ResumeLayout(False)
        Me.panTransfertDetteATM.ResumeLayout(False)
        Me.KryptonHeaderGroup3.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup3.ResumeLayout(False)
        Me.panAdresse.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.tabPanels.ResumeLayout(False)
        Me.panFacturer.ResumeLayout(False)
        Me.HeadGrp_Main.Panel.ResumeLayout(False)
        Me.HeadGrp_Main.ResumeLayout(False)
        Me.KryptonHeaderGroup2.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup2.ResumeLayout(False)
        Me.KryptonHeaderGroup1.Panel.ResumeLayout(False)
        Me.KryptonHeaderGroup1.ResumeLayout(False)
        Me.Pan_AvertModifInterdite.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>Adds <paramref name="enfants"/> to <paramref name="parent"/>, one under the other.</summary>
    Private Shared Sub Empiler(ByVal parent As System.Windows.Forms.Control.ControlCollection, ByVal ParamArray enfants() As System.Windows.Forms.Control)
        Dim y As Integer = 8
        For Each enfant As System.Windows.Forms.Control In enfants
            enfant.Location = New System.Drawing.Point(8, y)
            parent.Add(enfant)
            y += enfant.Height + 6
        Next
    End Sub

    Private WithEvents dBindCotisation As BindingSource
    Private WithEvents chkAdherentInternet As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents Btn_Actualiser_LivreBovin As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Mvt_Ignore As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Btn_Actualiser_NotifMvt As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Txt_NbMvtIgnore As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents TblPan_NotifElectronique As TableLayoutPanel
    Private WithEvents Lbl_Tbl_TxtElectronique As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_TxTotal As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_Tbl_NbMvtTotal As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Txt_NbMvtPapier As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents txt_NbMvtElectronique As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Private WithEvents Lbl_Tbl_TxPapier As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Pan_AvertModifInterdite As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents PicBox_Avertissement As PictureBox
    Private WithEvents Lbl_Avertissement As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents HeadGrp_Main As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents KryptonHeaderGroup2 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents Btn_Annuler As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Enregistrer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonHeaderGroup1 As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Private WithEvents ListBox_Rubriques As ComponentFactory.Krypton.Toolkit.KryptonListBox
    Private WithEvents panAdresse As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents panFacturer As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents PictureBox1 As PictureBox
    Private WithEvents chkAFacturer As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Private WithEvents KryptonLabel9 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel8 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel6 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTauxTva As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel5 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTotalHT As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Private WithEvents lblTotalTva As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTotalTtc As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblNombrePrix As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents panLivreBovins As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents panStatNotif As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents lblTitreStatNotifs As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents dBindArticle As BindingSource
    Private WithEvents Btn_RechargerAdresseDet As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Tiers As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents uTiers_NumTiers As Lordaren.Winforms.Krypton.Controls.TiersSelector
    Private WithEvents panRemise As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents txtQuantiteRemise As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents btnVoirFacture As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents panCvoBovins As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents dtxtUbeAutresBovins As GallaTor.Winforms.Krypton.Controls.DecimalTextBox
    Private WithEvents KryptonLabel12 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonLabel11 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnRechargerCvoBovins As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonLabel4 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblTitreCvoBovins As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
