namespace Lordaren.ReloadProcess.Muse;

/// <summary>
/// Modes de rechargement de la base MUSE.
/// </summary>
public enum ModeRechargementMuse
{
    /// <summary>
    /// Non défini.
    /// </summary>
    NonDefini,

    /// <summary>
    /// Rechargement complet.
    /// </summary>
    Complet,

    /// <summary>
    /// Rechargement différentiel.
    /// </summary>
    Differentiel
}
