/*
 * Named tiers with None at 0; CheptelOSVosgienne jumps to 16 rather than following on at 3.
 */
namespace Lordaren.Core;

public enum TypeTiers
{
	None = 0,

	Cheptel = 1,
	EntrepriseBellemex = 2,

	CheptelOSVosgienne=16,
}
