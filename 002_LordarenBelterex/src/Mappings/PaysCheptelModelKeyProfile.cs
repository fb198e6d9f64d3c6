/*
 * Converts a herd key model to its strong id and back, since the profile is bidirectional.
 * CpCheptel becomes CodePays and Cheptel becomes NumeroCheptel, so a round trip keeps both strings
 * unchanged.
 */
using GallaTor.Mapping;
using Lordaren.Belterex.Models;
using Lordaren.Belterex.StrongIds;

namespace Lordaren.Belterex.Mappings;

public sealed class PaysCheptelModelKeyProfile : MappingProfile<PaysCheptelModelKey, PaysCheptelId>
{
    public PaysCheptelModelKeyProfile() : base(ProfileMode.Bidirectional)
    {
    }

    protected override PaysCheptelId InternalMap(PaysCheptelModelKey src)
    {
        return new PaysCheptelId(src.CpCheptel, src.Cheptel);
    }

    protected override PaysCheptelModelKey InternalMapBack(PaysCheptelId src)
    {
        return new PaysCheptelModelKey
        {
            CpCheptel = src.CodePays,
            Cheptel = src.NumeroCheptel
        };
    }
}
