/*
 * Converts a TiersModelKey to a TiersCheptelId and back, in both directions.
 */
using GallaTor.Mapping;
using Lordaren.Belterex.StrongIds;
using Lordaren.Core.Models;

namespace Lordaren.Belterex.Mappings;

public sealed class TiersModelKeyForCheptelProfile : MappingProfile<TiersModelKey, TiersCheptelId>
{
    public TiersModelKeyForCheptelProfile() : base(ProfileMode.Bidirectional)
    {
    }

    protected override TiersCheptelId InternalMap(TiersModelKey src)
    {
        // The id always gets the fixed country code "FR". The key's number, Bellemex code, holder
        // number and activity start date are passed through in that order.
        return new TiersCheptelId("FR", src.NumeroTiers, src.CodeBellemex, src.NumDetenteur, src.DtDebActivite);
    }

    protected override TiersModelKey InternalMapBack(TiersCheptelId src)
    {
        return new TiersModelKey
        {
            TypeTiers = (int) src.TypeTiers,
            NumeroTiers = src.Numero,
            CodeBellemex = src.CodeBellemex,
            NumDetenteur = src.NumeroDetenteur,
            DtDebActivite = src.DateDebutActivite
        };
    }
}
