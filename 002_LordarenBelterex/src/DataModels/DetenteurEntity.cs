using GallaTor.Domain.Entities;

namespace Lordaren.Belterex.DataModels;

/// <summary>Modèle de données représentant un détenteur belterex</summary>
public class DetenteurEntity : PaysDetenteurEntityKey, IEntity {

    /// <summary>Champ <c>civil</c></summary>
    public string? Civil { get; set; }

    /// <summary>Champ <c>nom</c></summary>
    public required string Nom { get; set; }

    /// <summary>Champ <c>adresse</c></summary>
    public string? Adresse { get; set; }

    /// <summary>Champ <c>adresse2</c></summary>
    public string? Adresse2 { get; set; }

    /// <summary>Champ <c>cpostal</c></summary>
    public required string CPostal { get; set; }

    /// <summary>Champ <c>commune</c></summary>
    public required string Commune { get; set; }

    /// <summary>Champ <c>tel1</c></summary>
    public string? Tel1 { get; set; }

    /// <summary>Champ <c>tel2</c></summary>
    public string? Tel2 { get; set; }

    /// <summary>Champ <c>fax</c></summary>
    public string? Fax { get; set; }

    /// <summary>Champ <c>courriel</c></summary>
    public string? Courriel { get; set; }

    /// <summary>Champ <c>siren</c></summary>
    public string? Siren { get; set; }

    /// <summary>Champ <c>numagrin</c></summary>
    public string? Numagrin { get; set; }
}
