Namespace Elevage.Winforms.Krypton.Forms.Statistiques
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportDonneesCopvial
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region "Code auto-généré par le Concepteur Windows Form"

    '''<summary>
    '''Requise par le Concepteur Windows Form
    '''</summary>
    Private components As System.ComponentModel.IContainer

    '''<summary>
    '''Méthode Dispose substituée pour nettoyer la liste des composants.
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '''<summary>
    '''Requise pour la prise en charge du concepteur - ne modifiez pas
    '''le contenu de cette méthode avec l'éditeur de code.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportDonneesCopvial))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Txt_NomFeuille = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.TxtFile_FichierCopvial = New GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox
        Me.Btn_Rechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.dGrid_Cotisations = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.Col_Selected = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.PaysBovin = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NumeroBovin = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DateEnlevement = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DateAbattage = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Classement = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Engraissement = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dBind_DonneesCopvial = New System.Windows.Forms.BindingSource(Me.components)
        Me.Btn_Integration = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.MultiSelectBovins = New GallaTor.Winforms.Krypton.Controls.MultiSelect
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        CType(Me.Txt_NomFeuille, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtFile_FichierCopvial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_DonneesCopvial, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MultiSelectBovins, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup3.Panel.SuspendLayout()
        Me.KryptonGroup3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Txt_NomFeuille
        '
        Me.Txt_NomFeuille.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.Txt_NomFeuille.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Txt_NomFeuille.LabelText = "Nom de la feuille Excel contenant les données à charger"
        Me.Txt_NomFeuille.Location = New System.Drawing.Point(4, 58)
        Me.Txt_NomFeuille.MaxLength = 32767
        Me.Txt_NomFeuille.Name = "Txt_NomFeuille"
        Me.Txt_NomFeuille.Size = New System.Drawing.Size(420, 19)
        Me.Txt_NomFeuille.TabIndex = 9
        Me.Txt_NomFeuille.TextBackColor = System.Drawing.Color.Empty
        '
        'TxtFile_FichierCopvial
        '
        Me.TxtFile_FichierCopvial.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.None
        Me.TxtFile_FichierCopvial.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFile_FichierCopvial.LabelText = "Chemin du fichier Excel"
        Me.TxtFile_FichierCopvial.Location = New System.Drawing.Point(3, 33)
        Me.TxtFile_FichierCopvial.Name = "TxtFile_FichierCopvial"
        Me.TxtFile_FichierCopvial.ReadOnly = True
        Me.TxtFile_FichierCopvial.Size = New System.Drawing.Size(658, 19)
        Me.TxtFile_FichierCopvial.TabIndex = 6
        '
        'Btn_Rechercher
        '
        Me.Btn_Rechercher.Location = New System.Drawing.Point(652, 61)
        Me.Btn_Rechercher.Name = "Btn_Rechercher"
        Me.Btn_Rechercher.Size = New System.Drawing.Size(89, 26)
        Me.Btn_Rechercher.TabIndex = 4
        Me.Btn_Rechercher.Values.Image = CType(resources.GetObject("Btn_Rechercher.Values.Image"), System.Drawing.Image)
        Me.Btn_Rechercher.Values.Text = "Rechercher"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Location = New System.Drawing.Point(671, 29)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
        Me.Btn_Fermer.TabIndex = 5
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'dGrid_Cotisations
        '
        Me.dGrid_Cotisations.AllowUserToAddRows = False
        Me.dGrid_Cotisations.AllowUserToDeleteRows = False
        Me.dGrid_Cotisations.AllowUserToResizeRows = False
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Cotisations.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dGrid_Cotisations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Cotisations.AutoGenerateColumns = False
        Me.dGrid_Cotisations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Selected, Me.PaysBovin, Me.NumeroBovin, Me.DateEnlevement, Me.DateAbattage, Me.Classement, Me.Engraissement})
        Me.dGrid_Cotisations.DataSource = Me.dBind_DonneesCopvial
        Me.dGrid_Cotisations.DisableContextMenu = False
        Me.dGrid_Cotisations.DisableTopLeftMenu = False
        Me.dGrid_Cotisations.Location = New System.Drawing.Point(3, 33)
        Me.dGrid_Cotisations.Name = "dGrid_Cotisations"
        Me.dGrid_Cotisations.RowHeadersWidth = 20
        Me.dGrid_Cotisations.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_Cotisations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Cotisations.Size = New System.Drawing.Size(741, 277)
        Me.dGrid_Cotisations.TabIndex = 0
        '
        'Col_Selected
        '
        Me.Col_Selected.DataPropertyName = "Selected"
        Me.Col_Selected.FillWeight = 20.0!
        Me.Col_Selected.HeaderText = "*"
        Me.Col_Selected.Name = "Col_Selected"
        Me.Col_Selected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Col_Selected.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Col_Selected.Width = 20
        '
        'PaysBovin
        '
        Me.PaysBovin.DataPropertyName = "PaysBovin"
        Me.PaysBovin.HeaderText = "PaysBovin"
        Me.PaysBovin.Name = "PaysBovin"
        Me.PaysBovin.ReadOnly = True
        '
        'NumeroBovin
        '
        Me.NumeroBovin.DataPropertyName = "NumeroBovin"
        Me.NumeroBovin.HeaderText = "NumeroBovin"
        Me.NumeroBovin.Name = "NumeroBovin"
        Me.NumeroBovin.ReadOnly = True
        '
        'DateEnlevement
        '
        Me.DateEnlevement.DataPropertyName = "DateEnlevement"
        Me.DateEnlevement.HeaderText = "DateEnlevement"
        Me.DateEnlevement.Name = "DateEnlevement"
        Me.DateEnlevement.ReadOnly = True
        '
        'DateAbattage
        '
        Me.DateAbattage.DataPropertyName = "DateAbattage"
        Me.DateAbattage.HeaderText = "DateAbattage"
        Me.DateAbattage.Name = "DateAbattage"
        Me.DateAbattage.ReadOnly = True
        '
        'Classement
        '
        Me.Classement.DataPropertyName = "Classement"
        Me.Classement.HeaderText = "Classement"
        Me.Classement.Name = "Classement"
        Me.Classement.ReadOnly = True
        '
        'Engraissement
        '
        Me.Engraissement.DataPropertyName = "Engraissement"
        Me.Engraissement.HeaderText = "Engraissement"
        Me.Engraissement.Name = "Engraissement"
        Me.Engraissement.ReadOnly = True
        '
        'dBind_DonneesCopvial
        '
        Me.dBind_DonneesCopvial.AllowNew = True
        Me.dBind_DonneesCopvial.DataSource = GetType(Lordaren.Elevage.Objets.ControlePerfViande.ImportDonneesBrutesCopvial)
        '
        'Btn_Integration
        '
        Me.Btn_Integration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Integration.Location = New System.Drawing.Point(303, 33)
        Me.Btn_Integration.Name = "Btn_Integration"
        Me.Btn_Integration.Size = New System.Drawing.Size(438, 25)
        Me.Btn_Integration.TabIndex = 4
        Me.Btn_Integration.Values.Image = CType(resources.GetObject("Btn_Integration.Values.Image"), System.Drawing.Image)
        Me.Btn_Integration.Values.Text = "INTEGRER LES NOUVELLES DONNEES BRUTES COPVIAL DANS LA BASE"
        '
        'MultiSelectBovins
        '
        Me.MultiSelectBovins.Location = New System.Drawing.Point(4, 33)
        Me.MultiSelectBovins.MaximumSize = New System.Drawing.Size(50, 25)
        Me.MultiSelectBovins.MinimumSize = New System.Drawing.Size(50, 25)
        Me.MultiSelectBovins.Name = "MultiSelectBovins"
        Me.MultiSelectBovins.Size = New System.Drawing.Size(50, 25)
        Me.MultiSelectBovins.TabIndex = 10
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(5, 5)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.Txt_NomFeuille)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.TxtFile_FichierCopvial)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Rechercher)
        Me.KryptonGroup1.Size = New System.Drawing.Size(754, 102)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 3
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(318, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Paramètres généraux de récupération"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(5, 113)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Cotisations)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Size = New System.Drawing.Size(754, 319)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 4
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(298, 24)
        Me.KryptonLabel2.TabIndex = 1
        Me.KryptonLabel2.Values.Text = "Liste des données brutes COPVIAL"
        '
        'KryptonGroup3
        '
        Me.KryptonGroup3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup3.Location = New System.Drawing.Point(5, 438)
        Me.KryptonGroup3.Name = "KryptonGroup3"
        '
        'KryptonGroup3.Panel
        '
        Me.KryptonGroup3.Panel.Controls.Add(Me.MultiSelectBovins)
        Me.KryptonGroup3.Panel.Controls.Add(Me.KryptonLabel3)
        Me.KryptonGroup3.Panel.Controls.Add(Me.Btn_Integration)
        Me.KryptonGroup3.Size = New System.Drawing.Size(754, 70)
        Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup3.StateCommon.Border.Rounding = 7
        Me.KryptonGroup3.TabIndex = 5
        '
        'KryptonLabel3
        '
        Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel3.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel3.Name = "KryptonLabel3"
        Me.KryptonLabel3.Size = New System.Drawing.Size(348, 24)
        Me.KryptonLabel3.TabIndex = 2
        Me.KryptonLabel3.Values.Text = "Paramètres du traitement de récupération"
        '
        'ImportDonneesCopvial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 535)
        Me.Controls.Add(Me.KryptonGroup3)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.MinimumSize = New System.Drawing.Size(768, 569)
        Me.Name = "ImportDonneesCopvial"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Statistiques - Récupération des données brutes COPVIAL"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
        CType(Me.Txt_NomFeuille, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtFile_FichierCopvial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_Cotisations, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_DonneesCopvial, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MultiSelectBovins, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.Panel.ResumeLayout(False)
        Me.KryptonGroup3.Panel.PerformLayout()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dBind_DonneesCopvial As System.Windows.Forms.BindingSource
    Private WithEvents dGrid_Cotisations As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Btn_Rechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents Btn_Integration As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents TxtFile_FichierCopvial As GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox
    Private WithEvents Col_DtPassage As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_DtEncaissement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_NbIPG As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_NbGDS As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_NbFDSEA As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Col_Selected As System.Windows.Forms.DataGridViewCheckBoxColumn
    Private WithEvents PaysBovin As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents NumeroBovin As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DateEnlevement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents DateAbattage As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Classement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Engraissement As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents Txt_NomFeuille As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents MultiSelectBovins As GallaTor.Winforms.Krypton.Controls.MultiSelect
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel

#End Region
End Class
End Namespace
