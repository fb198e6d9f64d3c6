namespace Lordaren.Elevage.Ref.Entities
{
    using GallaTor.Domain.Entities;
    using Lordaren.Elevage.Ref.StrongIds;
    using System;

    /// <summary>
    /// Représente l'entité pour la synchronisation des comptabilités.
    /// </summary>
    public class ComptabiliteSyncEntity : ComptabiliteSyncEntityKey, IEntity, IUpdateTrackingEntity
    {
        /// <summary>
        /// Date de dernière synchronisation avec le logiciel.
        /// </summary>
        public DateTime DtLastSync { get; set; }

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
