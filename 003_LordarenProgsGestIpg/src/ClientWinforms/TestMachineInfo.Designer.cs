namespace Lordaren.Progs.GestIpg.ClientWinforms
{
	partial class TestMachineInfo
	{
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

		#region | Code généré par le Concepteur Windows Form |

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		internal ComponentFactory.Krypton.Toolkit.KryptonTextBox Txt_Informations;
		internal ComponentFactory.Krypton.Toolkit.KryptonButton Btn_Fermer;

		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{
			this.Txt_Informations = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
			this.Btn_Fermer = new ComponentFactory.Krypton.Toolkit.KryptonButton();
			this.SuspendLayout();
			// 
			// Txt_Informations
			// 
			this.Txt_Informations.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
			| System.Windows.Forms.AnchorStyles.Left) 
			| System.Windows.Forms.AnchorStyles.Right)));
			this.Txt_Informations.Location = new System.Drawing.Point(6, 6);
			this.Txt_Informations.Multiline = true;
			this.Txt_Informations.Name = "Txt_Informations";
			this.Txt_Informations.ReadOnly = true;
			this.Txt_Informations.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			this.Txt_Informations.Size = new System.Drawing.Size(478, 320);
			this.Txt_Informations.TabIndex = 0;
			// 
			// Btn_Fermer
			// 
			this.Btn_Fermer.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.Btn_Fermer.Location = new System.Drawing.Point(408, 334);
			this.Btn_Fermer.Name = "Btn_Fermer";
			this.Btn_Fermer.Size = new System.Drawing.Size(76, 30);
			this.Btn_Fermer.TabIndex = 1;
			this.Btn_Fermer.Text = "Fermer";
			this.Btn_Fermer.Click += new System.EventHandler(this.Btn_Fermer_Click);
			// 
			// TestMachineInfo
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(490, 370);
			this.Controls.Add(this.Btn_Fermer);
			this.Controls.Add(this.Txt_Informations);
			this.Name = "TestMachineInfo";
			this.Text = "Informations sur cet ordinateur";
			this.Load += new System.EventHandler(this.For_Load);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion
	}
}
