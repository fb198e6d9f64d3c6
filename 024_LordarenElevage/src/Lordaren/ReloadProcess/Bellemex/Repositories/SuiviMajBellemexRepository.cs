/*
 * Stores one tracking row per source table and reads the latest modification date of the Bellemex
 * tables. GetSqlCommand runs nothing itself: it returns the text of a stored-procedure call built
 * from one entity, for the caller to execute. GetMaxDateLastModifAsync picks a fixed query for
 * each known table name and runs it on the repository's database connection.
 */
using GallaTor.Data;
using GallaTor.Data.Repositories;
using GallaTor.Extensions;
using Lordaren.Core.Data;
using Lordaren.ReloadProcess.Bellemex.Entities;
using Lordaren.ReloadProcess.Bellemex.Models;
using Lordaren.ReloadProcess.Bellemex.StrongIds;

namespace Lordaren.ReloadProcess.Bellemex.Repositories;
/// <summary>
/// Read-write repository over bellemex.SUIVI_MAJ in the Elevage database, holding one tracking row
/// per source table name.
/// </summary>
public class SuiviMajBellemexRepository(IRepositoryServicesAggregate services) : BaseCrudRepository<SuiviMajBellemex, SuiviMajBellemexId, SuiviMajBellemexModel, SuiviMajBellemexModelKey>(services, LordarenDatabases.Elevage, "bellemex.SUIVI_MAJ"), ISuiviMajBellemexRepository {
    public string GetSqlCommand(SuiviMajBellemex suivi, string dateFormat)
    {
        ArgumentNullException.ThrowIfNull(suivi);
        // Appends the zone-offset specifier to the caller's pattern, so the sent date text carries
        // the offset of DateDernierTraitement.
        string dtFormat = dateFormat + "zzzz";

        // Values are written into the text rather than bound. Single quotes in the table name are
        // doubled, so a name like O'X stays inside its literal as O''X, and the mode is sent as
        // its integer value.
        string strSql = $@"EXEC {BuildDbObjectName("bellemex.sp_Sync_SUIVI_MAJ")}
                          @TableName='{suivi.Id.Id?.Replace("'", "''")}', 
                          @DtDernierTraitement='{suivi.DateDernierTraitement.ToString(dtFormat)}', 
                          @ModeDernierTraitement={(int)suivi.ModeDernierTraitement}, 
                          @NbEnrTraites={suivi.NbEnrTraites};";

        return strSql.Flatten();
    }

    /// <summary>
    /// Retourne la plus grande date de modification de la table.
    /// </summary>
    public async Task<DateTime?> GetMaxDateLastModifAsync(SuiviMajBellemexId tableName, CancellationToken cancellationToken)
    {
        // Each table has its own modification column, so a new table needs its own arm here. Any
        // other name throws InvalidOperationException before a query runs.
        string strSql = tableName.Id switch
        {
            "ENTERPRISE" => $@"SELECT MAX(EntUpD) FROM {BuildDbObjectName("bellemex.ENTERPRISE")};",
            "LOCATION" => $@"SELECT MAX(LocUpd) FROM {BuildDbObjectName("bellemex.[LOCATION]")};",
            "LIEUGEOGRAPHIQUE" => $@"SELECT MAX(LgUpD) FROM {BuildDbObjectName("bellemex.LIEUGEOGRAPHIQUE")};",
            "LIENCODEANALYTIQUE" => $@"SELECT MAX(LaUpD) FROM {BuildDbObjectName("bellemex.LIENCODEANALYTIQUE")};",
            "ACTOR" => $@"SELECT MAX(ActUpD) FROM {BuildDbObjectName("bellemex.ACTOR")};",
            "PRODUCT" => $@"SELECT MAX(PrdUpD) FROM {BuildDbObjectName("bellemex.PRODUCT")};",
            "TARIF_PRODUIT" => $@"SELECT MAX(TpUpD) FROM {BuildDbObjectName("bellemex.TARIF_PRODUIT")};",
            "OPPORTUNITY" => $@"SELECT MAX(OppUpd) FROM {BuildDbObjectName("bellemex.OPPORTUNITY")};",
            "BAF" => $@"SELECT MAX(BfUpd) FROM {BuildDbObjectName("bellemex.BAF")};",
            _ => throw new InvalidOperationException($"La table '{tableName}' n'est pas prise en charge par la fonction GetMaxLastModif().")
        };

        return await DB.ExecuteScalarAsync<DateTime>(strSql, cancellationToken: cancellationToken);
    }
}
