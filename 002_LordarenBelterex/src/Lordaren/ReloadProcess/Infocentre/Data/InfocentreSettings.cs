using GallaTor.Hosting;
using System.Collections.Generic;

namespace Lordaren.ReloadProcess.Infocentre.Data;

/// <summary>Paramètres de connexion à la base de données Infocentre.</summary>
public class InfocentreSettings : IApplicationSettings
{
    /// <summary>Nom du serveur.</summary>
    public string? DataSource { get; set; }
    /// <summary>Numéro de port.</summary>
    public int Port { get; set; }
    /// <summary>Nom de la base de données / base de données.</summary>
    public string? Database { get; set; }
    /// <summary>Encodage des charactères de la connexion.</summary>
    public string? Charset { get; set; }
    /// <summary>Timeout de la connexion.</summary>
    public int LoginTimeOut { get; set; }
    /// <summary>CodePage de la connexion.</summary>
    public int CodePage { get; set; }
    /// <summary>Liste d'identifiants de connexion à la base de données.</summary>
    public List<InfocentreCredentials>? Credentials { get; set; }
}
