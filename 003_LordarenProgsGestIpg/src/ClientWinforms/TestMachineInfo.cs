using System;
using System.Threading;

using GallaTor.Objets.Security;
using GallaTor.Winforms.Krypton.Forms;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
	/// <summary>
	/// Help menu, "Informations sur cet ordinateur": what the program knows of this computer and of
	/// the user it runs for (machine name, site and session checks), as the user object tells it.
	/// </summary>
	internal sealed partial class TestMachineInfo : BaseForm
	{
		public TestMachineInfo()
		{
			this.InitializeComponent();
		}

		private void For_Load(object sender, EventArgs e)
		{
			// The user is the thread's principal, set at start-up; without one, only the Windows
			// session's name is known.
			BaseUser user = Thread.CurrentPrincipal as BaseUser;
			this.Txt_Informations.Text = user == null ? Environment.UserName : user.UserInfoText;
		}

		private void Btn_Fermer_Click(object sender, EventArgs e)
		{
			this.Close();
		}
	}
}
