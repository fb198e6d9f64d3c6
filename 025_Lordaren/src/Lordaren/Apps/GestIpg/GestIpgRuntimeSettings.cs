/*
 * Holds runtime state for the application: an ApplicationRuntimeSettings built from a code, the
 * site found at construction, the current user with a permission set, servers, mail settings and a
 * generic password. ApplicationStart fills in the application model and password from a start
 * token. SetUser replaces the user and permissions together, and IsGranted answers from whichever
 * permission set was set last.
 */
using System.IO.Abstractions;
using System.Net.Mail;
using GallaTor.Common;
using GallaTor.Config;
using GallaTor.Domain.Authorization;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Logging;
using Lordaren.Authentication.Entities;
using Lordaren.Hosting;

namespace Lordaren.Apps.GestIpg;

/// <summary>
/// Classe permettant de stocker les informations qui s'appliquent
/// globalement sur l'exécution de l'application.
/// </summary>
public sealed class GestIpgRuntimeSettings : IGestIpgRuntimeSettings
{
	/// <summary>
	/// Obtient l'instance 'Singleton' <see cref="ApplicationRuntimeSettings"/>
	/// </summary>
	private readonly ApplicationRuntimeSettings _applicationRuntimeSettings;

	/// <summary>
	/// Permissions de l'utilisateur en cours
	/// </summary>
	private PermissionSet _userPermissions;


	/// <summary>
	/// Starts with a new PermissionSet rather than null, so IsGranted delegates to it until SetUser
	/// replaces it.
	/// </summary>
	public GestIpgRuntimeSettings(string code)
	{
		_applicationRuntimeSettings = new ApplicationRuntimeSettings(code);
		_userPermissions = new PermissionSet();

		var siteFinder = new SiteExecutionFinder();

		this.SiteExecution = siteFinder.GiveSite();
	}

	public IApplicationRuntimeSettings Application => _applicationRuntimeSettings;

	public User? User { get; private set; }

	[HideInLog]
	public string? AdGenericPassword { get; private set; }

	public bool IsRunningAppTesteur { get; set; }

	public bool IsRealUser { get; private set; }

	public ServerInformation? ApiServer { get; set; }

	public ServerInformation? DatabaseServer { get; set; }

	public IDirectoryInfo? ModelsDirectory { get; set; }

	public string? MailConcepteur { get; set; }

	public SmtpClient? ClientSmtp { get; set; }

	public SiteExecProg SiteExecution { get; set; }

	/// <summary>
	/// These read SiteExecution on each access, so they follow later assignments to it.
	/// </summary>
	public bool IsRunningHome => SiteExecution == SiteExecProg.Home;

	public bool IsRunningCA67 => SiteExecution == SiteExecProg.CA67;

	public bool IsRunningCA68 => SiteExecution == SiteExecProg.CA68;

	public void ApplicationStart(StartToken startToken)
	{
		_applicationRuntimeSettings.SetApplicationModel(startToken.Application);
		AdGenericPassword = startToken.AdGenericPassword;
	}

	public bool IsGranted(string ressourceCode, TypePermission type)
	{
		// A null set, which is possible only if SetUser receives null, denies everything.
		if (_userPermissions == null) return false;

		return _userPermissions.IsGranted(ressourceCode, type);
	}

	public bool IsGranted(RessourceId resId, TypePermission type)
	{
		if (_userPermissions == null) return false;

		return _userPermissions.IsGranted(resId, type);
	}

	/// <summary>
	/// Replaces the user, the permissions and the real-user flag in one step; the previous set is
	/// dropped.
	/// </summary>
	public void SetUser(User? user, PermissionSet permissionSet, bool isRealUser)
	{
		User = user;
		_userPermissions = permissionSet;
		IsRealUser = isRealUser;
	}
}
