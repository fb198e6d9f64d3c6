Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public NotInheritable Class GestDemFact
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.dGrid_DemFact = New GallaTor.Winforms.Krypton.Controls.DataGridView()
        Me.Col_NumDemande = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_DtCreation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_TypeFacture = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LibelleObjet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_DtValidation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_NbFactures = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_TotalTtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dBind_DemFact = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector()
        Me.ctlOrganisme = New Lordaren.Winforms.Krypton.Controls.OrganismeSelector()
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
        Me.ucMajDemFact = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajDemFact()
        CType(Me.dGrid_DemFact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBind_DemFact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(719, 30)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
        Me.Btn_Fermer.TabIndex = 3
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'dGrid_DemFact
        '
        Me.dGrid_DemFact.AllowUserToAddRows = False
        Me.dGrid_DemFact.AllowUserToDeleteRows = False
        Me.dGrid_DemFact.AllowUserToResizeRows = False
        Me.dGrid_DemFact.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_DemFact.AutoGenerateColumns = False
        Me.dGrid_DemFact.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_NumDemande, Me.Col_DtCreation, Me.Col_TypeFacture, Me.Col_LibelleObjet, Me.Col_DtValidation, Me.Col_NbFactures, Me.Col_TotalTtc})
        Me.dGrid_DemFact.DataSource = Me.dBind_DemFact
        Me.dGrid_DemFact.Location = New System.Drawing.Point(3, 62)
        Me.dGrid_DemFact.MultiSelect = False
        Me.dGrid_DemFact.Name = "dGrid_DemFact"
        Me.dGrid_DemFact.ReadOnly = True
        Me.dGrid_DemFact.RowHeadersWidth = 20
        Me.dGrid_DemFact.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_DemFact.Size = New System.Drawing.Size(786, 200)
        Me.dGrid_DemFact.TabIndex = 1
        '
        'Col_NumDemande
        '
        Me.Col_NumDemande.DataPropertyName = "LibelleNumeroDemande"
        Me.Col_NumDemande.HeaderText = "N° demande"
        Me.Col_NumDemande.Name = "Col_NumDemande"
        Me.Col_NumDemande.ReadOnly = True
        Me.Col_NumDemande.Width = 80
        '
        'Col_DtCreation
        '
        Me.Col_DtCreation.DataPropertyName = "DateCreation"
        Me.Col_DtCreation.HeaderText = "Créée le"
        Me.Col_DtCreation.Name = "Col_DtCreation"
        Me.Col_DtCreation.ReadOnly = True
        '
        'Col_TypeFacture
        '
        Me.Col_TypeFacture.DataPropertyName = "LibelleTypeFacture"
        Me.Col_TypeFacture.HeaderText = "Type"
        Me.Col_TypeFacture.Name = "Col_TypeFacture"
        Me.Col_TypeFacture.ReadOnly = True
        '
        'Col_LibelleObjet
        '
        Me.Col_LibelleObjet.DataPropertyName = "LibelleObjet"
        Me.Col_LibelleObjet.HeaderText = "Objet"
        Me.Col_LibelleObjet.Name = "Col_LibelleObjet"
        Me.Col_LibelleObjet.ReadOnly = True
        Me.Col_LibelleObjet.Width = 200
        '
        'Col_DtValidation
        '
        Me.Col_DtValidation.DataPropertyName = "DateValidation"
        Me.Col_DtValidation.HeaderText = "Validée le"
        Me.Col_DtValidation.Name = "Col_DtValidation"
        Me.Col_DtValidation.ReadOnly = True
        '
        'Col_NbFactures
        '
        Me.Col_NbFactures.DataPropertyName = "NombreFactures"
        Me.Col_NbFactures.HeaderText = "Nb fact."
        Me.Col_NbFactures.Name = "Col_NbFactures"
        Me.Col_NbFactures.ReadOnly = True
        Me.Col_NbFactures.Width = 70
        '
        'Col_TotalTtc
        '
        Me.Col_TotalTtc.DataPropertyName = "LibelleTotalTtc"
        Me.Col_TotalTtc.HeaderText = "Total TTC"
        Me.Col_TotalTtc.Name = "Col_TotalTtc"
        Me.Col_TotalTtc.ReadOnly = True
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(3, 26)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlOrganisme)
        Me.KryptonGroup1.Size = New System.Drawing.Size(710, 32)
        Me.KryptonGroup1.TabIndex = 0
        '
        'ctlAnnee
        '
        Me.ctlAnnee.AnneesSortDirection = System.ComponentModel.ListSortDirection.Descending
        Me.ctlAnnee.Location = New System.Drawing.Point(380, 3)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(150, 24)
        Me.ctlAnnee.TabIndex = 1
        Me.ctlAnnee.Titre = "Exercice comptable"
        '
        'ctlOrganisme
        '
        Me.ctlOrganisme.LoadMode = Lordaren.Winforms.Krypton.Controls.CtlOrganismeLoadMode.UtiliserContexteSecurite
        Me.ctlOrganisme.Location = New System.Drawing.Point(3, 3)
        Me.ctlOrganisme.Name = "ctlOrganisme"
        Me.ctlOrganisme.Size = New System.Drawing.Size(360, 24)
        Me.ctlOrganisme.TabIndex = 0
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(3, 266)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        Me.KryptonGroup2.Panel.Controls.Add(Me.ucMajDemFact)
        Me.KryptonGroup2.Size = New System.Drawing.Size(786, 300)
        Me.KryptonGroup2.TabIndex = 2
        '
        'ucMajDemFact
        '
        Me.ucMajDemFact.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucMajDemFact.Name = "ucMajDemFact"
        Me.ucMajDemFact.TabIndex = 0
        '
        'GestDemFact
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 592)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Controls.Add(Me.dGrid_DemFact)
        Me.Controls.Add(Me.Btn_Fermer)
        Me.Name = "GestDemFact"
        Me.Text = "Facturation - Gestion des demandes de facturation"
        Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
        Me.Controls.SetChildIndex(Me.dGrid_DemFact, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        CType(Me.dGrid_DemFact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBind_DemFact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents dGrid_DemFact As GallaTor.Winforms.Krypton.Controls.DataGridView
    Friend WithEvents Col_NumDemande As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_DtCreation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_TypeFacture As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_LibelleObjet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_DtValidation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_NbFactures As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_TotalTtc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dBind_DemFact As System.Windows.Forms.BindingSource
    Friend WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Friend WithEvents ctlOrganisme As Lordaren.Winforms.Krypton.Controls.OrganismeSelector
    Friend WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Friend WithEvents ucMajDemFact As Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajDemFact
End Class
End Namespace
