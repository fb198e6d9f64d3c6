namespace Lordaren.Elevage.Bellemex.Mappings
{
    using GallaTor.Mapping;
    using Lordaren.Elevage.Bellemex.Entities;
    using Lordaren.Elevage.Bellemex.StrongIds;

    /// <summary>
    /// Profil de mapping pour la clé d'entité <see cref="LieuGeographiqueEntityKey"/> vers l'identifiant fort <see cref="LieuGeographiqueBellemexId"/>.
    /// </summary>
    public sealed class LieuGeographiqueEntityKeyProfile : MappingProfile<LieuGeographiqueEntityKey, LieuGeographiqueBellemexId> {
        /// <summary>
        /// Initialise une nouvelle instance de la classe <see cref="LieuGeographiqueEntityKeyProfile"/>.
        /// </summary>
        public LieuGeographiqueEntityKeyProfile() : base(ProfileMode.Bidirectional) {
        }

        /// <summary>
        /// Mappe la clé d'entité vers l'identifiant fort.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override LieuGeographiqueBellemexId ProcessMap(IMapper mapper, LieuGeographiqueEntityKey src) {
            // The geographic place key is copied unchanged into the strong identifier; no check or
            // conversion is applied, so an invalid stored value passes through.
            return new LieuGeographiqueBellemexId(src.LgId);
        }

        /// <summary>
        /// Mappe l'identifiant fort vers la clé d'entité.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override LieuGeographiqueEntityKey ProcessMapBack(IMapper mapper, LieuGeographiqueBellemexId src) {
            // Mapping back rebuilds a key holding only the identifier, so a round trip returns the
            // same value and nothing else.
            return new LieuGeographiqueEntityKey() {
                LgId = src.LgId
            };
        }
    }
}
