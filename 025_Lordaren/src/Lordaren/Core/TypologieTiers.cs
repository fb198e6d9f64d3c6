/*
 * Third-party typologies, each a distinct single bit, so values combine bitwise.
 */
namespace Lordaren.Core;

public enum TypologieTiers
{
    None = 0,
    Cheptel = 1 << 0,            // 0001
    EntrepriseBellemex = 1 << 1,  // 0010
    /// <summary>
    /// Bit 4, value 16; bits 2 and 3 have no named value.
    /// </summary>
    CheptelOSVosgienne = 1 << 4  // 10000
}
