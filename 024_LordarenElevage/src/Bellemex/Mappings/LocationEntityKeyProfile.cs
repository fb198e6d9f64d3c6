namespace Lordaren.Elevage.Bellemex.Mappings
{
    using GallaTor.Mapping;
    using Lordaren.Elevage.Bellemex.Entities;
    using Lordaren.Elevage.Bellemex.StrongIds;

    /// <summary>
    /// Profil de mapping pour la clé d'entité <see cref="LocationEntityKey"/> vers l'identifiant fort <see cref="EtablissementBellemexId"/>.
    /// </summary>
    public sealed class LocationEntityKeyProfile : MappingProfile<LocationEntityKey, EtablissementBellemexId> {
        /// <summary>
        /// Initialise une nouvelle instance de la classe <see cref="LocationEntityKeyProfile"/>.
        /// </summary>
        public LocationEntityKeyProfile() : base(ProfileMode.Bidirectional) {
        }

        /// <summary>
        /// Mappe la clé d'entité vers l'identifiant fort.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override EtablissementBellemexId ProcessMap(IMapper mapper, LocationEntityKey src) {
            // The location key feeds the establishment identifier directly; the differing type
            // names do not change the value, which is copied unchanged.
            return new EtablissementBellemexId(src.LocId);
        }

        /// <summary>
        /// Mappe l'identifiant fort vers la clé d'entité.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override LocationEntityKey ProcessMapBack(IMapper mapper, EtablissementBellemexId src) {
            // Mapping back rebuilds a location key holding only the identifier, so a round trip
            // returns the same value.
            return new LocationEntityKey() {
                LocId = src.LocId
            };
        }
    }
}
