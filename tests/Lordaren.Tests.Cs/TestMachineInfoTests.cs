/*
 * While a generic principal named "x" with no roles is current, the form must show
 * Environment.UserName. The previous principal is restored afterwards, even if the test fails.
 */
using System.Security.Principal;
using Lordaren.Progs.GestIpg.ClientWinforms;

namespace Lordaren.Tests;

/// <summary>GestIpg's Help menu screen "Informations sur cet ordinateur".</summary>
public sealed class TestMachineInfoTests
{
	[Fact]
	public void HelpMenuComputerInformation_WithoutAUserOfTheRightsSystem_ShowsTheWindowsSessionName()
	{
		var previous = Thread.CurrentPrincipal;
		Thread.CurrentPrincipal = new GenericPrincipal(new GenericIdentity("x"), Array.Empty<string>());
		try
		{
			using var form = new TestMachineInfo();
			form.Show();
			Assert.Equal(Environment.UserName, form.Txt_Informations.Text);
			form.Close();
		}
		finally
		{
			Thread.CurrentPrincipal = previous;
		}
	}
}
