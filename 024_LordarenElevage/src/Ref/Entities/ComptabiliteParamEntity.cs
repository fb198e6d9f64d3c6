namespace Lordaren.Elevage.Ref.Entities
{
    using GallaTor.Domain.Entities;
    using Lordaren.Elevage.Ref.StrongIds;
    using System;

    /// <summary>
    /// Représente l'entité pour le referentiel des parmamètres de comptabilité KTC.
    /// </summary>
    public class ComptabiliteParamEntity : ComptabiliteParamEntityKey, IEntity, IUpdateTrackingEntity
    {
        /// <summary>
        /// Code comptabilité.
        /// </summary>
        public string CdComptabilite { get; set; }

        /// <summary>
        /// code du paramètre pour la comptabilité.
        /// </summary>
        public string CdParamatre { get; set; }

        /// <summary>
        /// Valeur du paramètre de comptabilité.
        /// </summary>
        public string Valeur { get; set; }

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
