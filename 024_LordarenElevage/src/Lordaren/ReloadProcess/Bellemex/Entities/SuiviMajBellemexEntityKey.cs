namespace Lordaren.ReloadProcess.Bellemex.Entities
{
    using GallaTor.Domain.Entities;

    /// <summary>
    /// Représente la clé primaire de la table de suivi des maj Bellemex.
    /// </summary>
    public class SuiviMajBellemexEntityKey : IEntityKey
    {
        /// <summary>
        /// Nom de la table (avec alias)
        /// </summary>
        public string TableName { get; set; }
    }
}
