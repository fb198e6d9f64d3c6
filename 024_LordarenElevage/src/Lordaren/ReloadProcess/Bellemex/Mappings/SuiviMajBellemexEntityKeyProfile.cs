namespace Lordaren.ReloadProcess.Bellemex.Mappings
{
    using GallaTor.Mapping;
    using Lordaren.ReloadProcess.Bellemex.Entities;
    using Lordaren.ReloadProcess.Bellemex.StrongIds;

    /// <summary>
    /// Profil de mapping pour la clé d'entité <see cref="SuiviMajBellemexEntityKey"/> vers l'identifiant fort <see cref="SuiviMajBellemexId"/>.
    /// </summary>
    public sealed class SuiviMajBellemexEntityKeyProfile : MappingProfile<SuiviMajBellemexEntityKey, SuiviMajBellemexId> {
        /// <summary>
        /// Initialise une nouvelle instance de la classe <see cref="SuiviMajBellemexEntityKeyProfile"/>.
        /// </summary>
        public SuiviMajBellemexEntityKeyProfile() : base(ProfileMode.Bidirectional) {
        }

        /// <summary>
        /// Mappe la clé d'entité vers l'identifiant fort.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override SuiviMajBellemexId ProcessMap(IMapper mapper, SuiviMajBellemexEntityKey src) {
            // The key is the table name alone, so two tracking rows for the same table name map to
            // the same strong identifier; the name is passed through unchanged, alias included.
            return new SuiviMajBellemexId(src.TableName);
        }

        /// <summary>
        /// Mappe l'identifiant fort vers la clé d'entité.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override SuiviMajBellemexEntityKey ProcessMapBack(IMapper mapper, SuiviMajBellemexId src) {
            // The reverse direction copies the identifier value back as the table name, so a key
            // mapped there and back keeps the same string.
            return new SuiviMajBellemexEntityKey() {
                TableName = src.Id
            };
        }
    }
}
