using GallaTor.Mapping;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Mappings;

/// <summary>
/// Cette classe permet de mapper un modèle "LieuGeographiqueModelKey" vers un Strong Id "LieuGeographiqueBellemexId" et inversement.
/// </summary>
public sealed class LieuGeographiqueModelKeyProfile : MappingProfile<LieuGeographiqueModelKey, LieuGeographiqueBellemexId>
{
    /// <summary>
    /// Both directions are enabled, so a key and its LieuGeographiqueBellemexId must convert back
    /// and forth without loss.
    /// </summary>
    public LieuGeographiqueModelKeyProfile() : base(ProfileMode.Bidirectional)
    {
    }

    protected override LieuGeographiqueBellemexId InternalMap(LieuGeographiqueModelKey src)
    {
        // LgId is nullable but passed on with the null-forgiving operator; a null LgId reaches the
        // constructor unchanged.
        return new LieuGeographiqueBellemexId(src.LgId!);
    }

    protected override LieuGeographiqueModelKey InternalMapBack(LieuGeographiqueBellemexId src)
    {
        // Only LgId is copied, since the key class has no other members.
        return new LieuGeographiqueModelKey { LgId = src.LgId };
    }
}
