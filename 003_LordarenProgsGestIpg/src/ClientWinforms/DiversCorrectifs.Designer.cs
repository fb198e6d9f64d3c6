namespace Lordaren.Progs.GestIpg.ClientWinforms
{
	partial class DiversCorrectifs
	{
		#region Evénements
		#region Formulaire
		/// <summary>
		/// Nettoyage des ressources utilisées.
		/// </summary>
		[System.Diagnostics.DebuggerNonUserCode]
		protected override void Dispose(bool disposing)
		{
			try
			{
				if (disposing && (this.components != null))
				{
					this.components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}
		#endregion Formulaire
		#endregion Evénements

		#region | Code généré par le Concepteur Windows Form |

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private ComponentFactory.Krypton.Toolkit.KryptonButton _Btn_Fermer;
		internal ComponentFactory.Krypton.Toolkit.KryptonButton Btn_Fermer
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return this._Btn_Fermer;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (this._Btn_Fermer != null)
				{
					this._Btn_Fermer.Click -= this.Btn_Fermer_Click;
				}
				this._Btn_Fermer = value;
				if (this._Btn_Fermer != null)
				{
					this._Btn_Fermer.Click += this.Btn_Fermer_Click;
				}
			}
		}

		private ComponentFactory.Krypton.Toolkit.KryptonButton _Btn_LanceTraitement;
		internal ComponentFactory.Krypton.Toolkit.KryptonButton Btn_LanceTraitement
		{
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			get
			{
				return this._Btn_LanceTraitement;
			}

			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				if (this._Btn_LanceTraitement != null)
				{
					this._Btn_LanceTraitement.Click -= this.Btn_LanceExtraction_Click;
				}
				this._Btn_LanceTraitement = value;
				if (this._Btn_LanceTraitement != null)
				{
					this._Btn_LanceTraitement.Click += this.Btn_LanceExtraction_Click;
				}
			}
		}
		internal ComponentFactory.Krypton.Toolkit.KryptonComboBox Combo_TypeExtraction;
		internal System.Windows.Forms.BindingSource dBind_TypeTraitement;
		internal System.Windows.Forms.FolderBrowserDialog dial_Folder;
		internal ComponentFactory.Krypton.Toolkit.KryptonLabel Lbl_TypeFact;
		internal ComponentFactory.Krypton.Toolkit.KryptonLabel KryptonLabel1;
		internal ComponentFactory.Krypton.Toolkit.KryptonGroup KryptonGroup1;
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DiversCorrectifs));
			this.Combo_TypeExtraction = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
			this.dBind_TypeTraitement = new System.Windows.Forms.BindingSource(this.components);
			this._Btn_Fermer = new ComponentFactory.Krypton.Toolkit.KryptonButton();
			this._Btn_Fermer.Click += this.Btn_Fermer_Click;
			this._Btn_LanceTraitement = new ComponentFactory.Krypton.Toolkit.KryptonButton();
			this._Btn_LanceTraitement.Click += this.Btn_LanceExtraction_Click;
			this.dial_Folder = new System.Windows.Forms.FolderBrowserDialog();
			this.KryptonGroup1 = new ComponentFactory.Krypton.Toolkit.KryptonGroup();
			this.KryptonLabel1 = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
			this.Lbl_TypeFact = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
			((System.ComponentModel.ISupportInitialize)(this.dBind_TypeTraitement)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.KryptonGroup1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.KryptonGroup1.Panel)).BeginInit();
			this.KryptonGroup1.Panel.SuspendLayout();
			this.KryptonGroup1.SuspendLayout();
			this.SuspendLayout();
			// 
			// Lbl_TypeFact
			// 
			this.Lbl_TypeFact.Location = new System.Drawing.Point(5, 31);
			this.Lbl_TypeFact.Name = "Lbl_TypeFact";
			this.Lbl_TypeFact.Size = new System.Drawing.Size(104, 16);
			this.Lbl_TypeFact.TabIndex = 6;
			this.Lbl_TypeFact.Text = "Type de traitement";
			this.Lbl_TypeFact.Values.ExtraText = "";
			this.Lbl_TypeFact.Values.Image = null;
			this.Lbl_TypeFact.Values.Text = "Type de traitement";
			// 
			// Combo_TypeExtraction
			// 
			this.Combo_TypeExtraction.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.Combo_TypeExtraction.BackColor = System.Drawing.Color.White;
			this.Combo_TypeExtraction.DataSource = this.dBind_TypeTraitement;
			this.Combo_TypeExtraction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.Combo_TypeExtraction.DropDownWidth = 350;
			this.Combo_TypeExtraction.FormattingEnabled = false;
			this.Combo_TypeExtraction.Location = new System.Drawing.Point(115, 28);
			this.Combo_TypeExtraction.Name = "Combo_TypeExtraction";
			this.Combo_TypeExtraction.Size = new System.Drawing.Size(350, 20);
			this.Combo_TypeExtraction.TabIndex = 7;
			// 
			// dBind_TypeTraitement
			// 
			this.dBind_TypeTraitement.AllowNew = false;
			// 
			// _Btn_Fermer
			// 
			this._Btn_Fermer.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this._Btn_Fermer.Location = new System.Drawing.Point(408, 75);
			this._Btn_Fermer.Name = "_Btn_Fermer";
			this._Btn_Fermer.Size = new System.Drawing.Size(76, 30);
			this._Btn_Fermer.TabIndex = 6;
			this._Btn_Fermer.Text = "Fermer";
			this._Btn_Fermer.Values.ExtraText = "";
			this._Btn_Fermer.Values.Image = ((System.Drawing.Image)(resources.GetObject("Btn_Fermer.Values.Image")));
			this._Btn_Fermer.Values.ImageStates.ImageCheckedNormal = null;
			this._Btn_Fermer.Values.ImageStates.ImageCheckedPressed = null;
			this._Btn_Fermer.Values.ImageStates.ImageCheckedTracking = null;
			this._Btn_Fermer.Values.Text = "Fermer";
			// 
			// _Btn_LanceTraitement
			// 
			this._Btn_LanceTraitement.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this._Btn_LanceTraitement.Location = new System.Drawing.Point(6, 75);
			this._Btn_LanceTraitement.Name = "_Btn_LanceTraitement";
			this._Btn_LanceTraitement.Size = new System.Drawing.Size(137, 29);
			this._Btn_LanceTraitement.TabIndex = 5;
			this._Btn_LanceTraitement.Text = "Lancer le traitement";
			this._Btn_LanceTraitement.Values.ExtraText = "";
			this._Btn_LanceTraitement.Values.Image = ((System.Drawing.Image)(resources.GetObject("Btn_LanceTraitement.Values.Image")));
			this._Btn_LanceTraitement.Values.ImageStates.ImageCheckedNormal = null;
			this._Btn_LanceTraitement.Values.ImageStates.ImageCheckedPressed = null;
			this._Btn_LanceTraitement.Values.ImageStates.ImageCheckedTracking = null;
			this._Btn_LanceTraitement.Values.Text = "Lancer le traitement";
			// 
			// KryptonGroup1
			// 
			this.KryptonGroup1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.KryptonGroup1.Location = new System.Drawing.Point(6, 6);
			this.KryptonGroup1.Name = "KryptonGroup1";
			// 
			// KryptonGroup1.Panel
			// 
			this.KryptonGroup1.Panel.Controls.Add(this.Lbl_TypeFact);
            this.KryptonGroup1.Panel.Controls.Add(this.KryptonLabel1);
			this.KryptonGroup1.Panel.Controls.Add(this.Combo_TypeExtraction);
			this.KryptonGroup1.Size = new System.Drawing.Size(478, 63);
			this.KryptonGroup1.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) 
                        | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) 
                        | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right)));
			this.KryptonGroup1.StateCommon.Border.Rounding = 7;
			this.KryptonGroup1.TabIndex = 7;
			// 
			// KryptonLabel1
			// 
			this.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel;
			this.KryptonLabel1.Location = new System.Drawing.Point(3, 3);
			this.KryptonLabel1.Name = "KryptonLabel1";
			this.KryptonLabel1.Size = new System.Drawing.Size(218, 24);
			this.KryptonLabel1.TabIndex = 0;
			this.KryptonLabel1.Text = "Paramètres du traitement";
			this.KryptonLabel1.Values.ExtraText = "";
			this.KryptonLabel1.Values.Image = null;
			this.KryptonLabel1.Values.Text = "Paramètres du traitement";
			// 
			// DiversCorrectifs
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 14F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(490, 133);
			this.ControlBox = false;
			this.Controls.Add(this.KryptonGroup1);
			this.Controls.Add(this._Btn_Fermer);
			this.Controls.Add(this._Btn_LanceTraitement);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "DiversCorrectifs";
			this.ShowSizeGrip = false;
			this.ShowStatusStrip = true;
			this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
			this.Text = "Maintenance - Divers Correctifs";
            this.Controls.SetChildIndex(this._Btn_LanceTraitement, 0);
            this.Controls.SetChildIndex(this._Btn_Fermer, 0);
            this.Controls.SetChildIndex(this.KryptonGroup1, 0);
			((System.ComponentModel.ISupportInitialize)(this.dBind_TypeTraitement)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.KryptonGroup1.Panel)).EndInit();
			this.KryptonGroup1.Panel.ResumeLayout(false);
			this.KryptonGroup1.Panel.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.KryptonGroup1)).EndInit();
			this.KryptonGroup1.ResumeLayout(false);
			this.Load += this.For_Load;
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
