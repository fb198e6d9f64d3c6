/*
 * Contract for the application-wide runtime state: application settings, current user and
 * permissions, servers, mail and the execution site. Within this interface, SetUser and
 * ApplicationStart are the only ways to change the user, the password and the application model.
 */
using System.IO.Abstractions;
using System.Net.Mail;
using GallaTor.Common;
using GallaTor.Config;
using GallaTor.Domain.Authorization;
using GallaTor.Logging;
using Lordaren.Authentication.Entities;
using Lordaren.Hosting;

namespace Lordaren.Apps.GestIpg;

/// <summary>
/// Classe permettant de stocker les informations qui s'appliquent
/// globalement sur l'exécution de l'application.
/// </summary>
public interface IGestIpgRuntimeSettings : IPermissionGranting
{
	IApplicationRuntimeSettings Application { get; }

	User? User { get; }

	[HideInLog]
	string? AdGenericPassword { get; }

	bool IsRunningAppTesteur { get; set; }

	bool IsRealUser { get; }

	ServerInformation? ApiServer { get; set; }

	ServerInformation? DatabaseServer { get; set; }

	IDirectoryInfo? ModelsDirectory { get; set; }

	string? MailConcepteur { get; set; }

	SmtpClient? ClientSmtp { get; set; }

	SiteExecProg SiteExecution { get; set; }

	void ApplicationStart(StartToken startToken);

	void SetUser(User? user, PermissionSet permissionSet, bool isRealUser);

	/// <summary>
	/// Default bodies derive the site checks from SiteExecution; an implementing class may declare
	/// its own, as GestIpgRuntimeSettings does.
	/// </summary>
	public bool IsRunningHome => SiteExecution == SiteExecProg.Home;

	public bool IsRunningCA67 => SiteExecution == SiteExecProg.CA67;

	public bool IsRunningCA68 => SiteExecution == SiteExecProg.CA68;
}
