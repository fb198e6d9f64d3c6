Namespace Forms.Compta
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial NotInheritable Class EncaisBordereaux
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EncaisBordereaux))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ctlAnnee = New GallaTor.Winforms.Krypton.Controls.AnneeSelector
        Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.dGrid_Bordereaux = New GallaTor.Winforms.Krypton.Controls.DataGridView
        Me.dBindBordereaux = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.ctlComptabilite = New Lordaren.Facturation.Winforms.Krypton.Controls.ComptabiliteSelector
        Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonGroup2 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.txtSommeTotale = New GallaTor.Winforms.Krypton.Controls.LabeledTextBox
        Me.txtNbBordereaux = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Me.txtNbPaiements = New GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
        Me.KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonGroup3 = New ComponentFactory.Krypton.Toolkit.KryptonGroup
        Me.ucBordereau = New Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajBordereauEncaissement
        Me.colIconeEncaissementCompta = New GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
        Me.colLibNumOrdre = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLibTypeCotisation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPaiement_LibTypeValidation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPaiement_DtValidation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colNombreTitresRenseignes = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colTotalTTC = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGrid_Bordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dBindBordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup1.Panel.SuspendLayout()
        Me.KryptonGroup1.SuspendLayout()
        CType(Me.ctlComptabilite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup2.Panel.SuspendLayout()
        Me.KryptonGroup2.SuspendLayout()
        CType(Me.txtSommeTotale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbBordereaux, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNbPaiements, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonGroup3.Panel.SuspendLayout()
        Me.KryptonGroup3.SuspendLayout()
        CType(Me.ucBordereau, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ctlAnnee
        '
        Me.ctlAnnee.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlAnnee.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlAnnee.Location = New System.Drawing.Point(340, 38)
        Me.ctlAnnee.Name = "ctlAnnee"
        Me.ctlAnnee.Size = New System.Drawing.Size(162, 18)
        Me.ctlAnnee.TabIndex = 2
        Me.ctlAnnee.Titre = "Exercice comptable"
        '
        'Btn_Fermer
        '
        Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Fermer.Location = New System.Drawing.Point(655, 33)
        Me.Btn_Fermer.Name = "Btn_Fermer"
        Me.Btn_Fermer.Size = New System.Drawing.Size(70, 26)
        Me.Btn_Fermer.TabIndex = 3
        Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
        Me.Btn_Fermer.Values.Text = "Fermer"
        '
        'dGrid_Bordereaux
        '
        Me.dGrid_Bordereaux.AllowUserToAddRows = False
        Me.dGrid_Bordereaux.AllowUserToDeleteRows = False
        Me.dGrid_Bordereaux.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(49, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(198, Byte), Integer))
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        Me.dGrid_Bordereaux.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dGrid_Bordereaux.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dGrid_Bordereaux.AutoGenerateColumns = False
        Me.dGrid_Bordereaux.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dGrid_Bordereaux.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIconeEncaissementCompta, Me.colLibNumOrdre, Me.colLibTypeCotisation, Me.colPaiement_LibTypeValidation, Me.colPaiement_DtValidation, Me.colNombreTitresRenseignes, Me.colTotalTTC})
        Me.dGrid_Bordereaux.DataSource = Me.dBindBordereaux
        Me.dGrid_Bordereaux.DisableContextMenu = False
        Me.dGrid_Bordereaux.DisableTopLeftMenu = False
        Me.dGrid_Bordereaux.Location = New System.Drawing.Point(3, 33)
        Me.dGrid_Bordereaux.MultiSelect = False
        Me.dGrid_Bordereaux.Name = "dGrid_Bordereaux"
        Me.dGrid_Bordereaux.ReadOnly = True
        Me.dGrid_Bordereaux.RowHeadersWidth = 20
        Me.dGrid_Bordereaux.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dGrid_Bordereaux.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGrid_Bordereaux.Size = New System.Drawing.Size(722, 154)
        Me.dGrid_Bordereaux.TabIndex = 0
        '
        'dBindBordereaux
        '
        Me.dBindBordereaux.DataSource = GetType(Lordaren.Facturation.Objets.Bordereau)
        '
        'KryptonGroup1
        '
        Me.KryptonGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup1.Location = New System.Drawing.Point(4, 6)
        Me.KryptonGroup1.Name = "KryptonGroup1"
        '
        'KryptonGroup1.Panel
        '
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlComptabilite)
        Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
        Me.KryptonGroup1.Panel.Controls.Add(Me.ctlAnnee)
        Me.KryptonGroup1.Panel.Controls.Add(Me.Btn_Fermer)
        Me.KryptonGroup1.Size = New System.Drawing.Size(737, 70)
        Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup1.StateCommon.Border.Rounding = 7
        Me.KryptonGroup1.TabIndex = 5
        '
        'ctlComptabilite
        '
        Me.ctlComptabilite.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ctlComptabilite.Comptabilite = Nothing
        Me.ctlComptabilite.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlComptabilite.LoadMode = Lordaren.Facturation.Winforms.Krypton.Controls.ComptabiliteSelectorLoadMode.UtiliserContexteSecuriteAvecMuse
        Me.ctlComptabilite.Location = New System.Drawing.Point(5, 38)
        Me.ctlComptabilite.Name = "ctlComptabilite"
        Me.ctlComptabilite.Size = New System.Drawing.Size(329, 18)
        Me.ctlComptabilite.TabIndex = 1
        '
        'KryptonLabel1
        '
        Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel1.Name = "KryptonLabel1"
        Me.KryptonLabel1.Size = New System.Drawing.Size(187, 24)
        Me.KryptonLabel1.TabIndex = 0
        Me.KryptonLabel1.Values.Text = "Paramètres généraux"
        '
        'KryptonGroup2
        '
        Me.KryptonGroup2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup2.Location = New System.Drawing.Point(4, 82)
        Me.KryptonGroup2.Name = "KryptonGroup2"
        '
        'KryptonGroup2.Panel
        '
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtSommeTotale)
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtNbBordereaux)
        Me.KryptonGroup2.Panel.Controls.Add(Me.txtNbPaiements)
        Me.KryptonGroup2.Panel.Controls.Add(Me.KryptonLabel2)
        Me.KryptonGroup2.Panel.Controls.Add(Me.dGrid_Bordereaux)
        Me.KryptonGroup2.Size = New System.Drawing.Size(737, 222)
        Me.KryptonGroup2.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup2.StateCommon.Border.Rounding = 7
        Me.KryptonGroup2.TabIndex = 6
        '
        'txtSommeTotale
        '
        Me.txtSommeTotale.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSommeTotale.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtSommeTotale.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSommeTotale.LabelText = "Somme totale"
        Me.txtSommeTotale.Location = New System.Drawing.Point(365, 191)
        Me.txtSommeTotale.MaxLength = 32767
        Me.txtSommeTotale.Name = "txtSommeTotale"
        Me.txtSommeTotale.Size = New System.Drawing.Size(168, 19)
        Me.txtSommeTotale.TabIndex = 17
        Me.txtSommeTotale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtSommeTotale.TextBackColor = System.Drawing.Color.Empty
        Me.txtSommeTotale.TextEnabled = False
        '
        'txtNbBordereaux
        '
        Me.txtNbBordereaux.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNbBordereaux.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtNbBordereaux.ContentBackColor = System.Drawing.Color.Empty
        Me.txtNbBordereaux.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.txtNbBordereaux.ErrorTextColor = System.Drawing.Color.Red
        Me.txtNbBordereaux.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbBordereaux.LabelText = "Nb de bordereaux"
        Me.txtNbBordereaux.Location = New System.Drawing.Point(209, 191)
        Me.txtNbBordereaux.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNbBordereaux.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.txtNbBordereaux.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.txtNbBordereaux.Name = "txtNbBordereaux"
        Me.txtNbBordereaux.Size = New System.Drawing.Size(150, 20)
        Me.txtNbBordereaux.TabIndex = 13
        Me.txtNbBordereaux.TextColor = System.Drawing.Color.Empty
        Me.txtNbBordereaux.TextEnabled = False
        Me.txtNbBordereaux.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'txtNbPaiements
        '
        Me.txtNbPaiements.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNbPaiements.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.txtNbPaiements.ContentBackColor = System.Drawing.Color.Empty
        Me.txtNbPaiements.ErrorContentBackColor = System.Drawing.Color.LightSalmon
        Me.txtNbPaiements.ErrorTextColor = System.Drawing.Color.Red
        Me.txtNbPaiements.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNbPaiements.LabelText = "Nb total de paiements"
        Me.txtNbPaiements.Location = New System.Drawing.Point(539, 191)
        Me.txtNbPaiements.Margin = New System.Windows.Forms.Padding(0)
        Me.txtNbPaiements.MaximumValue = New Decimal(New Integer() {-1, -1, -1, 0})
        Me.txtNbPaiements.MinimumValue = New Decimal(New Integer() {-1, -1, -1, -2147483648})
        Me.txtNbPaiements.Name = "txtNbPaiements"
        Me.txtNbPaiements.Size = New System.Drawing.Size(183, 20)
        Me.txtNbPaiements.TabIndex = 14
        Me.txtNbPaiements.TextColor = System.Drawing.Color.Empty
        Me.txtNbPaiements.TextEnabled = False
        Me.txtNbPaiements.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'KryptonLabel2
        '
        Me.KryptonLabel2.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.KryptonLabel2.Location = New System.Drawing.Point(3, 3)
        Me.KryptonLabel2.Name = "KryptonLabel2"
        Me.KryptonLabel2.Size = New System.Drawing.Size(182, 24)
        Me.KryptonLabel2.TabIndex = 0
        Me.KryptonLabel2.Values.Text = "Liste des bordereaux"
        '
        'KryptonGroup3
        '
        Me.KryptonGroup3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.KryptonGroup3.Location = New System.Drawing.Point(4, 310)
        Me.KryptonGroup3.Name = "KryptonGroup3"
        '
        'KryptonGroup3.Panel
        '
        Me.KryptonGroup3.Panel.Controls.Add(Me.ucBordereau)
        Me.KryptonGroup3.Size = New System.Drawing.Size(737, 202)
        Me.KryptonGroup3.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.KryptonGroup3.StateCommon.Border.Rounding = 7
        Me.KryptonGroup3.TabIndex = 7
        '
        'ucBordereau
        '
        Me.ucBordereau.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Transparent
        Me.ucBordereau.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucBordereau.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ucBordereau.Location = New System.Drawing.Point(0, 0)
        Me.ucBordereau.MinimumSize = New System.Drawing.Size(609, 172)
        Me.ucBordereau.Name = "ucBordereau"
        Me.ucBordereau.Size = New System.Drawing.Size(731, 196)
        Me.ucBordereau.TabIndex = 0
        '
        'colIconeEncaissementCompta
        '
        Me.colIconeEncaissementCompta.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colIconeEncaissementCompta.DataPropertyName = "IconeEncaissementCompta"
        Me.colIconeEncaissementCompta.HeaderText = "Traité"
        Me.colIconeEncaissementCompta.Name = "colIconeEncaissementCompta"
        Me.colIconeEncaissementCompta.ReadOnly = True
        Me.colIconeEncaissementCompta.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colIconeEncaissementCompta.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colIconeEncaissementCompta.Width = 80
        '
        'colLibNumOrdre
        '
        Me.colLibNumOrdre.DataPropertyName = "LibelleNumeroOrdre"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colLibNumOrdre.DefaultCellStyle = DataGridViewCellStyle2
        Me.colLibNumOrdre.FillWeight = 31.6133!
        Me.colLibNumOrdre.HeaderText = "N° ordre"
        Me.colLibNumOrdre.Name = "colLibNumOrdre"
        Me.colLibNumOrdre.ReadOnly = True
        Me.colLibNumOrdre.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colLibNumOrdre.ToolTipText = "N° d'ordre de la facture"
        '
        'colLibTypeCotisation
        '
        Me.colLibTypeCotisation.DataPropertyName = "LibelleTypeCotisation"
        Me.colLibTypeCotisation.FillWeight = 65.86104!
        Me.colLibTypeCotisation.HeaderText = "Type cotisation"
        Me.colLibTypeCotisation.Name = "colLibTypeCotisation"
        Me.colLibTypeCotisation.ReadOnly = True
        Me.colLibTypeCotisation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'colPaiement_LibTypeValidation
        '
        Me.colPaiement_LibTypeValidation.DataPropertyName = "LibelleTypeBordereau"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colPaiement_LibTypeValidation.DefaultCellStyle = DataGridViewCellStyle3
        Me.colPaiement_LibTypeValidation.FillWeight = 63.2266!
        Me.colPaiement_LibTypeValidation.HeaderText = "Mode de paiement"
        Me.colPaiement_LibTypeValidation.Name = "colPaiement_LibTypeValidation"
        Me.colPaiement_LibTypeValidation.ReadOnly = True
        Me.colPaiement_LibTypeValidation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'colPaiement_DtValidation
        '
        Me.colPaiement_DtValidation.DataPropertyName = "DateValidation"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.NullValue = Nothing
        Me.colPaiement_DtValidation.DefaultCellStyle = DataGridViewCellStyle4
        Me.colPaiement_DtValidation.FillWeight = 44.78551!
        Me.colPaiement_DtValidation.HeaderText = "Dt. validat."
        Me.colPaiement_DtValidation.Name = "colPaiement_DtValidation"
        Me.colPaiement_DtValidation.ReadOnly = True
        Me.colPaiement_DtValidation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'colNombreTitresRenseignes
        '
        Me.colNombreTitresRenseignes.DataPropertyName = "NombreTitresRenseignes"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colNombreTitresRenseignes.DefaultCellStyle = DataGridViewCellStyle5
        Me.colNombreTitresRenseignes.FillWeight = 36.88219!
        Me.colNombreTitresRenseignes.HeaderText = "Nb. Titres"
        Me.colNombreTitresRenseignes.Name = "colNombreTitresRenseignes"
        Me.colNombreTitresRenseignes.ReadOnly = True
        '
        'colTotalTTC
        '
        Me.colTotalTTC.DataPropertyName = "MontantTotal"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "C2"
        Me.colTotalTTC.DefaultCellStyle = DataGridViewCellStyle7
        Me.colTotalTTC.FillWeight = 42.15107!
        Me.colTotalTTC.HeaderText = "Total TTC"
        Me.colTotalTTC.Name = "colTotalTTC"
        Me.colTotalTTC.ReadOnly = True
        Me.colTotalTTC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'EncaisBordereaux
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(741, 537)
        Me.Controls.Add(Me.KryptonGroup3)
        Me.Controls.Add(Me.KryptonGroup2)
        Me.Controls.Add(Me.KryptonGroup1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(630, 571)
        Me.Name = "EncaisBordereaux"
        Me.ShowStatusStrip = True
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Facturation - Génération des encaissements pour les bordereaux"
        Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup2, 0)
        Me.Controls.SetChildIndex(Me.KryptonGroup3, 0)
        CType(Me.ctlAnnee, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGrid_Bordereaux, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dBindBordereaux, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.Panel.ResumeLayout(False)
        Me.KryptonGroup1.Panel.PerformLayout()
        CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup1.ResumeLayout(False)
        CType(Me.ctlComptabilite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup2.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.Panel.ResumeLayout(False)
        Me.KryptonGroup2.Panel.PerformLayout()
        CType(Me.KryptonGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup2.ResumeLayout(False)
        CType(Me.txtSommeTotale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbBordereaux, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNbPaiements, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.KryptonGroup3.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.Panel.ResumeLayout(False)
        CType(Me.KryptonGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonGroup3.ResumeLayout(False)
        CType(Me.ucBordereau, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents dGrid_Bordereaux As GallaTor.Winforms.Krypton.Controls.DataGridView
    Private WithEvents Col_DtEmission As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents ctlAnnee As GallaTor.Winforms.Krypton.Controls.AnneeSelector
    Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup2 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents KryptonGroup3 As ComponentFactory.Krypton.Toolkit.KryptonGroup
    Private WithEvents dBindBordereaux As System.Windows.Forms.BindingSource
    Private WithEvents txtNbBordereaux As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbPaiements As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtSommeTotale As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents ctlComptabilite As Lordaren.Facturation.Winforms.Krypton.Controls.ComptabiliteSelector
    Private WithEvents ucBordereau As Lordaren.Facturation.Winforms.Krypton.Controls.CtlFactureMajBordereauEncaissement
    Private WithEvents colIconeEncaissementCompta As GallaTor.Winforms.Krypton.Controls.DataGridViewIconColumn
    Private WithEvents colLibNumOrdre As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colLibTypeCotisation As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colPaiement_LibTypeValidation As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colPaiement_DtValidation As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colNombreTitresRenseignes As System.Windows.Forms.DataGridViewTextBoxColumn
    Private WithEvents colTotalTTC As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
