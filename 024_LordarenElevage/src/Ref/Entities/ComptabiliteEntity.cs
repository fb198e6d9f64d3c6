namespace Lordaren.Elevage.Ref.Entities
{
    using GallaTor.Domain.Entities;
    using Lordaren.Elevage.Ref.StrongIds;
    using System;

    /// <summary>
    /// Représente l'entité pour le référentiel des comptabilités.
    /// </summary>
    public class ComptabiliteEntity : ComptabiliteEntityKey, IEntity, IUpdateTrackingEntity
    {
        /// <summary>
        /// Libelle de la comptabilité.
        /// </summary>
        public string Libelle { get; set; }

        /// <summary>
        /// Groupe de la comptabilité.
        /// </summary>
        public string Groupe { get; set; }

        /// <summary>
        /// Date de début de validité.
        /// </summary>
        public DateOnly DtDebValidite { get; set; }

        /// <summary>
        /// Date de fin de validité.
        /// </summary>
        public DateOnly? DtFinValidite { get; set; }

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
