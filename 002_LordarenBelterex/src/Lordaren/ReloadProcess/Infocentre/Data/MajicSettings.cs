using GallaTor.Hosting; // Nécessaire pour IApplicationSettings

namespace Lordaren.ReloadProcess.Infocentre.Data;

/// <summary>Paramètres de l'application liés à Majic.</summary>
public class MajicSettings : IApplicationSettings
{
    /// <summary>
    /// Répertoire de destination des dump d'impression Majic, pour la version 6.0 de l'appli Reload.
    /// </summary>
    public string? DumpDirectory { get; set; }

    /// <summary>
    /// Le nombre de tentatives de lecture d'un fichier dump d'impression Majic bloqué par un autre processus.
    /// </summary>
    public int MaxIOExceptionRetries { get; set; }

    /// <summary>
    /// Le temps d'attente entre chaque tentative de lecture d'un fichier dump d'impression Majic bloqué par un autre processus.
    /// </summary>
    public int RetryWaitTime { get; set; }
}
