namespace Lordaren.Elevage.Ref.Entities
{
    using GallaTor.Domain.Entities;
    using Lordaren.Elevage.Ref.StrongIds;
    using System;

    /// <summary>
    /// Représente l'entité pour le referentiel des organismes.
    /// </summary>
    public class OrganismeEntity : OrganismeEntityKey, IEntity, IUpdateTrackingEntity
    {
        /// <summary>
        /// Libellé court de l'organisme.
        /// </summary>
        public string LibelleCourt { get; set; }

        /// <summary>
        /// Libellé long de l'organisme.
        /// </summary>
        public string LibelleLong { get; set; }

        /// <summary>
        /// Indique si l'organisme est externe.
        /// </summary>
        public bool EstExterne { get; set; }

        /// <summary>
        /// Dénomination (SAP).
        /// </summary>
        public string Denomination { get; set; }

        /// <summary>
        /// Première ligne d'adresse.
        /// </summary>
        public string Adresse1 { get; set; }

        /// <summary>
        /// Seconde ligne d'adresse.
        /// </summary>
        public string Adresse2 { get; set; }

        /// <summary>
        /// Code postal.
        /// </summary>
        public string CPostal { get; set; }

        /// <summary>
        /// Ville.
        /// </summary>
        public string Ville { get; set; }

        /// <summary>
        /// Téléphone.
        /// </summary>
        public string Telephone { get; set; }

        /// <summary>
        /// Fax.
        /// </summary>
        public string Fax { get; set; }

        /// <summary>
        /// Mail.
        /// </summary>
        public string Mail { get; set; }

        /// <summary>
        /// Date de début de validité.
        /// </summary>
        public DateOnly DtDebValidite { get; set; }

        /// <summary>
        /// Date de fin de validité.
        /// </summary>
        public DateOnly? DtFinValidite { get; set; }

        /// <summary>
        /// Code comptabilité auquel l'organisme appartient.
        /// </summary>
        public string? CdComptabilite { get; set; }

        /// <summary>
        /// Nom du service de l'organisme dans chambre.
        /// </summary>
        public string? NomService { get; set; }

        /// <summary>
        /// Code Identifiant Chambre Des Organisme Bellemex.
        /// </summary>
        public string? IdentifiantChambreBellemex { get; set; }

        /// <summary>
        /// Identifiant du service dans Bellemex.
        /// </summary>
        public string? PrefixeServiceBellemex { get; set; }

        /// <summary>
        /// Nom du service Bellemex.
        /// </summary>
        public string? ServiceBellemex { get; set; }

        /// <summary>
        /// Utilisateur effectuant la mise à jour de l'enregistrement.
        /// </summary>
        public int UMaj { get; set; }

        /// <summary>
        /// Date de mise à jour de l'enregistrement.
        /// </summary>
        public DateTime DMaj { get; set; }

        /// <summary>
        /// Utilisateur de création de l'enregistrement.
        /// </summary>
        public int UCre { get; set; }

        /// <summary>
        /// Date de création de l'enregistrement.
        /// </summary>
        public DateTime DCre { get; set; }
    }
}
