namespace Lordaren.Elevage.Ref.Entities
{
    using GallaTor.Domain.Entities;

    /// <summary>
    /// Représente la clé primaire du référentiel des paramètres de comptabilité.
    /// </summary>
    public class ComptabiliteParamEntityKey : IEntityKey
    {
        /// <summary>
        /// Id du paramète de comptabilité; 
        /// </summary>
        public int IdParamCompta { get; set; }
    }
}
