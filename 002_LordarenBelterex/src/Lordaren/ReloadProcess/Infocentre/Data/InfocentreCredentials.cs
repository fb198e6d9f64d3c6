using GallaTor.Logging; // Nécessaire pour l'attribut [HideInLog]

namespace Lordaren.ReloadProcess.Infocentre.Data;

/// <summary>Identifiants de connexion à la base de données Infocentre.</summary>
public class InfocentreCredentials
{
    /// <summary>Nom de la connexion.</summary>
    public string? Name { get; set; }

    /// <summary>Nom d'utilisateur.</summary>
    [HideInLog]
    public string? Uid { get; set; }

    /// <summary>Mot de passe.</summary>
    [HideInLog]
    public string? Pwd { get; set; }
}
