/*
 * Converts between the tracking key model and its strong id in both directions, carrying only the
 * table name: TableName becomes the id's value, and that value becomes TableName again.
 */
using Lordaren.ReloadProcess.Bellemex.Models;
using Lordaren.ReloadProcess.Bellemex.StrongIds;
using GallaTor.Mapping;

namespace Lordaren.ReloadProcess.Bellemex.Mappings;
public sealed class SuiviMajBellemexKeyProfile : MappingProfile<SuiviMajBellemexModelKey, SuiviMajBellemexId>
{
    public SuiviMajBellemexKeyProfile()
        : base(ProfileMode.Bidirectional)
    {
    }

    protected override SuiviMajBellemexId InternalMap(SuiviMajBellemexModelKey src)
    {
        return new SuiviMajBellemexId(src.TableName);
    }

    protected override SuiviMajBellemexModelKey InternalMapBack(SuiviMajBellemexId src)
    {
        return new SuiviMajBellemexModelKey { TableName = src.Id };
    }
}
