/*
 * Key of a tracking row, which is the source table name alone.
 */
using GallaTor.Domain.Models;

namespace Lordaren.ReloadProcess.Bellemex.Models;
public class SuiviMajBellemexModelKey : IModelKey
{
    public string TableName { get; set; } = null!;
}
