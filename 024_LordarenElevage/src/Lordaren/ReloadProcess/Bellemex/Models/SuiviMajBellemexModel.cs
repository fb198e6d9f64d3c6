/*
 * Tracking row for one source table, holding when it was last processed, in which mode and how
 * many records.
 */
using GallaTor.Domain.Models;

namespace Lordaren.ReloadProcess.Bellemex.Models;
public class SuiviMajBellemexModel : SuiviMajBellemexModelKey, IModel
{
    public DateTimeOffset DtDernierTraitement { get; set; }
    public ModeRechargementBellemex ModeDernierTraitement { get; set; }
    public int NbEnrTraites { get; set; }
}
