/*
 * Four optional string settings for update storage and the updater, each null until assigned.
 */
using GallaTor.Hosting;

namespace Lordaren.Apps.BackendApi;

public class BackendApiSettings : IApplicationSettings
{
	public string? UpdateStoragePath { get; set; }

	public string? UpdaterStorageFolder { get; set; }

	public string? UpdaterArchive { get; set; }

	public string? UpdaterExe { get; set; }
}
