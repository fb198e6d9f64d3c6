using GallaTor.Mapping;
using Lordaren.Core;
using Lordaren.Core.StrongIds;
using Lordaren.Elevage.Ipg.Models;
using Lordaren.Elevage.Ipg.StrongIds;

namespace Lordaren.Elevage.Ipg.Mappings;

/// <summary>
/// Profil de mapping <see cref="AnoChepBellemexModelKey"/> -> <see cref="AnoChepBellemexId"/>.
/// </summary>
public sealed class AnoChepBellemexModelKeyProfile : MappingProfile<AnoChepBellemexModelKey, AnoChepBellemexId>
{
    /// <inheritdoc cref="MappingProfile{TSource, TDestination}(ProfileMode)"/>
    public AnoChepBellemexModelKeyProfile()
        : base(ProfileMode.Bidirectional)
    { }

    /// <inheritdoc cref="MappingProfile{TSource, TDestination}.InternalMap(TSource)"/>
    protected override AnoChepBellemexId InternalMap(AnoChepBellemexModelKey src)
    {
        // The key holds no fourth identifier, so an empty string fills that slot; the typology is
        // always Cheptel, since every anomaly key points at a herd.
        var tiersId = new TiersId(src.Cheptel, TypologieTiers.Cheptel, src.CodeEntBellemex, string.Empty);
        return new AnoChepBellemexId(tiersId, src.Synchro);
    }

    /// <inheritdoc cref="MappingProfile{TSource, TDestination}.InternalMapBack(TDestination)"/>
    protected override AnoChepBellemexModelKey InternalMapBack(AnoChepBellemexId src)
    {
        // Only the herd number, BELLEMEX code and sync flag travel back; the typology and empty
        // fourth part of the identifier are dropped, which matches what the forward map rebuilds.
        return new AnoChepBellemexModelKey
        {
            Cheptel = src.Cheptel,
            CodeEntBellemex = src.CodeBellemex,
            Synchro = src.IndicateurSynchronisation
        };
    }
}
