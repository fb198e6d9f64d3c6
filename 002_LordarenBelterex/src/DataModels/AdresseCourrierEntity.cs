using System;
using GallaTor.Domain.Entities;

namespace Lordaren.Belterex.DataModels;

/// <summary>Modèle de données pour <see cref="IEntity"/> représentant une adresse courrier de tiers belterex</summary>
public class AdresseCourrierEntity : PaysCheptelEntityKey, IEntity {

    /// <summary>Champ <c>civil</c></summary>
    public string? Civil { get; set; }

    /// <summary>Champ <c>nom</c></summary>
    public string? Nom { get; set; }

    /// <summary>Champ <c>tel1</c></summary>
    public string? Tel1 { get; set; }

    /// <summary>Champ <c>tel2</c></summary>
    public string? Tel2 { get; set; }

    /// <summary>Champ <c>fax</c></summary>
    public string? Fax { get; set; }

    /// <summary>Champ <c>adresse</c></summary>
    public string? Adresse { get; set; }

    /// <summary>Champ <c>adresse2</c></summary>
    public string? Adresse2 { get; set; }

    /// <summary>Champ <c>cpostal</c></summary>
    public string? CPostal { get; set; }

    /// <summary>Champ <c>commune</c></summary>
    public string? Commune { get; set; }

    /// <summary>Champ <c>tdfin</c></summary>
    public DateTime TDFin { get; set; }

    /// <summary>Champ <c>depart</c></summary>
    public required string Departement { get; set; }

    /// <summary>Champ <c>adrspec</c></summary>
    public bool AdrSpec { get; set; }
}
