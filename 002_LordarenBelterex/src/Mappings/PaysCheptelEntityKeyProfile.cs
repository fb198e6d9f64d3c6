/*
 * Converts a herd entity key to and from the PaysCheptelId strong id, copying the country code and
 * herd number field by field in each direction.
 */
using GallaTor.Mapping;
using Lordaren.Belterex.DataModels;
using Lordaren.Belterex.StrongIds;

namespace Lordaren.Belterex.Mappings;

/// <summary>
///     Mapping bidirectionnel <see cref = "PaysCheptelEntityKey" /> ⇆ <see cref = "PaysCheptelId" />.
/// </summary>
public sealed class PaysCheptelEntityKeyProfile : MappingProfile<PaysCheptelEntityKey, PaysCheptelId> {
    public PaysCheptelEntityKeyProfile() : base(default(ProfileMode)) {}

    /// <inheritdoc />
    protected override PaysCheptelId ProcessMap(IMapper mapper, PaysCheptelEntityKey src) {
        // The mapper argument is not used here; the id is built only from the key's two fields.
        return new PaysCheptelId(src.CpCheptel, src.Cheptel);
    }

    /// <inheritdoc />
    protected override PaysCheptelEntityKey ProcessMapBack(IMapper mapper, PaysCheptelId src) {
        // The initializer sets both required members of PaysCheptelEntityKey, which it must do to
        // compile.
        return new PaysCheptelEntityKey {
            CpCheptel = src.CodePays,
            Cheptel = src.NumeroCheptel
        };
    }
}
