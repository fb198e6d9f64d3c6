namespace Lordaren.Elevage.Ref.Entities
{
    using GallaTor.Domain.Entities;

    /// <summary>
    /// Représente la clé primaire de la synchronisation des comptabilités.
    /// </summary>
    public class ComptabiliteSyncEntityKey : IEntityKey
    {
        /// <summary>
        /// Code de comptabilité; 
        /// </summary>
        public string CdComptabilite { get; set; }

        /// <summary>
        /// Code du logiciel;
        /// </summary>
        public string CdLogiciel { get; set; }
    }
}
