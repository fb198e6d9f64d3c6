namespace Lordaren.Elevage.Bellemex.Mappings
{
    using GallaTor.Mapping;
    using Lordaren.Elevage.Bellemex.Entities;
    using Lordaren.Elevage.Bellemex.StrongIds;

    /// <summary>
    /// Profil de mapping pour la clé d'entité <see cref="EnterpriseEntityKey"/> vers l'identifiant fort <see cref="EntrepriseBellemexId"/>.
    /// </summary>
    public sealed class EnterpriseEntityKeyProfile : MappingProfile<EnterpriseEntityKey, EntrepriseBellemexId> {
        /// <summary>
        /// Initialise une nouvelle instance de la classe <see cref="EnterpriseEntityKeyProfile"/>.
        /// </summary>
        public EnterpriseEntityKeyProfile() : base(ProfileMode.Bidirectional) {
        }

        /// <summary>
        /// Mappe la clé d'entité vers l'identifiant fort.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override EntrepriseBellemexId ProcessMap(IMapper mapper, EnterpriseEntityKey src) {
            // The enterprise key is copied unchanged into the strong identifier, so equality of
            // identifiers follows equality of the stored key value exactly.
            return new EntrepriseBellemexId(src.EntId);
        }

        /// <summary>
        /// Mappe l'identifiant fort vers la clé d'entité.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override EnterpriseEntityKey ProcessMapBack(IMapper mapper, EntrepriseBellemexId src) {
            // Mapping back rebuilds a key holding only the identifier, which is enough for lookups
            // by primary key but carries no other enterprise data.
            return new EnterpriseEntityKey() {
                EntId = src.EntId
            };
        }
    }
}
