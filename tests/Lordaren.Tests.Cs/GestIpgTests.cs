using System.Reflection;
using GallaTor.Common;
using GallaTor.Config;
using GallaTor.Data;
using GallaTor.UI.Core;
using Lordaren.Core.Data;
using Lordaren.Elevage.Data;
using Lordaren.InterServices.Data;
using Lordaren.InterServices.Objets;
using Lordaren.Progs.GestIpg.ClientWinforms;
using Lordaren.Progs.Objets.Security;

// Mono's runtime can crash the test host when test classes load types on several threads at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Lordaren.Tests;

/// <summary>
/// GestIpg's start (LoadDll, the harness's way in, without the WPF splash) and the jobs of its
/// main menu that run without SQL Server. Every server of the context is redirected to this
/// machine, where no SQL Server listens.
/// </summary>
public sealed class GestIpgTests : IDisposable
{
	/// <summary>Records what UserMessage is asked to show.</summary>
	sealed class ShownMessages : IUserMessageDisplay
	{
		public readonly List<string> Lines = new();
		public void ShowMessage(UserMessageKind kind, string title, string message) => Lines.Add(kind + " | " + title + " | " + message);
		public UserMessageResponse AskQuestion(MessageQuestionType type, string title, string message) => UserMessageResponse.No;
		public void ShowException(Exception ex) => Lines.Add("Exception | " + ex.Message);
	}

	readonly ShownMessages _shown = new();

	public GestIpgTests()
	{
		ServerInformation.RedirectedHost = "localhost";
		UserMessage.Initialize(_shown, _shown, _shown, _shown, _shown);
	}

	public void Dispose()
	{
		UserMessage.Initialize(null, null, null, null, null);
	}

	[Fact]
	public void LoadDll_LoadsTheContext_ThenStopsAtTheEdeDatabase_WithTheCheckersMessage()
	{
		new Programme("GestIpg", false, false, false, SiteExecProg.Unknown, ModeExecProg.NORMAL, null, Array.Empty<string>()).LoadDll();

		var context = Assert.IsType<ContexteExecution>(ApplicationContext.GetContextValue("GESTIPG_CONTEXT"));
		Assert.Equal("localhost", context.OldServeurSql.ServerNameOrIp);
		Assert.Same(context, LordarenSqlServerWorker.Contexte);
		// The first database is checked over TCP before SqlClient is touched; the chain stops there.
		var message = Assert.Single(_shown.Lines);
		Assert.StartsWith("Critical | Base de données EDE | Le serveur 'localhost' ne répond pas sur le port 10433", message);
	}

	[Fact]
	public void Start_AsksForTheApplicationThatItsRightsUpdaterAnswersTo()
	{
		var context = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, false, false);
		var user = new LordarenUser(new LordarenApplication { CodeApplication = Demarrage.CodeApplication }, context);
		Assert.NotNull(new Lordaren.Progs.GestIpg.GestIpgDroitUpdater(user).Application);
	}

	[Fact]
	public void CommandLine_OnlyTheTSwitchAsksForTheTestDatabases()
	{
		Assert.True(new LigneCommande("/t").ReleaseTest);
		Assert.False(new LigneCommande("/Test").ReleaseTest);
		Assert.False(new LigneCommande().ReleaseTest);
	}

	[Fact]
	public void TiersCallback_AKindWithoutLoader_GivesNoTiers()
	{
		var loadTiers = typeof(Programme).GetMethod("LoadTiers", BindingFlags.NonPublic | BindingFlags.Static);
		Tiers.LoadTiersCallback = (LoadTiersFunc)Delegate.CreateDelegate(typeof(LoadTiersFunc), loadTiers);
		try
		{
			Assert.Null(Tiers.LoadTiers(new IdentifiantTiers("123456", TypeTiersEnum.None)));
		}
		finally
		{
			Tiers.LoadTiersCallback = null;
		}
	}

	[Fact]
	public void ReloadEdition_WhenTheEdeUpdateFails_LeavesInterServicesUntouchedAndSaysSo()
	{
		LordarenSqlServerWorker.Contexte = ContexteExecutionBuilder.GetContexte(SiteExecProg.Unknown, ModeExecProg.NORMAL, false, false);
		var queried = new List<string>();
		EventHandler<ExecQueryErrorEventArgs> ede = (s, e) => queried.Add("EDE");
		EventHandler<ExecQueryErrorEventArgs> interServices = (s, e) => queried.Add("INTER_SERVICES");
		EdeDataWorker.NewInstance().ExecQueryError += ede;
		InterServicesDataWorker.NewInstance().ExecQueryError += interServices;
		try
		{
			Programme.ReloadEdition(true);
		}
		finally
		{
			EdeDataWorker.NewInstance().ExecQueryError -= ede;
			InterServicesDataWorker.NewInstance().ExecQueryError -= interServices;
		}

		Assert.Equal(new[] { "EDE" }, queried);
		Assert.StartsWith("Critical | Mise à jour en erreur !", Assert.Single(_shown.Lines));
	}
}
