using GallaTor.Mapping;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Mappings;

/// <summary>
/// Cette classe permet de mapper un modèle "EnterpriseModelKey" vers un Strong Id "EntrepriseBellemexId" et inversement.
/// </summary>
public sealed class EnterpriseModelKeyProfile : MappingProfile<EnterpriseModelKey, EntrepriseBellemexId>
{
    /// <summary>
    /// Bidirectional mode registers both InternalMap and InternalMapBack, so both directions must
    /// stay consistent.
    /// </summary>
    public EnterpriseModelKeyProfile() : base(ProfileMode.Bidirectional)
    {
    }

    protected override EntrepriseBellemexId InternalMap(EnterpriseModelKey src)
    {
        // The null-forgiving operator only silences the warning; a key whose EntId is null is
        // still passed to the id constructor.
        return new EntrepriseBellemexId(src.EntId!);
    }

    protected override EnterpriseModelKey InternalMapBack(EntrepriseBellemexId src)
    {
        // Round trip: an EnterpriseModelKey with EntId "X" maps to an id with EntId "X" and back
        // to an equal key.
        return new EnterpriseModelKey { EntId = src.EntId };
    }
}
