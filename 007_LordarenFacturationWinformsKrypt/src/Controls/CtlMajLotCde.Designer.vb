Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlMajLotCde
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlMajLotCde))
        Me.Btn_ViewDetail = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_PrintListe = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Creer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Annuler = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Supprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Btn_Modifier = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.Txt_Commentaire = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.dBindLot = New System.Windows.Forms.BindingSource(Me.components)
        Me.Txt_RefExterne = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.DtPick_DtCreation = New GallaTor.Winforms.Krypton.Controls.LabeledDateSelector()
        Me.Txt_Type = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox()
        Me.Lbl_Titre = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lblId = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.btnCreerImprimer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        CType(Me.Txt_Commentaire, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindLot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_RefExterne, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DtPick_DtCreation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Txt_Type, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_ViewDetail
        '
        Me.Btn_ViewDetail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_ViewDetail.Location = New System.Drawing.Point(82, 100)
        Me.Btn_ViewDetail.Name = "Btn_ViewDetail"
        Me.Btn_ViewDetail.Size = New System.Drawing.Size(133, 24)
        Me.Btn_ViewDetail.TabIndex = 22
        Me.Btn_ViewDetail.Values.Image = CType(resources.GetObject("Btn_ViewDetail.Values.Image"), System.Drawing.Image)
        Me.Btn_ViewDetail.Values.Text = "Voir les commandes"
        '
        'Btn_PrintListe
        '
        Me.Btn_PrintListe.Location = New System.Drawing.Point(216, 100)
        Me.Btn_PrintListe.Name = "Btn_PrintListe"
        Me.Btn_PrintListe.Size = New System.Drawing.Size(101, 24)
        Me.Btn_PrintListe.TabIndex = 21
        Me.Btn_PrintListe.Values.Image = CType(resources.GetObject("Btn_PrintListe.Values.Image"), System.Drawing.Image)
        Me.Btn_PrintListe.Values.Text = "Imprimer le lot"
        '
        'Btn_Creer
        '
        Me.Btn_Creer.Location = New System.Drawing.Point(414, 100)
        Me.Btn_Creer.Name = "Btn_Creer"
        Me.Btn_Creer.Size = New System.Drawing.Size(65, 24)
        Me.Btn_Creer.TabIndex = 11
        Me.Btn_Creer.Values.Image = CType(resources.GetObject("Btn_Creer.Values.Image"), System.Drawing.Image)
        Me.Btn_Creer.Values.Text = "Créer  "
        '
        'Btn_Annuler
        '
        Me.Btn_Annuler.Location = New System.Drawing.Point(9, 100)
        Me.Btn_Annuler.Name = "Btn_Annuler"
        Me.Btn_Annuler.Size = New System.Drawing.Size(72, 24)
        Me.Btn_Annuler.TabIndex = 8
        Me.Btn_Annuler.Values.Image = CType(resources.GetObject("Btn_Annuler.Values.Image"), System.Drawing.Image)
        Me.Btn_Annuler.Values.Text = "Annuler"
        '
        'Btn_Supprimer
        '
        Me.Btn_Supprimer.Location = New System.Drawing.Point(394, 100)
        Me.Btn_Supprimer.Name = "Btn_Supprimer"
        Me.Btn_Supprimer.Size = New System.Drawing.Size(85, 24)
        Me.Btn_Supprimer.TabIndex = 10
        Me.Btn_Supprimer.Values.Image = CType(resources.GetObject("Btn_Supprimer.Values.Image"), System.Drawing.Image)
        Me.Btn_Supprimer.Values.Text = "Supprimer"
        '
        'Btn_Modifier
        '
        Me.Btn_Modifier.Location = New System.Drawing.Point(318, 100)
        Me.Btn_Modifier.Name = "Btn_Modifier"
        Me.Btn_Modifier.Size = New System.Drawing.Size(75, 24)
        Me.Btn_Modifier.TabIndex = 9
        Me.Btn_Modifier.Values.Image = CType(resources.GetObject("Btn_Modifier.Values.Image"), System.Drawing.Image)
        Me.Btn_Modifier.Values.Text = "Modifier"
        '
        'Txt_Commentaire
        '
        Me.Txt_Commentaire.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Commentaire.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindLot, "Commentaire", True))
        Me.Txt_Commentaire.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Commentaire.LabelText = "Commentaire"
        Me.Txt_Commentaire.Location = New System.Drawing.Point(9, 75)
        Me.Txt_Commentaire.MaxLength = 255
        Me.Txt_Commentaire.Name = "Txt_Commentaire"
        Me.Txt_Commentaire.Size = New System.Drawing.Size(470, 19)
        Me.Txt_Commentaire.TabIndex = 7
        Me.Txt_Commentaire.TextBackColor = System.Drawing.Color.Empty
        '
        'dBindLot
        '
        Me.dBindLot.DataSource = GetType(Lordaren.Facturation.Objets.LotCde)
        '
        'Txt_RefExterne
        '
        Me.Txt_RefExterne.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_RefExterne.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindLot, "ReferenceExterne", True))
        Me.Txt_RefExterne.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_RefExterne.LabelText = "Ref. Externe"
        Me.Txt_RefExterne.Location = New System.Drawing.Point(175, 50)
        Me.Txt_RefExterne.MaxLength = 30
        Me.Txt_RefExterne.Name = "Txt_RefExterne"
        Me.Txt_RefExterne.Size = New System.Drawing.Size(304, 19)
        Me.Txt_RefExterne.TabIndex = 5
        Me.Txt_RefExterne.TextBackColor = System.Drawing.Color.Empty
        '
        'DtPick_DtCreation
        '
        Me.DtPick_DtCreation.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.dBindLot, "DateCreation", True))
        Me.DtPick_DtCreation.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DtPick_DtCreation.LabelText = "Dt. Création"
        Me.DtPick_DtCreation.Location = New System.Drawing.Point(9, 51)
        Me.DtPick_DtCreation.MaxDate = New Date(9998, 12, 31, 0, 0, 0, 0)
        Me.DtPick_DtCreation.MinDate = New Date(1753, 1, 1, 0, 0, 0, 0)
        Me.DtPick_DtCreation.Name = "DtPick_DtCreation"
        Me.DtPick_DtCreation.ReadOnly = True
        Me.DtPick_DtCreation.Size = New System.Drawing.Size(160, 18)
        Me.DtPick_DtCreation.TabIndex = 3
        Me.DtPick_DtCreation.TabStop = False
        '
        'Txt_Type
        '
        Me.Txt_Type.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Type.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.dBindLot, "LibelleCategorieLot", True))
        Me.Txt_Type.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Type.LabelText = "Type"
        Me.Txt_Type.Location = New System.Drawing.Point(9, 26)
        Me.Txt_Type.MaxLength = 32767
        Me.Txt_Type.Name = "Txt_Type"
        Me.Txt_Type.ReadOnly = True
        Me.Txt_Type.Size = New System.Drawing.Size(419, 19)
        Me.Txt_Type.TabIndex = 1
        Me.Txt_Type.TabStop = False
        Me.Txt_Type.TextBackColor = System.Drawing.Color.Empty
        '
        'Lbl_Titre
        '
        Me.Lbl_Titre.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.Lbl_Titre.Location = New System.Drawing.Point(3, 3)
        Me.Lbl_Titre.Name = "Lbl_Titre"
        Me.Lbl_Titre.Size = New System.Drawing.Size(367, 24)
        Me.Lbl_Titre.TabIndex = 23
        Me.Lbl_Titre.Values.Text = "Saisie / Modification d'un lot de commandes"
        '
        'lblId
        '
        Me.lblId.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblId.Location = New System.Drawing.Point(434, 27)
        Me.lblId.Name = "lblId"
        Me.lblId.Size = New System.Drawing.Size(45, 16)
        Me.lblId.TabIndex = 24
        Me.lblId.Values.Text = "ID : {0}"
        '
        'btnCreerImprimer
        '
        Me.btnCreerImprimer.Location = New System.Drawing.Point(252, 100)
        Me.btnCreerImprimer.Name = "btnCreerImprimer"
        Me.btnCreerImprimer.Size = New System.Drawing.Size(156, 24)
        Me.btnCreerImprimer.TabIndex = 25
        Me.btnCreerImprimer.Values.Image = CType(resources.GetObject("btnCreerImprimer.Values.Image"), System.Drawing.Image)
        Me.btnCreerImprimer.Values.Text = "Créer puis imprimer le lot"
        '
        'CtlMajLotCde
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.StandardBackground
        Me.Controls.Add(Me.btnCreerImprimer)
        Me.Controls.Add(Me.lblId)
        Me.Controls.Add(Me.Lbl_Titre)
        Me.Controls.Add(Me.Btn_ViewDetail)
        Me.Controls.Add(Me.Btn_PrintListe)
        Me.Controls.Add(Me.Btn_Creer)
        Me.Controls.Add(Me.Btn_Annuler)
        Me.Controls.Add(Me.Btn_Supprimer)
        Me.Controls.Add(Me.Btn_Modifier)
        Me.Controls.Add(Me.Txt_Commentaire)
        Me.Controls.Add(Me.Txt_RefExterne)
        Me.Controls.Add(Me.DtPick_DtCreation)
        Me.Controls.Add(Me.Txt_Type)
        Me.Name = "CtlMajLotCde"
        Me.Size = New System.Drawing.Size(485, 130)
        CType(Me.Txt_Commentaire, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindLot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_RefExterne, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DtPick_DtCreation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Txt_Type, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents Btn_Supprimer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Modifier As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Creer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Txt_Commentaire As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents Txt_RefExterne As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents DtPick_DtCreation As GallaTor.Winforms.Krypton.Controls.LabeledDateSelector
    Private WithEvents Txt_Type As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents dBindLot As System.Windows.Forms.BindingSource
    Private WithEvents Btn_Annuler As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_PrintListe As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_ViewDetail As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Lbl_Titre As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents lblId As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnCreerImprimer As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
End Namespace
