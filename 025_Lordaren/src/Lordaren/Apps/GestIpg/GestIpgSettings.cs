/*
 * Two string settings, models directory and Uid, left null until assigned.
 */
using GallaTor.Hosting;

namespace Lordaren.Apps.GestIpg;

public class GestIpgSettings : IApplicationSettings
{
	public string ModelsDirectory { get; set; } = null!;

	public string Uid { get; set; } = null!;
}
