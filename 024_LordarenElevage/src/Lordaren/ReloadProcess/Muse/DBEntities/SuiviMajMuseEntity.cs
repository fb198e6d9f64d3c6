/*
 * Row shape for Muse update tracking, keyed by accounting code and table name, with the last
 * processing date, mode and count.
 */
namespace Lordaren.ReloadProcess.Muse.DBEntities;
public sealed class SuiviMajMuseEntity
{
    public string? CdComptabilite { get; set; }
    public string? TableName { get; set; }
    public DateTime DateDernierTraitement { get; set; }
    public ModeRechargementMuse DernierTraitementType { get; set; }
    public int NbEnrTraites { get; set; }
}
