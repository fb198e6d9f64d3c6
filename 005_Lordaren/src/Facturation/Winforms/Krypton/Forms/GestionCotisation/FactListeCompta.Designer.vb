Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class FactListeCompta
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FactListeCompta))
        Me.Lbl_DerniereVersion = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.Btn_Print = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_ExtractXLS = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.Btn_Apercu = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ctlSaveFichier = New GallaTor.Winforms.Krypton.Controls.LabeledSaveFileTextBox()
        Me.ctlPrinter = New GallaTor.Winforms.Krypton.Controls.PrinterSelector()
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.cmbTypeCotis = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.txtLibelleZone = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.cmbEspece = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        Me.lblTitreParamGeneraux = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.ctlSaveFichier, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlPrinter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbTypeCotis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup3.Panel.SuspendLayout()
        Me.KryptonGroup3.SuspendLayout()
        CType(Me.txtLibelleZone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Lbl_DerniereVersion
        '
        Me.Lbl_DerniereVersion.Location = New System.Drawing.Point(5, 92)
        Me.Lbl_DerniereVersion.Name = "Lbl_DerniereVersion"
        Me.Lbl_DerniereVersion.Size = New System.Drawing.Size(170, 16)
        Me.Lbl_DerniereVersion.TabIndex = 8
        Me.Lbl_DerniereVersion.Values.Text = "Dernière version de la liste :  {0}"
        '
        'Btn_Print
        '
        Me.Btn_Print.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Print.Location = New System.Drawing.Point(496, 65)
        Me.Btn_Print.Name = "Btn_Print"
        Me.Btn_Print.Size = New System.Drawing.Size(87, 29)
        Me.Btn_Print.TabIndex = 5
        Me.Btn_Print.Values.Image = CType(resources.GetObject("Btn_Print.Values.Image"), System.Drawing.Image)
        Me.Btn_Print.Values.Text = "Imprimer"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(535, 445)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 30)
        Me.Btn_Fermer.TabIndex = 6
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'Btn_ExtractXLS
        '
        Me.Btn_ExtractXLS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ExtractXLS.Location = New System.Drawing.Point(427, 165)
        Me.Btn_ExtractXLS.Name = "Btn_ExtractXLS"
        Me.Btn_ExtractXLS.Size = New System.Drawing.Size(159, 29)
        Me.Btn_ExtractXLS.TabIndex = 6
        Me.Btn_ExtractXLS.Values.Image = CType(resources.GetObject("Btn_ExtractXLS.Values.Image"), System.Drawing.Image)
        Me.Btn_ExtractXLS.Values.Text = "Extraire le fichier Excel"
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(207, 38)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(120, 18)
        Me.ctlAnnee.TabIndex = 11
        Me.ctlAnnee.Titre = "Campagne"
        '
        'Btn_Apercu
        '
        Me.Btn_Apercu.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Apercu.Location = New System.Drawing.Point(323, 65)
        Me.Btn_Apercu.Name = "Btn_Apercu"
        Me.Btn_Apercu.Size = New System.Drawing.Size(167, 29)
        Me.Btn_Apercu.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near
        Me.Btn_Apercu.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far
        Me.Btn_Apercu.TabIndex = 10
        Me.Btn_Apercu.Values.Image = CType(resources.GetObject("Btn_Apercu.Values.Image"), System.Drawing.Image)
        Me.Btn_Apercu.Values.Text = "Apercu avant impression"
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(408, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Paramètres pour l'impression d'une nouvelle liste"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Location = New System.Drawing.Point(4, 226)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.ctlSaveFichier)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Print)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_Apercu)
        Me.KryptonGroup2.Panel.Controls.Add(Me.ctlPrinter)
        Me.KryptonGroup2.Panel.Controls.Add(Me.Btn_ExtractXLS)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Size = New System.Drawing.Size(605, 213)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 13
        '
        'ctlSaveFichier
        '
        Me.ctlSaveFichier.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlSaveFichier.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlSaveFichier.LabelText = "Nom du fichier Excel"
        Me.ctlSaveFichier.Location = New System.Drawing.Point(9, 137)
        Me.ctlSaveFichier.Name = "ctlSaveFichier"
        Me.ctlSaveFichier.Size = New System.Drawing.Size(574, 19)
        Me.ctlSaveFichier.TabIndex = 11
        '
        'ctlPrinter
        '
        Me.ctlPrinter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlPrinter.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlPrinter.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlPrinter.Location = New System.Drawing.Point(9, 38)
        Me.ctlPrinter.Name = "ctlPrinter"
        Me.ctlPrinter.Size = New System.Drawing.Size(574, 18)
        Me.ctlPrinter.TabIndex = 7
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(9, 104)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(493, 24)
        Me.KryptonLabel2.TabIndex = 1
        Me.KryptonLabel2.Values.Text = "Paramètres pour l'extraction de la liste dans un fichier Excel"
        '
        'cmbTypeCotis
        '
        Me.cmbTypeCotis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTypeCotis.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbTypeCotis.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeCotis.Location = New System.Drawing.Point(5, 65)
        Me.cmbTypeCotis.Name = "cmbTypeCotis"
        Me.cmbTypeCotis.Size = New System.Drawing.Size(431, 18)
        Me.cmbTypeCotis.TabIndex = 16
        Me.cmbTypeCotis.Titre = "Type"
        '
        'KryptonGroup3
        '
        Me.KryptonGroup3.Location = New System.Drawing.Point(4, 86)
        Me.KryptonGroup3.Name = "KryptonGroup3"
        '
        'KryptonGroup3.Panel
        '
        Me.KryptonGroup3.Panel.Controls.Add(Me.txtLibelleZone)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Lbl_DerniereVersion)
        Me.KryptonGroup3.Panel.Controls.Add(Me.cmbEspece)
        Me.KryptonGroup3.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup3.Panel.Controls.Add(Me.lblTitreParamGeneraux)
        Me.KryptonGroup3.Panel.Controls.Add(Me.cmbTypeCotis)
        Me.KryptonGroup3.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup3.Size = New System.Drawing.Size(605, 134)
        Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup3.StateCommon.Border.Rounding = 7
        Me.KryptonGroup3.TabIndex = 17
        '
        'txtLibelleZone
        '
        Me.txtLibelleZone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLibelleZone.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtLibelleZone.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLibelleZone.LabelText = "Zone"
        Me.txtLibelleZone.Location = New System.Drawing.Point(442, 65)
        Me.txtLibelleZone.MaxLength = 32767
        Me.txtLibelleZone.Name = "txtLibelleZone"
        Me.txtLibelleZone.Size = New System.Drawing.Size(141, 19)
        Me.txtLibelleZone.TabIndex = 19
        Me.txtLibelleZone.TextBackColor = System.Drawing.Color.Empty
        Me.txtLibelleZone.TextEnabled = False
        '
        'cmbEspece
        '
        Me.cmbEspece.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbEspece.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.cmbEspece.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbEspece.Location = New System.Drawing.Point(334, 38)
        Me.cmbEspece.Name = "cmbEspece"
        Me.cmbEspece.Size = New System.Drawing.Size(249, 18)
        Me.cmbEspece.TabIndex = 18
        Me.cmbEspece.Titre = "Espèce"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlOrganisme.Comptabilite = Nothing
        Me.ctlOrganisme.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(5, 38)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Organisme = Nothing
        Me.ctlOrganisme.Size = New System.Drawing.Size(196, 18)
        Me.ctlOrganisme.TabIndex = 17
        '
        'lblTitreParamGeneraux
        '
        Me.lblTitreParamGeneraux.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.lblTitreParamGeneraux.Location = New System.Drawing.Point(3, 3)
        Me.lblTitreParamGeneraux.Name = "lblTitreParamGeneraux"
        Me.lblTitreParamGeneraux.Size = New System.Drawing.Size(280, 24)
        Me.lblTitreParamGeneraux.TabIndex = 0
        Me.lblTitreParamGeneraux.Values.Text = "Sélection de la cotisation à traiter"
        '
        'FactListeCompta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
        Me.BanniereTexte = "Cette fenêtre permet de créer des liste de cotisation pour transmission au Servic" & _
            "e Comptabilité lorsque ces cotisations sont gérées par le service et non intégré" & _
            "es par le Service Comptabilité"
        Me.BanniereTitre = "Edition de liste pour le Service Comptabilité"
        Me.ClientSize = New System.Drawing.Size(612, 503)
        Me.Controls.Add(Me.KryptonGroup3)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.Btn_Fermer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FactListeCompta"
        Me.ShowBanniere = True
        Me.ShowInTaskbar = False
        Me.ShowSizeGrip = False
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Facturation - Cotisation - Liste pour comptabilité"
        Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.ctlSaveFichier, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlPrinter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbTypeCotis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.Panel.ResumeLayout(False)
        Me.KryptonGroup3.Panel.PerformLayout()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.ResumeLayout(False)
        CType(Me.txtLibelleZone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbEspece, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ctlOrganisme, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Print As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_ExtractXLS As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents Lbl_DerniereVersion As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents cmbTypeCotis As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents Btn_Apercu As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Private WithEvents lblTitreParamGeneraux As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents cmbEspece As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
    Private WithEvents txtLibelleZone As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents ctlPrinter As GallaTor.Winforms.Krypton.Controls.PrinterSelector
    Private WithEvents ctlSaveFichier As GallaTor.Winforms.Krypton.Controls.LabeledSaveFileTextBox

End Class
End Namespace
