namespace Lordaren.Elevage.Ref.Entities
{
    using GallaTor.Domain.Entities;

    /// <summary>
    /// Représente la clé primaire du référentiel des comptabilités.
    /// </summary>
    public class ComptabiliteEntityKey : IEntityKey
    {
        /// <summary>
        /// Code de comptabilité; 
        /// </summary>
        public string IdComptabilite { get; set; }
    }
}
