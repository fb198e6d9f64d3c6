/*
 * Builds the SQL that reads the bellemex.ADRESSE rows belonging to one parent record, filtered by
 * the parent's table type and by address type.
 */
using GallaTor.Data.Repositories;
using GallaTor.Extensions;
using Lordaren.Core.Data;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.Models;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Repositories;
public class AdresseBellemexRepository(IRepositoryServicesAggregate services) : BaseSelectOnlyRepository<AdresseBellemex, AdresseBellemexId, AdresseModel, AdresseModelKey>(services, LordarenDatabases.Elevage, "bellemex.ADRESSE"), IAdresseBellemexRepository{
    /// <summary>
    /// The parent id stays a named parameter to bind at execution, while both enums are written
    /// into the text as integers, so a type with value 3 gives TypeTable=3.
    /// </summary>
    public string BuildSqlById(string parentIdParamName, BellemexTableType typeTable, BellemexAdresseType typeAdresse)
    {
        string strSql = $@"SELECT * FROM {SqlTableName}
                     WHERE ((OctParentId=@{parentIdParamName}) 
                        AND (TypeTable={(int)typeTable}) 
                        AND (TypeAdresse={(int)typeAdresse}));";

        return strSql.Flatten();
    }
}
