Namespace Elevage.Winforms.Krypton.Forms.Statistiques

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class SuiviActiviteCL
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        'Form remplace la méthode Dispose pour nettoyer la liste des composants.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Requise par le Concepteur Windows Form
        Private components As System.ComponentModel.IContainer

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.lblAnnee = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
            Me.txtAnnee = New ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown()
            Me.btnRechercher = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            Me.dGrid_Bilans = New GallaTor.Winforms.Krypton.Controls.DataGridView()
            Me.Col_NomControleurComplet = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_ZoneLibelle = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_AnneeMois = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_TypeActivite = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_NombreActivites = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.Col_LibelleDuree = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.dBindBilans = New System.Windows.Forms.BindingSource(Me.components)
            Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
            CType(Me.dGrid_Bilans, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dBindBilans, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'lblAnnee
            '
            Me.lblAnnee.Location = New System.Drawing.Point(12, 14)
            Me.lblAnnee.Name = "lblAnnee"
            Me.lblAnnee.Size = New System.Drawing.Size(45, 20)
            Me.lblAnnee.TabIndex = 0
            Me.lblAnnee.Values.Text = "Année"
            '
            'txtAnnee
            '
            Me.txtAnnee.Location = New System.Drawing.Point(63, 12)
            Me.txtAnnee.Maximum = New Decimal(New Integer() {2100, 0, 0, 0})
            Me.txtAnnee.Minimum = New Decimal(New Integer() {1990, 0, 0, 0})
            Me.txtAnnee.Name = "txtAnnee"
            Me.txtAnnee.Size = New System.Drawing.Size(70, 22)
            Me.txtAnnee.TabIndex = 1
            Me.txtAnnee.Value = New Decimal(New Integer() {1990, 0, 0, 0})
            '
            'btnRechercher
            '
            Me.btnRechercher.Location = New System.Drawing.Point(150, 10)
            Me.btnRechercher.Name = "btnRechercher"
            Me.btnRechercher.Size = New System.Drawing.Size(100, 25)
            Me.btnRechercher.TabIndex = 2
            Me.btnRechercher.Values.Text = "Rechercher"
            '
            'dGrid_Bilans
            '
            Me.dGrid_Bilans.AllowUserToAddRows = False
            Me.dGrid_Bilans.AllowUserToDeleteRows = False
            Me.dGrid_Bilans.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dGrid_Bilans.AutoGenerateColumns = False
            Me.dGrid_Bilans.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_NomControleurComplet, Me.Col_ZoneLibelle, Me.Col_AnneeMois, Me.Col_TypeActivite, Me.Col_NombreActivites, Me.Col_LibelleDuree})
            Me.dGrid_Bilans.DataSource = Me.dBindBilans
            Me.dGrid_Bilans.Location = New System.Drawing.Point(12, 45)
            Me.dGrid_Bilans.Name = "dGrid_Bilans"
            Me.dGrid_Bilans.ReadOnly = True
            Me.dGrid_Bilans.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dGrid_Bilans.Size = New System.Drawing.Size(700, 360)
            Me.dGrid_Bilans.TabIndex = 3
            '
            'Col_NomControleurComplet
            '
            Me.Col_NomControleurComplet.DataPropertyName = "NomControleurComplet"
            Me.Col_NomControleurComplet.HeaderText = "Contrôleur"
            Me.Col_NomControleurComplet.Name = "Col_NomControleurComplet"
            Me.Col_NomControleurComplet.Width = 200
            '
            'Col_ZoneLibelle
            '
            Me.Col_ZoneLibelle.DataPropertyName = "ZoneLibelle"
            Me.Col_ZoneLibelle.HeaderText = "Zone"
            Me.Col_ZoneLibelle.Name = "Col_ZoneLibelle"
            '
            'Col_AnneeMois
            '
            Me.Col_AnneeMois.DataPropertyName = "AnneeMois"
            Me.Col_AnneeMois.HeaderText = "Mois"
            Me.Col_AnneeMois.Name = "Col_AnneeMois"
            Me.Col_AnneeMois.Width = 70
            '
            'Col_TypeActivite
            '
            Me.Col_TypeActivite.DataPropertyName = "TypeActivite"
            Me.Col_TypeActivite.HeaderText = "Activité"
            Me.Col_TypeActivite.Name = "Col_TypeActivite"
            '
            'Col_NombreActivites
            '
            Me.Col_NombreActivites.DataPropertyName = "NombreActivites"
            Me.Col_NombreActivites.HeaderText = "Nombre"
            Me.Col_NombreActivites.Name = "Col_NombreActivites"
            Me.Col_NombreActivites.Width = 60
            '
            'Col_LibelleDuree
            '
            Me.Col_LibelleDuree.DataPropertyName = "LibelleDuree"
            Me.Col_LibelleDuree.HeaderText = "Durée"
            Me.Col_LibelleDuree.Name = "Col_LibelleDuree"
            '
            'dBindBilans
            '
            Me.dBindBilans.DataSource = GetType(Lordaren.Elevage.Objets.ControlePerfLait.BilanActiviteCL)
            '
            'btnFermer
            '
            Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnFermer.Location = New System.Drawing.Point(642, 415)
            Me.btnFermer.Name = "btnFermer"
            Me.btnFermer.Size = New System.Drawing.Size(70, 25)
            Me.btnFermer.TabIndex = 4
            Me.btnFermer.Values.Text = "Fermer"
            '
            'SuiviActiviteCL
            '
            Me.ClientSize = New System.Drawing.Size(724, 452)
            Me.Controls.Add(Me.lblAnnee)
            Me.Controls.Add(Me.txtAnnee)
            Me.Controls.Add(Me.btnRechercher)
            Me.Controls.Add(Me.dGrid_Bilans)
            Me.Controls.Add(Me.btnFermer)
            Me.Name = "SuiviActiviteCL"
            Me.Text = "Contrôle Laitier - Suivi de l'activité des agents"
            CType(Me.dGrid_Bilans, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dBindBilans, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents lblAnnee As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Friend WithEvents txtAnnee As ComponentFactory.Krypton.Toolkit.KryptonNumericUpDown
        Friend WithEvents btnRechercher As ComponentFactory.Krypton.Toolkit.KryptonButton
        Friend WithEvents dGrid_Bilans As GallaTor.Winforms.Krypton.Controls.DataGridView
        Friend WithEvents Col_NomControleurComplet As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_ZoneLibelle As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_AnneeMois As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_TypeActivite As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_NombreActivites As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents Col_LibelleDuree As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents dBindBilans As System.Windows.Forms.BindingSource
        Friend WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    End Class

End Namespace
