namespace Lordaren.Elevage.Ref.Mappings
{
    using GallaTor.Mapping;
    using Lordaren.Elevage.Ref.DataModels;
    using Lordaren.Elevage.Ref.Entities;
    using System;

    /// <summary>
    /// Profil de mapping pour les opérations bidirectionnelles entre <see cref="OrganismeEntity"/> et <see cref="Organisme"/>.
    /// </summary>
    public sealed class OrganismeEntityProfile : MappingProfile<OrganismeEntity, Organisme> {
        /// <summary>
        /// Initialise une nouvelle instance de la classe <see cref="OrganismeEntityProfile"/>.
        /// </summary>
        /// <remarks>
        /// <b>Attention : ce mapping est volontairement incomplet</b>, ne pas tenter d'écrire un organisme de cette classe en base.
        /// </remarks>
        public OrganismeEntityProfile() : base(ProfileMode.Reverse) {    // Mapping pour utilisation en écriture seule (seule l'implémentation <see cref="ProcessMapBack"/> est implémentée).
        }

        /// <summary>
        /// N'est pas implémenté, le mapping de l'entité <see cref="OrganismeEntity"/> vers <see cref="Organisme"/> n'est pas pris en charge.
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override Organisme ProcessMap(IMapper mapper, OrganismeEntity src) {
            // Reading through this profile is not supported because the profile is in reverse
            // mode; any attempt to map an entity to the domain object throws.
            throw new NotImplementedException();
        }

        /// <summary>
        /// Mappe l'organisme vers l'entité (écriture).
        /// </summary>
        /// <param name="mapper">Le mapper.</param>
        /// <param name="src">L'instance source à mapper.</param>
        /// <returns>L'instance cible résultante du mapping.</returns>
        protected override OrganismeEntity ProcessMapBack(IMapper mapper, Organisme src) {
            // A missing identifier leaves the entity key null rather than empty, unlike the
            // tracking profile, so callers writing a new organisation must expect a null key.
            string? idOrganisme = null;
            if (src.Id is not null) {
                idOrganisme = src.Id.OrgId;
            }
            // The accounting unit reference is optional; when absent the code stays null, which
            // matches the nullable column and the filter that treats null as no accounting unit.
            string? cdCompta = null;
            if (src.CodeComptabilite is not null) {
                cdCompta = src.CodeComptabilite.CptId;
            }

            // Audit fields for creation and update are not set here, so they keep their default
            // values on the entity; the remarks warn that this mapping is incomplete and must not
            // be used to write an organisation.
            return new OrganismeEntity() {
                IdOrganisme = idOrganisme,
                LibelleCourt = src.LibelleCourt,
                LibelleLong = src.LibelleLong,
                EstExterne = src.EstExterne,
                Denomination = src.Denomination,
                Adresse1 = src.Adresse1,
                Adresse2 = src.Adresse2,
                CPostal = src.CodePostal,
                Ville = src.Ville,
                Telephone = src.Telephone,
                Fax = src.Fax,
                Mail = src.Mail,
                DtDebValidite = src.DateDebutValidite,
                DtFinValidite = src.DateFinValidite,
                CdComptabilite = cdCompta,
                NomService = src.NomService,
                IdentifiantChambreBellemex = src.IdentifiantChambreBellemex,
                PrefixeServiceBellemex = src.PrefixeServiceBellemex,
                ServiceBellemex = src.ServiceBellemex
            };
        }
    }
}
