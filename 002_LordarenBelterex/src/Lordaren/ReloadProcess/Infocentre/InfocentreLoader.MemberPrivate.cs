/*
 * Holds the shared state and the transactional read path of the infocentre loader. For each source
 * instruction, a mapping from the reader's schema columns to procedure parameters is built once
 * into _params. Every row read is then passed as named parameters to the table's loading stored
 * procedure, inside the worker's transaction. GetInfocentreSettings builds the Sybase connection
 * settings for one named credential set. The mapping has to be rebuilt for each instruction, and
 * MajInstructionSqlAsync makes sure of this by clearing _params before every read.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;

using GallaTor.Data;
using GallaTor.Data.Common;
using GallaTor.Data.Sybase;
using GallaTor.Extensions;

using Lordaren.Core.Data;
using Lordaren.InfraElevage.MajIC;
using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.Repositories;
using Lordaren.InfraElevage.MajIC.StrongIds;
using Lordaren.ReloadProcess.Infocentre.Data;

using Dapper;

using Microsoft.Extensions.Logging;

namespace Lordaren.ReloadProcess.Infocentre;

public sealed partial class InfocentreLoader
{
    #region Membres privées

    private readonly IServiceProvider _serviceProvider;
    private readonly InfocentreSettings _icSettings;
    private readonly MajicSettings _majicSettings;
    private readonly Microsoft.Extensions.Logging.ILogger _logger;
    private readonly IDbStore _dbStore;
    /// <summary>
    /// Column-to-parameter mapping of the instruction being read, indexed by source column ordinal.
    /// Null means it is not built yet; it is reset to null before each instruction and after any
    /// mapping error.
    /// </summary>
    private SqlParamDef[]? _params;
    /// <summary>
    /// SQL text to run once the element has been committed or its dump file replayed.
    /// MajElementAsync refills it for each element and MajTableAsync adds one index rebuild per
    /// table.
    /// </summary>
    private List<string> _elementAfterCommitActions;
    /// <summary>
    /// Every database whose name was formatted while this instance lived, with its physical name.
    /// Nothing removes entries, and the keys drive the final shrink in BeginTraitementAsync.
    /// </summary>
    private readonly Dictionary<DBId, string> _affectedDatabases;

    /// <summary>
    /// Maximum dump-file size in GiB; 6 gives a limit of 6 * 1024^3 = 6,442,450,944 bytes.
    /// </summary>
    private const int FILEMAXSIZE = 6;
    /// <summary>
    /// Used as the row interval for progress logs, as the flush interval of the dump writer, and as
    /// the number of lines per chunk when a dump file is replayed.
    /// </summary>
    private const int NBENRPARLOT = 1000;
    #endregion

    #region Enums

    /// <summary>
    /// ParProgramme marks a run started from a programme, after which a successful element is
    /// removed from programme NX. Manuel marks a run over an explicit id list, which leaves NX
    /// untouched.
    /// </summary>
    private enum ModeSelection
    {
        ParProgramme,
        Manuel
    }
    /// <summary>
    /// Selects which majic statistics table GetUpdateStatSql updates.
    /// </summary>
    private enum TypeTableStats
    {
        Element,
        Table,
        Instruction
    }

    #endregion

    #region Structures

    /// <summary>
    /// One procedure parameter derived from a source column. Type decides how
    /// ModeLot_ReadInfocentre formats the value, and Longueur is set only for strings, taken from
    /// ColumnSize.
    /// </summary>
    private struct SqlParamDef
    {
        public string NomChamp;
        public SqlDbType Type;
        public int Longueur;
    }

    #endregion

    #region Exec infocentre task

    /// <summary>
    /// Copies the shared connection fields from the infocentre settings, then adds the user id and
    /// password of the credential set whose Name matches exactly. An empty name throws
    /// ArgumentException and an unknown one throws InvalidOperationException.
    /// </summary>
    private SybaseDBSettings GetInfocentreSettings(string name)
    {
        if (string.IsNullOrEmpty(name))
        {
            throw new ArgumentException("« name » ne peut pas être vide ou avoir la valeur Null.", nameof(name));
        }

        SybaseDBSettings curSettings = new()
        {
            DataSource = _icSettings.DataSource,
            Port = _icSettings.Port,
            Database = _icSettings.Database,
            Charset = _icSettings.Charset,
            LoginTimeOut = _icSettings.LoginTimeOut,
            CodePage = _icSettings.CodePage
        };

        // When several credential sets share a name, the first one wins.
        var curCredentials = _icSettings.Credentials.Where(c => c.Name == name).FirstOrDefault()
            ?? throw new InvalidOperationException($"Les identifiants de connexion à l'infocentre de l'BELTEREX nommés '{name}' ne sont pas définis.");
        curSettings.Uid = curCredentials.Uid;
        curSettings.Pwd = curCredentials.Pwd;

        return curSettings;
    }

    /// <summary>
    /// Loads every row of reader by calling the table's loading procedure once per row inside
    /// dbSql's transaction, with a 60-second timeout per call, and returns the row count. The
    /// mapping is built first when _params is null, and the reader is closed after the last row.
    /// </summary>
    private IcResult ModeTrans_ReadInfocentre(DapperDBWorker dbSql, IDataReader reader, Table curTbl, Instruction curInstr)
    {
        #region Vérifier si nécessaire Initialisation

        int iNbEnrTotalTbl = 0;

        if (_params == null && !ModeTrans_InitNewReadInfocentre(reader, curTbl, curInstr))
        {
            return IcResult.Failure;
        }

        #endregion

        // The procedure is qualified with the bracketed local database, for example [Base].proc.
        string dbName = GetFormattedDatabaseName(new DBId(DatabaseTypeEnum.SqlServer, curTbl.BDLocale));
        var sProcChargement = dbName + "." + curTbl.ProcedureChargement;

        while (reader.Read())
        {
            #region PARAMÉTRAGE ET EXECUTION : Traitement procedure stockée INFOCENTRE "chargement"

            dynamic sqlParams = new System.Dynamic.ExpandoObject();
            CommandDefinition sqlCmdChgmtPdi;

            // Column i's value is bound to the parameter named after column i, so the procedure's
            // parameters must carry the source column names. DBNull is passed as null, and a
            // repeated column name makes the dictionary Add throw ArgumentException.
            for (int i = 0, loopTo = reader.FieldCount - 1; i <= loopTo; i++)
            {
                object fieldObject = reader.GetValue(i);

                if (fieldObject is DBNull)
                {
                    ((IDictionary<string, object>)sqlParams).Add(_params![i].NomChamp, null);
                }
                else
                {
                    ((IDictionary<string, object>)sqlParams).Add(_params![i].NomChamp, reader.GetValue(i));
                }
            }

            // audit 24042022 ajout departement
            if (curInstr.AvecDepartement)
            {
                ((IDictionary<string, object>)sqlParams).Add("Departement", curInstr.Departement.Trim());
            }

            sqlCmdChgmtPdi = new CommandDefinition(sProcChargement, parameters: sqlParams, commandTimeout: 60, commandType: CommandType.StoredProcedure, transaction: dbSql.Transaction);

            dbSql.Execute(sqlCmdChgmtPdi);

            iNbEnrTotalTbl += 1;

            // Progress is logged at 1000, 2000 and every further multiple of NBENRPARLOT rows.
            if (iNbEnrTotalTbl % NBENRPARLOT == 0)
            {
                _logger.LogInformation("{totalEnr} enregistrements chargées et traités", iNbEnrTotalTbl);
            }

            #endregion
        }

        reader.Close();

        return new IcResult(true, iNbEnrTotalTbl);
    }

    /// <summary>
    /// Returns false and logs an error, without building anything, when the table or the
    /// instruction is null. Otherwise it builds the mapping and reports whether it exists.
    /// </summary>
    private bool ModeTrans_InitNewReadInfocentre(IDataReader reader, Table curTbl, Instruction curInstr)
    {
        if (curTbl is null)
        {
            _logger.LogError("La table courante '_CurrentTbl' n'est pas définie !");
            return false;
        }
        if (curInstr is null)
        {
            _logger.LogError("L'instruction courante '_CurrentInstr' n'est pas définie !");
            return false;
        }

        string dbName = GetFormattedDatabaseName(new DBId(DatabaseTypeEnum.SqlServer, curTbl.BDLocale));
        var sProcChargement = dbName + "." + curTbl.ProcedureChargement;

        // ModeTrans_CreateMapping leaves _params null on any mapping error, and that null is how
        // failure is detected here.
        ModeTrans_CreateMapping(reader, curInstr);

        if (_params == null)
            return false;

        _logger.LogInformation("Initialisation des variables de chargement -> Procédure stockée de chargement utilisée : {ProcedureChargement}", sProcChargement);
        _logger.LogInformation("Début du chargement des données");

        return true;
    }

    /// <summary>
    /// Builds _params from the reader's schema table, where each row describes one source column.
    /// The column's .NET DataType name is mapped to a SqlDbType and the entry is stored at the
    /// column's ordinal. An unknown type is logged and skipped, but the error flag then discards
    /// the whole mapping, so for instance a table with an Int64 column cannot be loaded.
    /// </summary>
    private void ModeTrans_CreateMapping(IDataReader reader, Instruction curInstr)
    {
        //Records inserted or updated
        _params = null;
        var hasTypeError = false;

        System.Data.DataTable? schemaTbl;
        try
        {
            schemaTbl = reader.GetSchemaTable();
        }
        catch (DbException ex)
        {
            _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
            hasTypeError = true;
            // A failed schema read skips the mapping loop and goes straight to the error handling
            // below.
            goto Label_Failure;
        }

        if (schemaTbl == null)
        {
            _logger.LogError("ERREUR DE MAPPING - <schemaTbl> non défini !");
            hasTypeError = true;
        }
        else
        {
            _logger.LogInformation("Mappage des données avec la procédure stockée utilisée");
            
            if (curInstr.AvecDepartement)
            {
                // With AvecDepartement, one extra slot is reserved after the source columns. It
                // keeps its default value, and the row loop never reaches it because that loop
                // stops at FieldCount - 1.
                Array.Resize(ref _params, schemaTbl.Rows.Count + 1);
            }
            else
            {
                Array.Resize(ref _params, schemaTbl.Rows.Count);
            }

            _logger.LogDebug("{Count} colonnes dans la table source.", schemaTbl.Rows.Count);

            foreach (DataRow colValues in schemaTbl.Rows)
            {
                SqlDbType curSqlType;
                int curLong = 0;
                SqlParamDef param;

                // The schema's DataType value is a Type, so its text is the full .NET type name,
                // such as System.String.
                switch (colValues["DataType"].ToString())
                {
                    case "System.String":
                        curSqlType = SqlDbType.VarChar;
                        // Strings keep the column size as Longueur; other types leave it at 0.
                        curLong = (int)colValues["ColumnSize"]!;
                        break;
                    case "System.Int32":
                        curSqlType = SqlDbType.Int;
                        break;
                    case "System.Int16":
                        curSqlType = SqlDbType.SmallInt;
                        break;
                    case "System.Decimal":
                        curSqlType = SqlDbType.Decimal;
                        break;
                    case "System.DateTime":
                        curSqlType = SqlDbType.DateTime;
                        break;
                    case "System.Boolean":
                        curSqlType = SqlDbType.Bit;
                        break;
                    default:
                        _logger.LogError("{ColumnName} : {DataType}({ColumnSize}) --> TYPE DE MAPPAGE NON RECONNU !", colValues["ColumnName"].ToString(), colValues["DataType"].ToString(), colValues["ColumnSize"].ToString());
                        hasTypeError = true;
                        continue;
                }

                param = new()
                {
                    NomChamp = colValues["ColumnName"].ToString(),
                    Type = curSqlType,
                    Longueur = curLong
                };
                // Entries are placed by ColumnOrdinal, so _params[i] matches reader column i
                // whatever the order of the schema rows.
                _params.SetValue(param, (int)colValues["ColumnOrdinal"]!);

                _logger.LogDebug("{ColumnName} : {DataType}({ColumnSize}) --> {typSQL}({iLongueur})", colValues["ColumnName"].ToString(), colValues["DataType"].ToString(), colValues["ColumnSize"].ToString(), Enum.GetName(typeof(SqlDbType), curSqlType), curLong);
            }
        }

    // A failed schema read, a missing schema and an unmapped type all arrive here with the error
    // flag set. _params is then cleared so that callers see the failure.
    Label_Failure:

        if (hasTypeError)
        {
            _logger.LogError("ERREUR DE MAPPAGE - Arrêt du traitement de la table !");
            _params = null;
            return;
        }

        // audit 24042022 ajout departement
        if (curInstr.AvecDepartement)
        {
            _logger.LogDebug("AJOUT SPECIAL --> Departement : Varchar(2)");
        }

        _logger.LogInformation("MAPPAGE TERMINE !");
    }

    #endregion
}
