Option Explicit On
Option Strict On

Namespace Forms.Compta
  <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class ChoixCdeBellemex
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

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChoixCdeBellemex))
      Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
      Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
      Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
      Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
      Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
      Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
      Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
      Me.btnLinkCdeBellemex = New ComponentFactory.Krypton.Toolkit.KryptonButton
      Me.dbindCommandes = New System.Windows.Forms.BindingSource(Me.components)
      Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
      Me.KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
      Me.dGridCommandes = New GallaTor.Winforms.Krypton.Controls.DataGridView
      Me.btnFermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
      Me.Titre = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.EnCours = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.LibelleStatut = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.MontantHT = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.MontantTVA = New System.Windows.Forms.DataGridViewTextBoxColumn
      Me.MontantTtc = New System.Windows.Forms.DataGridViewTextBoxColumn
      CType(Me.dbindCommandes, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.KryptonGroup1.Panel.SuspendLayout()
      Me.KryptonGroup1.SuspendLayout()
      CType(Me.dGridCommandes, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'btnLinkCdeBellemex
      '
      Me.btnLinkCdeBellemex.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
      Me.btnLinkCdeBellemex.Enabled = False
      Me.btnLinkCdeBellemex.Location = New System.Drawing.Point(8, 256)
      Me.btnLinkCdeBellemex.Name = "btnLinkCdeBellemex"
      Me.btnLinkCdeBellemex.Size = New System.Drawing.Size(241, 28)
      Me.btnLinkCdeBellemex.TabIndex = 26
      Me.btnLinkCdeBellemex.Values.Image = CType(resources.GetObject("btnLinkCdeBellemex.Values.Image"), System.Drawing.Image)
      Me.btnLinkCdeBellemex.Values.Text = "Voir la commande Bellemex sélectionnée"
      '
      'dbindCommandes
      '
      Me.dbindCommandes.DataSource = GetType(Lordaren.Bellemex.Objets.CommandeBellemex)
      '
      'KryptonGroup1
      '
      Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.KryptonGroup1.Location = New System.Drawing.Point(0, 84)
      Me.KryptonGroup1.Name = "KryptonGroup1"
      '
      'KryptonGroup1.Panel
      '
      Me.KryptonGroup1.Panel.Controls.Add(Me.btnLinkCdeBellemex)
      Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel3)
      Me.KryptonGroup1.Panel.Controls.Add(Me.dGridCommandes)
      Me.KryptonGroup1.Panel.Controls.Add(Me.btnFermer)
      Me.KryptonGroup1.Size = New System.Drawing.Size(745, 302)
      Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                  Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                  Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
      Me.KryptonGroup1.StateCommon.Border.Rounding = 7
      Me.KryptonGroup1.TabIndex = 6
      '
      'KryptonLabel3
      '
      Me.KryptonLabel3.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
      Me.KryptonLabel3.Location = New System.Drawing.Point(3, 10)
      Me.KryptonLabel3.Name = "KryptonLabel3"
      Me.KryptonLabel3.Size = New System.Drawing.Size(461, 24)
      Me.KryptonLabel3.TabIndex = 0
      Me.KryptonLabel3.Values.Text = "Liste des commandes Bellemex rattachées à cette facture"
      '
      'dGridCommandes
      '
      Me.dGridCommandes.AllowUserToAddRows = False
      Me.dGridCommandes.AllowUserToDeleteRows = False
      Me.dGridCommandes.AllowUserToResizeRows = False
      DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
      DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
      DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
      Me.dGridCommandes.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
      Me.dGridCommandes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                  Or System.Windows.Forms.AnchorStyles.Left) _
                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.dGridCommandes.AutoGenerateColumns = False
      Me.dGridCommandes.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
      Me.dGridCommandes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Titre, Me.EnCours, Me.LibelleStatut, Me.MontantHT, Me.MontantTVA, Me.MontantTtc})
      Me.dGridCommandes.DataSource = Me.dbindCommandes
      Me.dGridCommandes.DisableContextMenu = False
      Me.dGridCommandes.DisableTopLeftMenu = False
      Me.dGridCommandes.Location = New System.Drawing.Point(8, 40)
      Me.dGridCommandes.Name = "dGridCommandes"
      Me.dGridCommandes.ReadOnly = True
      Me.dGridCommandes.RowHeadersWidth = 20
      Me.dGridCommandes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
      Me.dGridCommandes.Size = New System.Drawing.Size(723, 210)
      Me.dGridCommandes.TabIndex = 6
      '
      'btnFermer
      '
      Me.btnFermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.btnFermer.Location = New System.Drawing.Point(661, 257)
      Me.btnFermer.Name = "btnFermer"
      Me.btnFermer.Size = New System.Drawing.Size(70, 27)
      Me.btnFermer.TabIndex = 8
      Me.btnFermer.Values.Image = CType(resources.GetObject("btnFermer.Values.Image"), System.Drawing.Image)
      Me.btnFermer.Values.Text = "Fermer"
      '
      'Titre
      '
      Me.Titre.DataPropertyName = "Titre"
      DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.Titre.DefaultCellStyle = DataGridViewCellStyle2
      Me.Titre.HeaderText = "Titre"
      Me.Titre.Name = "Titre"
      Me.Titre.ReadOnly = True
      Me.Titre.Width = 57
      '
      'EnCours
      '
      Me.EnCours.DataPropertyName = "EnCours"
      DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      DataGridViewCellStyle3.Format = "C2"
      Me.EnCours.DefaultCellStyle = DataGridViewCellStyle3
      Me.EnCours.HeaderText = "Reste à payer"
      Me.EnCours.Name = "EnCours"
      Me.EnCours.ReadOnly = True
      Me.EnCours.Width = 102
      '
      'LibelleStatut
      '
      Me.LibelleStatut.DataPropertyName = "LibelleStatut"
      DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
      Me.LibelleStatut.DefaultCellStyle = DataGridViewCellStyle4
      Me.LibelleStatut.HeaderText = "Statut"
      Me.LibelleStatut.Name = "LibelleStatut"
      Me.LibelleStatut.ReadOnly = True
      Me.LibelleStatut.Width = 64
      '
      'MontantHT
      '
      Me.MontantHT.DataPropertyName = "MontantHT"
      DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      DataGridViewCellStyle5.Format = "C2"
      Me.MontantHT.DefaultCellStyle = DataGridViewCellStyle5
      Me.MontantHT.HeaderText = "Total HT"
      Me.MontantHT.Name = "MontantHT"
      Me.MontantHT.ReadOnly = True
      Me.MontantHT.Width = 78
      '
      'MontantTVA
      '
      Me.MontantTVA.DataPropertyName = "MontantTVA"
      DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      DataGridViewCellStyle6.Format = "C2"
      Me.MontantTVA.DefaultCellStyle = DataGridViewCellStyle6
      Me.MontantTVA.HeaderText = "Total TVA"
      Me.MontantTVA.Name = "MontantTVA"
      Me.MontantTVA.ReadOnly = True
      Me.MontantTVA.Width = 84
      '
      'MontantTtc
      '
      Me.MontantTtc.DataPropertyName = "MontantTtc"
      DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
      DataGridViewCellStyle7.Format = "C2"
      Me.MontantTtc.DefaultCellStyle = DataGridViewCellStyle7
      Me.MontantTtc.HeaderText = "Total TTC"
      Me.MontantTtc.Name = "MontantTtc"
      Me.MontantTtc.ReadOnly = True
      Me.MontantTtc.Width = 84
      '
      'ChoixCdeBellemex
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.BanniereImage = CType(resources.GetObject("$this.BanniereImage"), System.Drawing.Image)
      Me.BanniereTexte = "Cette facture a été intégrée dans Bellemex en plusieurs commandes. Choisissez laqu" & _
          "elle vous souhaitez visualiser dans Bellemex."
      Me.BanniereTitre = "Facture reliée à plusieurs commandes Bellemex"
      Me.ClientSize = New System.Drawing.Size(745, 411)
      Me.Controls.Add(Me.KryptonGroup1)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MinimumSize = New System.Drawing.Size(761, 450)
      Me.Name = "ChoixCdeBellemex"
      Me.ShowBanniere = True
      Me.ShowStatusStrip = True
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
      Me.Text = "Choix de la commande Bellemex à visualiser"
      Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
      CType(Me.dbindCommandes, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.Panel.ResumeLayout(False)
      Me.KryptonGroup1.Panel.PerformLayout()
      CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
      Me.KryptonGroup1.ResumeLayout(False)
      CType(Me.dGridCommandes, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

  End Sub

  Private WithEvents dbindCommandes As System.Windows.Forms.BindingSource
  Private WithEvents btnLinkCdeBellemex As ComponentFactory.Krypton.Toolkit.KryptonButton
  Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
  Private WithEvents KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
  Private WithEvents dGridCommandes As GallaTor.Winforms.Krypton.Controls.DataGridView
  Private WithEvents btnFermer As ComponentFactory.Krypton.Toolkit.KryptonButton
  Friend WithEvents Titre As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents EnCours As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents LibelleStatut As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents MontantHT As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents MontantTVA As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents MontantTtc As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
