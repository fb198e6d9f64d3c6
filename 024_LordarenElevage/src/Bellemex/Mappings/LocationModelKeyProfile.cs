using GallaTor.Mapping;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Mappings;

/// <summary>
/// Cette classe permet de mapper un modèle "LocationModelKey" vers un Strong Id "EtablissementBellemexId" et inversement.
/// </summary>
public sealed class LocationModelKeyProfile : MappingProfile<LocationModelKey, EtablissementBellemexId>
{
    /// <summary>
    /// Site keys map to EtablissementBellemexId in both directions, even though the model is named
    /// Location.
    /// </summary>
    public LocationModelKeyProfile() : base(ProfileMode.Bidirectional)
    {
    }

    protected override EtablissementBellemexId InternalMap(LocationModelKey src)
    {
        // A null LocId is passed through with the null-forgiving operator; no check is made here.
        return new EtablissementBellemexId(src.LocId!);
    }

    protected override LocationModelKey InternalMapBack(EtablissementBellemexId src)
    {
        // MapBack rebuilds a key holding only LocId.
        return new LocationModelKey { LocId = src.LocId };
    }
}
