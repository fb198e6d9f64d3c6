namespace Lordaren.Hosting;
using Lordaren.Authentication.DataModels;
using GallaTor.Logging;

/// <summary>
/// Contains input, provided from the client application, that is passed when starting the Host.
/// </summary>
public class StartToken
{
    /// <summary>
    /// The Application that the client is using.
    /// </summary>
    public required Application Application { get; set; }
    /// <summary>
    /// Password for the per-application service account using Active Directory.
    /// </summary>
    [HideInLog]
    public required string AdGenericPassword { get; set; }

}
