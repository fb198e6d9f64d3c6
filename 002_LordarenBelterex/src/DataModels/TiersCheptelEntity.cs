using Lordaren.Core.DataModels;

namespace Lordaren.Belterex.DataModels;

/// <summary>Modèle de données représentant un tiers belterex</summary>
public class TiersCheptelEntity : BaseTiersEntity {
    /// <summary>Adresse courrier du tiers</summary>
    public AdresseCourrierEntity? AdresseCourrier { get; set; }

    /// <summary>Adresse de facturation du tiers</summary>
    public AdresseCourrierEntity? AdresseFacturation { get; set; }
}
