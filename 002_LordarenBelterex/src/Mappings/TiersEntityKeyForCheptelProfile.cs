using GallaTor.Mapping;
using Lordaren.Belterex.StrongIds;
using Lordaren.Core.DataModels;

namespace Lordaren.Belterex.Mappings;

/// <summary>
///     Mapping bidirectionnel <see cref = "TiersEntityKey" /> ⇆ <see cref = "TiersCheptelId" />.
/// </summary>
/// <remarks>
///     Spécialisation de <c>TiersEntityKey → TiersId</c> où le code pays est fixé à <c>"FR"</c>.
///     Indispensable pour résoudre la cible de la référence <c>TiersCheptelEntity.Id</c>
///     (déclarée comme <see cref = "TiersCheptelId" />) depuis la colonne <c>dbo.testiers.id</c>
///     (déclarée comme <see cref = "TiersEntityKey" />).
/// </remarks>
public sealed class TiersEntityKeyForCheptelProfile : MappingProfile<TiersEntityKey, TiersCheptelId> {
    public TiersEntityKeyForCheptelProfile() : base(default(ProfileMode)) {}

    /// <inheritdoc />
    protected override TiersCheptelId ProcessMap(IMapper mapper, TiersEntityKey src) {
        // The country code is always "FR" here, whatever the key holds. TiersEntityKey has no
        // country column, so every third party resolved through this profile is treated as French.
        // src.TypeTiers is not read in this direction.
        return new TiersCheptelId("FR", src.NumeroTiers, src.CodeBellemex, src.NumDetenteur, src.DtDebActivite);
    }

    /// <inheritdoc />
    protected override TiersEntityKey ProcessMapBack(IMapper mapper, TiersCheptelId src) {
        // Going back, the country code of the TiersCheptelId is not stored in the key. A round
        // trip through ProcessMapBack and then ProcessMap therefore always comes out as "FR", even
        // if the source held another code. TypeTiers is stored as its int value.
        return new TiersEntityKey {
            TypeTiers = (int) src.TypeTiers,
            NumeroTiers = src.Numero,
            CodeBellemex = src.CodeBellemex,
            NumDetenteur = src.NumeroDetenteur,
            DtDebActivite = src.DateDebutActivite
        };
    }
}
