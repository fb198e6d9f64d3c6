/*
 * Holds system account logins, passwords and an e-mail as nullable settings; the three password
 * properties are marked HideInLog for the logging library.
 */
using GallaTor.Hosting;
using GallaTor.Logging;

namespace Lordaren.Core.Security;

public class SystemSettings : IApplicationSettings
{
    public string? SysUserLogin { get; set; }

    [HideInLog]
    public string? SysUserPassword { get; set; }

    public string? UpdateUserLogin { get; set; }

    [HideInLog]
    public string? UpdateUserPassword { get; set; }

    public string? SysUserCourriel { get; set; }

    [HideInLog]
    public string? AdGenericPassword { get; set; }
}
