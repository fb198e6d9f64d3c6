namespace Lordaren.Elevage.Ref.Entities
{
    using GallaTor.Domain.Entities;

    /// <summary>
    /// Représente la clé primaire du référentiel des organismes.
    /// </summary>
    public class OrganismeEntityKey : IEntityKey
    {
        /// <summary>
        /// Identifiant de l'organisme; 
        /// </summary>
        public string IdOrganisme { get; set; }
    }
}
