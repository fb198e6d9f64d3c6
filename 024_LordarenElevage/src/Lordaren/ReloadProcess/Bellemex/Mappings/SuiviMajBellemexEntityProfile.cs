namespace Lordaren.ReloadProcess.Bellemex.Mappings
{
    using GallaTor.Mapping;
    using Lordaren.ReloadProcess.Bellemex.Entities;
    using System;

    /// <summary>
    /// Profil de mapping pour les opérations bidirectionnelles entre <see cref="SuiviMajBellemexEntity"/> et <see cref="SuiviMajBellemex"/>.
    /// </summary>
    public sealed class SuiviMajBellemexEntityProfile : MappingProfile<SuiviMajBellemexEntity, SuiviMajBellemex> {
        /// <summary>
        /// Initialise une nouvelle instance de la classe <see cref="SuiviMajBellemexEntityProfile"/>.
        /// </summary>
        public SuiviMajBellemexEntityProfile() : base(ProfileMode.Reverse) {    // Mapping pour utilisation en écriture seule (seule l'implémentation <see cref="ProcessMapBack"/> est implémentée).
        }

        /// <summary>
        /// N'est pas implémenté, le mapping de l'entité vers <see cref="SuiviMajBellemex"/> n'est pas pris en charge.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override SuiviMajBellemex ProcessMap(IMapper mapper, SuiviMajBellemexEntity src) {
            // This profile is registered in reverse mode, so only writing from the domain object
            // to the entity is expected; reading an entity through it throws.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Mappe le suivi de mise à jour vers l'entité.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override SuiviMajBellemexEntity ProcessMapBack(IMapper mapper, SuiviMajBellemex src) {
            // A missing identifier yields an empty table name rather than null, so the entity
            // always carries a non-null key string.
            string tableName = string.Empty;
            if (src.Id is not null) { tableName = src.Id.Id; }

            // The last processing date, the reload mode and the record count are copied as they
            // are, with no check on their range or consistency.
            return new SuiviMajBellemexEntity() {
                TableName = tableName,
                DtDernierTraitement = src.DateDernierTraitement,
                ModeDernierTraitement = src.ModeDernierTraitement,
                NbEnrTraites = src.NbEnrTraites
            };
        }
    }
}
