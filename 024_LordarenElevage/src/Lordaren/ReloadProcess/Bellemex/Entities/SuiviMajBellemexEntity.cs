namespace Lordaren.ReloadProcess.Bellemex.Entities
{
    using GallaTor.Domain.Entities;
    using System;

    /// <summary>
    /// Représente l'entité pour la table de suivi des maj Bellemex.
    /// </summary>
    public class SuiviMajBellemexEntity : SuiviMajBellemexEntityKey, IEntity
    {
        /// <summary>
        /// Date du dernier traitement OK pour cette table.
        /// </summary>
        public DateTimeOffset DtDernierTraitement { get; set; }

        /// <summary>
        /// Mode de reload utilisé pour le dernier traitement.
        /// </summary>
        public ModeRechargementBellemex ModeDernierTraitement { get; set; }

        /// <summary>
        /// Nombre d'enregistrements traités lors du dernier traitement.
        /// </summary>
        public int NbEnrTraites { get; set; }
    }
}
