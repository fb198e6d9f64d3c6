/*
 * Converts the anomaly key to and from AnoChepBellemexId, with the profile built in Bidirectional
 * mode and both ProcessMap and ProcessMapBack overridden.
 */
using GallaTor.Mapping;
using Lordaren.Core.StrongIds;
using Lordaren.Elevage.Ipg.Entities;
using Lordaren.Elevage.Ipg.StrongIds;

namespace Lordaren.Elevage.Ipg.Mappings;

public sealed class AnoChepBellemexEntityKeyProfile : MappingProfile<AnoChepBellemexEntityKey, AnoChepBellemexId>
{
    public AnoChepBellemexEntityKeyProfile()
        : base(global::GallaTor.Mapping.ProfileMode.Bidirectional)
    {
    }

    /// <summary>
    /// Wraps Cheptel and CodeEntBellemex in a TiersId typed as Cheptel, with string.Empty as its
    /// fourth argument, then pairs that TiersId with Synchro.
    /// </summary>
    protected override AnoChepBellemexId? ProcessMap(IMapper mapper, AnoChepBellemexEntityKey src) =>
        new(new TiersId(src.Cheptel, Lordaren.Core.TypologieTiers.Cheptel, src.CodeEntBellemex, string.Empty), src.Synchro);

    /// <summary>
    /// Reads only the id's Cheptel, CodeBellemex and IndicateurSynchronisation, because the key has
    /// no field for anything else the id carries.
    /// </summary>
    protected override AnoChepBellemexEntityKey? ProcessMapBack(IMapper mapper, AnoChepBellemexId src) =>
        new()
        {
            Cheptel = src.Cheptel,
            CodeEntBellemex = src.CodeBellemex,
            Synchro = src.IndicateurSynchronisation,
        };
}
