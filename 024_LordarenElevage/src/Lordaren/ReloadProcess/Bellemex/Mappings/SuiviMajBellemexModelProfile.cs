/*
 * Maps tracking entities back to models only, and the forward direction throws
 * NotSupportedException. The model copies the processing date, mode and record count, and takes
 * its TableName from the entity's id, using an empty string when that id is null.
 */
using Lordaren.ReloadProcess.Bellemex.Entities;
using Lordaren.ReloadProcess.Bellemex.Models;
using GallaTor.Mapping;

namespace Lordaren.ReloadProcess.Bellemex.Mappings;
public sealed class SuiviMajBellemexModelProfile : MappingProfile<SuiviMajBellemexModel, SuiviMajBellemex>
{
    public SuiviMajBellemexModelProfile()
        : base(ProfileMode.Reverse)
    {
    }

    protected override SuiviMajBellemex InternalMap(SuiviMajBellemexModel src)
    {
        throw new NotSupportedException();
    }

    protected override SuiviMajBellemexModel InternalMapBack(SuiviMajBellemex src)
    {
        string tableName = string.Empty;

        if (src.Id is not null) {
            tableName = src.Id.Id;
        }

        return new SuiviMajBellemexModel {
            TableName = tableName,
            DtDernierTraitement = src.DateDernierTraitement,
            ModeDernierTraitement = src.ModeDernierTraitement,
            NbEnrTraites = src.NbEnrTraites,
        };
    }
}
