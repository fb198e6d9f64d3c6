namespace Lordaren.Elevage.Ref.Mappings
{
    using GallaTor.Mapping;
    using Lordaren.Elevage.Ref.Entities;
    using Lordaren.Elevage.Ref.StrongIds;

    /// <summary>
    /// Profil de mapping pour la clé d'entité <see cref="OrganismeEntityKey"/> vers l'identifiant fort <see cref="OrganismeId"/>.
    /// </summary>
    public sealed class OrganismeEntityKeyProfile : MappingProfile<OrganismeEntityKey, OrganismeId> {
        /// <summary>
        /// Initialise une nouvelle instance de la classe <see cref="OrganismeEntityKeyProfile"/>.
        /// </summary>
        public OrganismeEntityKeyProfile() : base(ProfileMode.Bidirectional) {
        }

        /// <summary>
        /// Mappe la clé d'entité vers l'identifiant fort.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override OrganismeId ProcessMap(IMapper mapper, OrganismeEntityKey src) {
            // The organisation key is the single string identifier, carried over unchanged into
            // the strong identifier.
            return new OrganismeId(src.IdOrganisme);
        }

        /// <summary>
        /// Mappe l'identifiant fort vers la clé d'entité.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override OrganismeEntityKey ProcessMapBack(IMapper mapper, OrganismeId src) {
            // Only the identifier is copied back, so the resulting key holds no other entity data
            // and can be used for lookups by primary key.
            return new OrganismeEntityKey() {
                IdOrganisme = src.OrgId
            };
        }
    }
}
