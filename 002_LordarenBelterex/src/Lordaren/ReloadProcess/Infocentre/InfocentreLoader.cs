/*
 * Reloads local SQL Server tables from remote infocentre queries, walking elements, their tables
 * and each table's SQL instructions. A run starts from a programme or from a list of element ids,
 * and each element runs in one of two modes. In transactional mode every step runs at once inside
 * one transaction that is committed at the end. In batch mode every step is written as SQL text to
 * a dump file, which is replayed in chunks after all tables. Start and end procedures, purges,
 * index rebuilds and statistics updates surround the loads at each level, and every database named
 * during the run is shrunk at the end.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Diagnostics;
using System.IO;
using System.IO.Abstractions;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

using Dapper;

using GallaTor.Data;
using GallaTor.Data.Common;
using GallaTor.Data.SqlServer;
using GallaTor.Data.Sybase;
using GallaTor.Domain.Authorization.StrongIds;
using GallaTor.Extensions;

using Lordaren.Core.Data;
using Lordaren.InfraElevage.MajIC;
using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.Repositories;
using Lordaren.InfraElevage.MajIC.StrongIds;
using Lordaren.ReloadProcess.Infocentre.Data;

using Microsoft.Data.SqlClient;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Logging;
using Microsoft.Extensions.Options;

namespace Lordaren.ReloadProcess.Infocentre;

public sealed partial class InfocentreLoader : IDisposable
{
    #region Constructeur

    /// <summary>
    /// Resolves both settings objects, the database store and the file system from the container.
    /// It throws InvalidOperationException when either options value is null. The affected-database
    /// map starts empty and only grows across runs of this instance.
    /// </summary>
    public InfocentreLoader(IServiceProvider serviceProvider, ILogger logger)
    {
        ArgumentNullException.ThrowIfNull(serviceProvider);

        _serviceProvider = serviceProvider;
        _logger = logger;

        // GET SETTINGS
        var curIcSettings = serviceProvider.GetRequiredService<IOptions<InfocentreSettings>>();
        if (curIcSettings.Value is null)
            throw new InvalidOperationException("Les paramètres de connexion à l'infocentre ne sont pas définis ou n'ont pu être chargés correctement.");
        _icSettings = curIcSettings.Value;

        var curMajicSettings = serviceProvider.GetRequiredService<IOptions<MajicSettings>>();
        if (curMajicSettings.Value is null)
            throw new InvalidOperationException("Les paramètres de traitement du rechargement de l'infocentre ne sont pas définis ou n'ont pu être chargés correctement.");
        _majicSettings = curMajicSettings.Value;

        _dbStore = serviceProvider.GetRequiredService<IDbStore>();

        _fileSystem = serviceProvider.GetRequiredService<IFileSystem>();

        _affectedDatabases = [];
    }

    #endregion
    #region Exécution de la mise à jour

    /// <summary>
    /// Loads the programme and its elements, adds the elements of programme "NX" that are not
    /// already present, and runs them all in programme mode. Returns null when the programme cannot
    /// be loaded.
    /// </summary>
    public async Task<BilanTraitement?> TraitementMajAsync(ProgrammeId programmeId, UserId userId, CancellationToken cancellationToken)
    {
        ArgumentNullException.ThrowIfNull(programmeId);
        ArgumentNullException.ThrowIfNull(userId);

        var progRepo = _serviceProvider.GetRequiredService<IProgrammesRepository>();
        var prog = await progRepo.GetByIdAsync(programmeId, cancellationToken);

        if (prog is null)
        {
            _logger.LogError("Le programme {PId} à utiliser pour la mise à jour n'a pas pû être chargé !", programmeId.PId);
            return null;
        }

        BilanTraitement bilan = new(prog);
       
        var progElementRepo = _serviceProvider.GetRequiredService<IProgElementsRepository>();

        // Récupération de la liste des éléments à traiter
        var elements = await progElementRepo.GetAllByProgrammeAsync(prog.Id, cancellationToken);
        // An empty programme returns its summary before the NX elements are read, so NX elements
        // are never processed on their own.
        if (elements.Count == 0)
        {
            _logger.LogWarning("Aucun élément n'a été sélectionné."); ;
            return bilan;
        }

        // On convertit ces éléments en un dictionnaire afin de gérer la non duplication des éléments
        Dictionary<ElementId, Element> dicElements = [];
        // Add throws ArgumentException if the programme list repeats an id. The NX merge below
        // uses TryAdd, so an element found in both lists is kept once, from the programme list.
        foreach (var element in elements)
        {
            dicElements.Add(element.Id, element);
        }

        // On ajouter les éléments du programme NX (éléments normaux à traiter même lorsqu'ils ne sont pas
        // inclus dans le programme classique (niveau consolidation))
        var nxElements = await progElementRepo.GetAllByProgrammeAsync(new("NX"), cancellationToken);
        if (nxElements.Count > 0)
        {
            foreach (var element in nxElements)
                dicElements.TryAdd(element.Id, element);
        }

        // Lancement du traitement...
        _logger.LogInformation("Lancement de la mise à jour : Programme = {programme})", prog.Id.PId + " (" + prog.Description + ")");

        // The merged dictionary's values become the element list handed to the common processing
        // loop.
        return await BeginTraitementAsync(ModeSelection.ParProgramme, dicElements.Values, userId, bilan, cancellationToken);
    }

    /// <summary>
    /// Manual mode resolves each id in order and returns null at the first unknown one, before any
    /// element is processed. Repeated ids are not merged, so an element listed twice is reloaded
    /// twice.
    /// </summary>
    public async Task<BilanTraitement?> TraitementMajAsync(IEnumerable<ElementId> elements, UserId userId, CancellationToken cancellationToken)
    {
        ArgumentNullException.ThrowIfNull(elements);
        ArgumentNullException.ThrowIfNull(userId);

        if (!elements.Any())
        {
            _logger.LogError("Aucun élement n'est défini pour ce traitement.");
            return null;
        }

        var elemRepo = _serviceProvider.GetRequiredService<IElementsRepository>();

        List<Element> liElements = [];
        foreach (var id in elements)
        {
            var elem = await elemRepo.GetByIdAsync(id, cancellationToken);
            if (elem is null)
            {
                _logger.LogError("L'élement '{EId}' n'existe pas ce qui empêche la poursuite du traitement.", id.EId);
                return null;
            }
            liElements.Add(elem);
        }

        // The summary is built from the requested ids, and BeginTraitementAsync then fills it with
        // one result per element.
        BilanTraitement curBilan = new(elements);
        curBilan = await BeginTraitementAsync(ModeSelection.Manuel, liElements, userId, curBilan, cancellationToken);
        return curBilan;

    }

    /// <summary>
    /// Runs the elements one after another, each isolated from the rest. An exception from
    /// MajElementAsync is logged and replaced by a fresh ElementTraite for that element, and the
    /// loop goes on with the next one. Afterwards each database recorded in _affectedDatabases is
    /// shrunk, and the summary is closed with the current time.
    /// </summary>
    private async Task<BilanTraitement?> BeginTraitementAsync(ModeSelection mode, IEnumerable<Element> elements, UserId userId, BilanTraitement bilan,
        CancellationToken cancellationToken)
    {
        // Initialisations
        _logger.LogInformation("DEBUT : TRAITEMENT DE CHARGEMENT");

        _logger.LogInformation("{Count} éléments(s) sélectionné(s)", elements.Count());

        var progElementRepo = _serviceProvider.GetRequiredService<IProgElementsRepository>();
        var nxProgId = new ProgrammeId("NX");

        foreach (var elem in elements)
        {
            ElementTraite resElemTraitement;
            try
            {
                // The pushed property prefixes every log line written while this element runs.
                // Disposing it at the end of the try block restores the previous prefix.
                using var context = Serilog.Context.LogContext.PushProperty("Entete1", $"[Elt={elem.Id.EId} : {elem.TitreElement}] ");

                resElemTraitement = await MajElementAsync(elem, userId, cancellationToken);
            }
            catch (Exception ex)
            {
                _logger.LogError(ex, "Une exception s'est produite dans le traitement de l'élément '{Eid}' : {Message}", elem.Id.EId, ex.Message);
                resElemTraitement = new ElementTraite(elem);
            }
            // The result is recorded whether the element succeeded, failed or threw.
            bilan.Elements.Add(resElemTraitement);
            
            // Quand la mise à jour s'est déroulée normalement dans le cadre d'un programme,
            // l'élément est retiré du programme NX
            if (resElemTraitement.FinOk && mode == ModeSelection.ParProgramme)
            {
                // Only a successful element in programme mode is removed from programme NX. After
                // a failure, or in manual mode, it stays there and is merged into the next
                // programme run.
                var progElemId = new ProgElementId(nxProgId, resElemTraitement.Id);
                bool res = await progElementRepo.DeleteAsync(progElemId, cancellationToken);
            }
        }


        // On lance les utilitaires de base de données pour chaque base affectées pendant le tratitement
        if (_affectedDatabases.Count > 0)
        {
            _logger.LogInformation("OPERATION DE MAINTENANCE DES BASES DE DONNEES AFFECTES");
        }
        // Shrinking happens after all elements, with one worker per database and a 3600-second
        // timeout. A database is included whether or not its element succeeded, because
        // GetFormattedDatabaseName records it as soon as its name is formatted.
        foreach (var curDbUid in _affectedDatabases.Keys)
        {
            using var worker = _dbStore.NewWorker<SqlServerDapperWorker>(curDbUid);
            var curDbName = _affectedDatabases[curDbUid];
            _logger.LogInformation("Lancement de la maintenance de la base de données {dbName}.", curDbName);
            // The name stored in _affectedDatabases is the plain name, so it goes into the command
            // text without brackets.
            var curSqlCmd = new CommandDefinition("DBCC SHRINKDATABASE (" + curDbName + ");", null, null, 3600, null, CommandFlags.Buffered);
            worker.Execute(curSqlCmd);
        }
        if (_affectedDatabases.Count > 0)
        {
            _logger.LogInformation("FIN D'OPERATION DE MAINTENANCE DES BASES DE DONNEES AFFECTES");
        }

        // Fin du traitement
        bilan.FinTraitement(DateTime.Now);

        _logger.LogInformation("FIN : TRAITEMENT DE CHARGEMENT");

        _logger.LogInformation("{MessageFinTraitement}", bilan.MessageFinTraitement);

        return bilan;
    }

    #endregion
    #region Traitement : une élément

    /// <summary>
    /// Processes one element in a fixed order: open the transaction or the dump file, run the
    /// element's start procedure, reload each table through MajTableAsync, and run the end
    /// procedure. It then commits or replays the file, runs the queued index rebuilds and writes
    /// the element statistics. Any failing step jumps to Label_Failure, which rolls back or frees
    /// the dump file and returns the result without marking it successful.
    /// </summary>
    private async Task<ElementTraite> MajElementAsync(Element elem, UserId userId, CancellationToken cancellationToken)
    {
        // Création d'un résultat de traitement pour l'élément courant
        ElementTraite curElemTraite = new(elem);

        // Gestion du chronomètre pour cet élement en enlevant l'intégration dans l'instance courante
        // du chargeur infocentre
        Stopwatch _sw = new();
        Stopwatch _swElt = new();

        // Gestion des compteurs et informations du traitement
        Guid idTransaction = Guid.Empty;
        // The element total adds up each table's count, but it is forced to -1 below when the
        // element has more than one table.
        int nbEnrTotalElt = 0;

        _logger.LogInformation("Traitement de l'élément '{element}'", elem.TitreElement + " (" + elem.Id.EId + ")");

        _swElt.Start();
        // The rebuild list is reset for each element, so only this element's tables are rebuilt
        // after its commit.
        _elementAfterCommitActions = [];

        // init SQL worker for non elevage DBs (target database)
        using var dbSql = _dbStore.NewWorker<SqlServerDapperWorker>(LordarenDatabases.InfraElevage);

        dbSql.SetSqlLogLevel(LogLevel.Trace);

        switch (elem.ModeRechargement)
        {
            case ModeRechargement.Transactionnel:
                _logger.LogInformation("Mode de rechargement utilisé : {Mode}", "Mode transactionnel");
                // idTransaction is kept because the same transaction must later be committed or
                // rolled back by its id.
                idTransaction = dbSql.BeginTransaction(IsolationLevel.ReadUncommitted);
                break;
            case ModeRechargement.NonTransactionnel:
                _logger.LogInformation("Mode de rechargement utilisé : {Mode}", "Mode lot non transactionnel");
                try
                {
                    // For example, with DumpDirectory "dumps" and element title "Lait", the path
                    // is "dumps/dump_[Lait].sql" under the application base directory. A missing
                    // directory is created first.
                    var curFilePath = _fileSystem.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _majicSettings.DumpDirectory + "/dump_[" + elem.TitreElement + "].sql");
                    var curFile = _fileSystem.FileInfo.New(curFilePath);
                    var curDir = curFile.Directory;
                    if (!curDir.Exists)
                    {
                        _fileSystem.Directory.CreateDirectory(curDir.FullName);
                    }
                    _lotFileName = curFile.FullName;
                    _logger.LogInformation("Ouverture du fichier <{lotFileName}> de stockage des instructions.", _lotFileName);
                    // The writer opens with append set to false, so a file left by an earlier run
                    // of the same element is overwritten. The corrupted flag is cleared for this
                    // new file.
                    _lotFile = new StreamWriter(_lotFileName, false);
                    _lotFileCorrupted = false;
                }
                catch (IOException ex)
                {
                    // Only IOException is turned into a failure here; other exceptions from
                    // opening the file propagate to BeginTraitementAsync.
                    _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                    goto Label_Failure;

                }
                break;

            case ModeRechargement.None:
                _logger.LogError("Aucun mode de rechargement n'est défini pour l'élément n°{EId} !", elem.Id.EId);
                goto Label_Failure;
            default:
                _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de l'élément n°{EId} !", elem.ModeRechargement, elem.Id.EId);
                goto Label_Failure;
        }

        _logger.LogInformation("Démarrage du traitement pour l'élément '{TitreElement} ({EId})'", elem.TitreElement, elem.Id.EId);

        #region Exécution de la procédure stockée DEBUT si nom non vide
        // The element start procedure runs before any table. It is resolved in the database named
        // by BDProcedureDebut, not in the tables' own databases.
        if (string.IsNullOrEmpty(elem.ProcedureDebut))
        {
            _logger.LogInformation("Recherche si une procédure stockée est à executer en premier lieu : {res}", "NON");
        }
        else
        {
            _logger.LogInformation("Recherche si une procédure stockée est à executer en premier lieu : {res}", "OUI");
            var dbPdiName = GetFormattedDatabaseName(new DBId(DatabaseTypeEnum.SqlServer, elem.BDProcedureDebut));
            var sProc = dbPdiName + "." + elem.ProcedureDebut.Trim();

            switch (elem.ModeRechargement)
            {
                case ModeRechargement.Transactionnel:
                    _logger.LogInformation("Chargement et exécution de la procédure stockée : {procedureDebut}", sProc);
                    _sw.Start();
                    int nbEnrTotalProcStock = -1;
                    try
                    {
                        // Procedures get a 3600-second timeout and run inside the element
                        // transaction, so a later rollback also covers what they did.
                        var sqlCmdStockd = new CommandDefinition(sProc, null, dbSql.Transaction, 3600, CommandType.StoredProcedure, CommandFlags.Buffered);

                        nbEnrTotalProcStock = dbSql.Execute(sqlCmdStockd);
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    _sw.Stop();
                    _logger.LogInformation("Fin d'exécution de la procédure stockée {procedureDebut} => Durée : {Elapsed}, Nb Enr. : {NbRecords}", sProc, _sw.Elapsed.ToDurationString(), nbEnrTotalProcStock);

                    break;

                case ModeRechargement.NonTransactionnel:
                    _logger.LogInformation("Ajout au lot de la procédure stockée : {procedureDebut}", sProc);
                    try
                    {
                        // In batch mode the call becomes a USE of the procedure's database
                        // followed by an unqualified EXEC. The dump is replayed as plain text,
                        // where a USE sets the database for the lines that follow it.
                        _lotFile.WriteLine("USE " + dbPdiName + ";");
                        _lotFile.WriteLine("EXEC " + elem.ProcedureDebut.Trim() + ";");
                        _lotFile.Flush();
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    break;

                case ModeRechargement.None:
                    _logger.LogError("Aucun mode de rechargement n'est défini pour l'élément n°{EId} !", elem.Id.EId);
                    goto Label_Failure;
                default:
                    _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de l'élément n°{EId} !", elem.ModeRechargement, elem.Id.EId);
                    goto Label_Failure;
            }
        }
        #endregion

        #region Boucle sur chaque table

        var tblRepo = _serviceProvider.GetRequiredService<ITablesRepository>();
        
        // si la connexion fait partie d'une transaction externe, l'intègrer à la transaction en cours
        if (dbSql.IsTransactionRunning)
        {
            tblRepo.JoinExternalTransaction(dbSql);
        }
        
        var curLiTables = await tblRepo.GetAllByElementAsync(elem.Id, cancellationToken);
        
        if (tblRepo.HasExternalTransactionRunning)
        {
            tblRepo.DetachExternalTransaction();
        }
        _logger.LogInformation("Recherche des tables à traiter pour cet élement : {Count} table(s) trouvée(s)", curLiTables.Count);

        // Tables run in the order the repository returns them, and the first failed or throwing
        // table sends the whole element to the failure path.
        foreach (var tbl in curLiTables)
        {
            // Each table pushes its own log prefix, which replaces the element prefix until the
            // table ends.
            using var context2 = Serilog.Context.LogContext.PushProperty("Entete1", $"[Elt={elem.Id.EId}, Tbl={tbl.Id.TId} : {tbl.TitreTable}] ");

            try
            {
                var curResultMajTable = await MajTableAsync(dbSql, tbl, elem, userId, cancellationToken);
                if (curResultMajTable.Success)
                {
                    nbEnrTotalElt += curResultMajTable.Count;
                }
                else
                {
                    _logger.LogError("Echec lors de la mise à jour de la table '{TitreTable}'", tbl.TitreTable);
                    goto Label_Failure;
                }
            }
            catch (Exception ex)
            {
                _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                goto Label_Failure;
            }
        }


        #endregion
        #region Exécution de la procédure stockée de FIN si défini et élément INSEE

        // With more than one table, the element total is reported as -1 instead of the sum. With
        // zero or one table it keeps the summed count.
        if (curLiTables.Count > 1)
            nbEnrTotalElt = -1;

        // The shared stopwatch is reset between phases, so each logged duration covers only its
        // own procedure or replay.
        _sw.Reset();

        if (string.IsNullOrEmpty(elem.ProcedureFin))
        {
            _logger.LogInformation("Recherche si une procédure stockée est à exécuter en dernier lieu : {res}", "NON");
        }
        else
        {
            _logger.LogInformation("Recherche si une procédure stockée est à exécuter en dernier lieu : {res}", "OUI");

            // The end procedure is resolved in the database named by BDProcedureFin, and it runs
            // only after every table succeeded.
            var dbPdfName = GetFormattedDatabaseName(new DBId(DatabaseTypeEnum.SqlServer, elem.BDProcedureFin));

            var sProc = dbPdfName + "." + elem.ProcedureFin.Trim();

            switch (elem.ModeRechargement)
            {
                case ModeRechargement.Transactionnel:
                    _logger.LogInformation("Chargement et exéecution de la procédure stockée : {procedureFin}", sProc);
                    _sw.Start();
                    int nbEnrTotalProcStock = -1;
                    try
                    {
                        var sqlCmdStockf = new CommandDefinition(sProc, null, dbSql.Transaction, 3600, CommandType.StoredProcedure, CommandFlags.Buffered);

                        nbEnrTotalProcStock = dbSql.Execute(sqlCmdStockf);
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    _sw.Stop();
                    _logger.LogInformation("Fin d'exécution de la procédure stockée {procedureFin} => Durée : {Elapsed}, Nb Enr. : {NbRecords}", sProc, _sw.Elapsed.ToDurationString(), nbEnrTotalProcStock);

                    break;

                case ModeRechargement.NonTransactionnel:
                    _logger.LogInformation("Ajout au lot de la procédure stockée : {procedureFin}", sProc);
                    try
                    {
                        _lotFile.WriteLine("USE " + dbPdfName + ";");
                        _lotFile.WriteLine("EXEC " + elem.ProcedureFin.Trim() + ";");
                        _lotFile.Flush();
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    break;

                case ModeRechargement.None:
                    _logger.LogError("Aucun mode de rechargement n'est défini pour l'élément n°{EId} !", elem.Id.EId);
                    goto Label_Failure;
                default:
                    _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de l'élément n°{EId} !", elem.ModeRechargement, elem.Id.EId);
                    goto Label_Failure;
            }
        }

        #endregion

        _sw.Reset();

        #region Fin du traitement : COMMIT | ROLLBACK DE LA TRANSACTION

        // Commit or replay happens only after every table succeeded. In batch mode the writer is
        // closed first, so that all buffered lines are on disk before ProcessLotToDatabase reads
        // the file.
        switch (elem.ModeRechargement)
        {
            case ModeRechargement.Transactionnel:
                dbSql.CommitTransaction(idTransaction);
                break;
            case ModeRechargement.NonTransactionnel:
                _logger.LogInformation("Fin d'écriture du fichier <{lotFileName}> de stockage des instructions.", _lotFileName);
                _lotFile.Close();

                _logger.LogInformation("Début du chargement et de l'exécution des instructions du fichier <{LotFileName}>", _lotFileName);
                _sw.Start();

                IFileInfo curDbDumpFile = _fileSystem.FileInfo.New(_lotFileName);
                // The file is replayed in chunks of NBENRPARLOT lines and deleted when every chunk
                // succeeds. If the replay fails, the corrupted flag is still false on this path,
                // so FreeDumpFile keeps the file.
                var curResult = ProcessLotToDatabase(dbSql, curDbDumpFile, NBENRPARLOT);

                _sw.Stop();
                if (curResult.Success)
                {
                    _logger.LogInformation("Exécution des instructions du fichier <{LotFileName}> terminée => Durée : {Elapsed}, Nb Com. SQL : {count}", _lotFileName, _sw.Elapsed.ToDurationString(), curResult.Count);
                }
                else
                {
                    _logger.LogError("Le traitement du fichier <{LotFileName}> s'est terminée en erreur.", _lotFileName);
                    goto Label_Failure;
                }

                break;
            case ModeRechargement.None:
                _logger.LogError("Aucun mode de rechargement n'est défini pour l'élément n°{EId} !", elem.Id.EId);
                goto Label_Failure;
            default:
                _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de l'élément n°{EId} !", elem.ModeRechargement, elem.Id.EId);
                goto Label_Failure;
        }

        #endregion

        #region Exécution des requêtes SQL post chargement

        // The index rebuilds queued by MajTableAsync run here, after the commit or replay. Each
        // one gets no transaction and a 1800-second timeout.
        if (_elementAfterCommitActions.Count > 0)
        {
            _logger.LogInformation("Début de l'opération de maintenance post-chargement de l'élément '{TitreElement}'.", elem.TitreElement);

            foreach (var sqlCommand in _elementAfterCommitActions)
            {
                var taskSqlCmd = new CommandDefinition(sqlCommand, null, null, 1800, CommandType.Text, CommandFlags.Buffered);
                dbSql.Execute(taskSqlCmd);
            }
            _logger.LogInformation("Fin de l'opération de maintenance post-chargement de l'élément '{TitreElement}'.", elem.TitreElement);
        }

        #endregion

        _swElt.Stop();
        // Sauvegarde des statistiques de l'élément dans INFOCENTIEL
        elem.Finished(nbEnrTotalElt, _swElt.Elapsed.Ticks);
        // The element statistics hold the element total and the elapsed ticks of the whole
        // element, and they are written after the commit. Any result other than exactly one
        // updated row is only logged and does not fail the element.
        string sqlUpdtStatsElt = GetUpdateStatSql(TypeTableStats.Element, elem.Id.EId, elem.NombreEnregistrements, elem.TempsExecution, userId);

        int res = await dbSql.ExecuteAsync(sqlUpdtStatsElt, cancellationToken: cancellationToken);

        if (res != 1)
            _logger.LogError("Mise à jour des statistiques de cet élément : {res}", "Erreur");
        else
            _logger.LogInformation("Mise à jour des statistiques de cet élément : {res}", "OK");

        _logger.LogInformation("FIN DE TRAITEMENT DE L'ELEMENT <{TitreElement}> | Durée : {Elapsed}, Nb Enr. : {nbEnrElt}", elem.TitreElement, _swElt.Elapsed.ToDurationString(), nbEnrTotalElt);

        // Mise à jour de l'état du traitement de la transaction pour cet élement
        curElemTraite.ProcessTraitementOk(_swElt.Elapsed, nbEnrTotalElt);

        return curElemTraite;

    // On failure, transactional mode rolls back everything done for the element. Batch mode closes
    // the writer and deletes the dump file only when an instruction has set _lotFileCorrupted.
    // Statistics are not written on this path.
    Label_Failure:

        switch (elem.ModeRechargement)
        {
            case ModeRechargement.Transactionnel:
                dbSql.RollbackTransaction(idTransaction);
                break;
            case ModeRechargement.NonTransactionnel:
                FreeDumpFile();
                break;
            case ModeRechargement.None:
                _logger.LogError("Aucun mode de rechargement n'est défini pour l'élément n°{EId} !", elem.Id.EId);
                return curElemTraite;
            default:
                _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de l'élément n°{EId} !", elem.ModeRechargement, elem.Id.EId);
                return curElemTraite;
        }

        tblRepo = null;
        curLiTables = null;

        return curElemTraite;
    }

    #endregion

    #region Traitement : une table

    /// <summary>
    /// Reloads one table: start procedure, purge according to ModeEffacement, each instruction
    /// through MajInstructionSqlAsync, end procedure, then statistics and a queued index rebuild.
    /// Each step either runs at once inside the element transaction or is appended to the dump
    /// file, following the element's mode. Any failure returns IcResult.Failure without undoing
    /// anything here; the caller then rolls back or frees the file.
    /// </summary>
    private async Task<IcResult> MajTableAsync(DapperDBWorker dbSql, Table tbl, Element elem, UserId userId, CancellationToken cancellationToken)
    {
        // Gestion du chronomètre pour cet élement en enlevant l'intégration dans l'instance courante
        // du chargeur infocentre
        Stopwatch _sw = new();
        Stopwatch _swTbl = new();

        // Gestion des compteurs et informations du traitement
        int nbEnrTotalTbl = 0;
        // Formatting the table's local database name also records it for the final shrink. The
        // bracketed name qualifies the procedures and purge statements below.
        string dbName = GetFormattedDatabaseName(new DBId(DatabaseTypeEnum.SqlServer, tbl.BDLocale));

        _logger.LogInformation("Traitement de la table '{table}'", tbl.TitreTable + " (" + tbl.Id.TId + ")");
        _swTbl.Start();

        _logger.LogInformation("Démarrage du traitement pour la table '{Ttable}'", tbl.TitreTable + " (" + tbl.Id.TId + ")");

        #region Exécution de la procédure stockée de debut si nom non vide

        if (string.IsNullOrEmpty(tbl.ProcedureDebut))
        {
            _logger.LogInformation("Recherche si une procédure stockée est à exécuter en premier lieu pour cette table : {res}", "NON");
        }
        else
        {
            _logger.LogInformation("Recherche si une procédure stockée est à exécuter en premier lieu pour cette table : {res}", "OUI");

            var sProc = dbName + "." + tbl.ProcedureDebut.Trim();

            switch (elem.ModeRechargement)
            {
                case ModeRechargement.Transactionnel:
                    _logger.LogInformation("Chargement et exécution de la procédure stockée : {procedureDebut}", sProc);
                    _sw.Start();
                    int nbEnrTotalProcStock = -1;
                    try
                    {
                        // Table procedures use the table's local database and the same 3600-second
                        // timeout and transaction as the element procedures.
                        var sqlCmdStockd = new CommandDefinition(sProc, null, dbSql.Transaction, 3600, CommandType.StoredProcedure, CommandFlags.Buffered);

                        nbEnrTotalProcStock = dbSql.Execute(sqlCmdStockd);
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    _sw.Stop();
                    _logger.LogInformation("Fin d'exécution de la procédure stockée {procedureDebut} => Durée : {Elapsed}, Nb Enr. : {nbEnrTbl}", sProc, _sw.Elapsed.ToDurationString(), nbEnrTotalProcStock);

                    break;
                case ModeRechargement.NonTransactionnel:
                    _logger.LogInformation("Ajout au lot de la procédure stockée : {procedureDebut}", sProc);
                    try
                    {
                        // In batch mode the USE line selects the table's database for the
                        // unqualified EXEC that follows it.
                        _lotFile.WriteLine("USE " + dbName + ";");
                        _lotFile.WriteLine("EXEC " + tbl.ProcedureDebut.Trim() + ";");
                        _lotFile.Flush();
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    break;

                case ModeRechargement.None:
                    _logger.LogError("Aucun mode de rechargement n'est défini pour la table n°{TId} !", tbl.Id.TId);
                    goto Label_Failure;
                default:
                    _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de la table n°{TId} !", elem.ModeRechargement, tbl.Id.TId);
                    goto Label_Failure;
            }
        }
        #endregion

        // audit 24022022 rechargement new conditions effacement infocentiel
        #region effacement des données 


        _sw.Reset();

        string sqlEffacement = string.Empty;
        // The purge comes from the table's settings: Aucun purges nothing, Total truncates the
        // table, and Select deletes the rows that match ConditionsEffacement. None or an unknown
        // value fails the table before anything is loaded.
        switch (tbl.ModeEffacement)
        {
            case ModeEffacement.Aucun:
                _logger.LogInformation("Recherche de la procédure d'effacement de la table locale : {Mode}", "Pas d'effacement");
                break;

            case ModeEffacement.Total:
                _logger.LogInformation("Recherche de la procédure d'effacement de la table locale : {Mode}", "Effacement total");
                sqlEffacement = $"TRUNCATE TABLE {dbName}.{tbl.NomTableLocale};";
                break;

            case ModeEffacement.Select:
                _logger.LogInformation("Recherche de la procédure d'effacement de la table locale : {Mode}", "Effacement selon requête SQL");
                // ConditionsEffacement is placed as written after WHERE, so it must be a complete
                // SQL predicate.
                sqlEffacement = $"DELETE FROM {dbName}.{tbl.NomTableLocale} WHERE {tbl.ConditionsEffacement.Trim()};";
                break;

            case ModeEffacement.None:
            default:
                _logger.LogError("Echec lors de la recherche du mode d'effacement pour la table '{TitreTable} ({TId})'. Le mode d'effacement n'est pas défini !", tbl.TitreTable, tbl.Id.TId);
                goto Label_Failure;
        }

        if (!string.IsNullOrEmpty(sqlEffacement))
        {
            switch (elem.ModeRechargement)
            {
                case ModeRechargement.Transactionnel:
                    _logger.LogInformation("Exécution de l'instruction d'effacement : {tSqlEffacement}", sqlEffacement);
                    _sw.Start();
                    int nbEnrTotalEffacement = -1;
                    try
                    {
                        // The purge has a 300-second timeout and runs inside the element
                        // transaction, ahead of the loads.
                        var sqlCmdDelete = new CommandDefinition(sqlEffacement, null, dbSql.Transaction, 300, CommandType.Text, CommandFlags.Buffered);

                        nbEnrTotalEffacement = dbSql.Execute(sqlCmdDelete);
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    _sw.Stop();
                    _logger.LogInformation("Effacement de la table terminé => Durée : {Elapsed}, Nb Enr. : {NbRecords}", _sw.Elapsed.ToDurationString(), nbEnrTotalEffacement);

                    break;
                case ModeRechargement.NonTransactionnel:
                    _logger.LogInformation("Ajout au lot de l'instruction d'effacement : {tSqlEffacement}", sqlEffacement);
                    try
                    {
                        _lotFile.WriteLine("USE " + dbName + ";");
                        // The database prefix is removed because the USE line before it selects
                        // that database. For example, "TRUNCATE TABLE [Base].T;" is written as
                        // "TRUNCATE TABLE T;".
                        _lotFile.WriteLine(sqlEffacement.Replace($"{dbName}.", string.Empty));
                        _lotFile.Flush();
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    break;
                case ModeRechargement.None:
                    _logger.LogError("Aucun mode de rechargement n'est défini pour la table n°{TId} !", tbl.Id.TId);
                    goto Label_Failure;
                default:
                    _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de la table n°{TId} !", elem.ModeRechargement, tbl.Id.TId);
                    goto Label_Failure;
            }
        }
        #endregion

        _sw.Reset();

        _logger.LogInformation("Début du chargement de cette table '{table}'", tbl.TitreTable + " (" + tbl.Id.TId + ")");
        _sw.Start();

        #region Boucle sur chaque instructions
        _logger.LogInformation("Recherche des instructions à traiter pour cette table");
        var instrRepo = _serviceProvider.GetRequiredService<IInstructionsRepository>();

        // si la connexion fait partie d'une transaction externe, l'intègrer à la transaction en cours
        if (dbSql.IsTransactionRunning)
        {
            instrRepo.JoinExternalTransaction(dbSql);
        }

        // As with tables, the repository joins the element transaction only for this read and is
        // detached right after it.
        var curLiInstructions = await instrRepo.GetAllByTableAsync(tbl.Id, cancellationToken);

        if (instrRepo.HasExternalTransactionRunning)
        {
            instrRepo.DetachExternalTransaction();
        }

        _logger.LogInformation("{Count} instruction(s) trouvée(s)", curLiInstructions.Count);
        // A table with no instruction fails the whole element, even when its purge has already run
        // or been written.
        if (curLiInstructions.Count <= 0)
        {
            _logger.LogError("Echec lors de la mise à jour de la table <{TitreTable}> car celle-ci ne comporte aucune instruction SQL.", tbl.TitreTable);
            goto Label_Failure;
        }

        // Instructions run in the order the repository returns them, and their counts add up to
        // the table total. The first failure or exception stops the table.
        foreach (var curInstr in curLiInstructions)
        {
            try
            {
                // The instruction prefix replaces the table prefix in the log until this iteration
                // ends.
                using var context = Serilog.Context.LogContext.PushProperty("Entete1", $"[Elt={elem.Id.EId}, Tbl={tbl.Id.TId}, Instr={curInstr.Id.IId}] ");

                var curResult = await MajInstructionSqlAsync(dbSql, curInstr, tbl, elem, userId, cancellationToken);
                if (curResult.Success)
                {
                    nbEnrTotalTbl += curResult.Count;
                }
                else
                {
                    _logger.LogError("Echec lors du traitement de l'instruction n°{IId}", curInstr.Id.IId);
                    goto Label_Failure;
                }
            }
            catch (Exception ex)
            {
                _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                goto Label_Failure;
            }
        }

        #endregion

        _sw.Stop();
        _logger.LogInformation("Fin de chargement de la table => Durée : {Elapsed}, Nb Enr. : {nbEnrTbl}", _sw.Elapsed.ToDurationString(), nbEnrTotalTbl);

        _sw.Reset();

        #region Exécution de la procédure stockée de FIN si nom non vide
        if (string.IsNullOrEmpty(tbl.ProcedureFin))
        {
            _logger.LogInformation("Recherche si une procédure stockée est à executer après le traitement de la table : {res}", "NON");
        }
        else
        {
            _logger.LogInformation("Recherche si une procédure stockée est à executer après le traitement de la table : {res}", "OUI");

            // The end procedure runs in the table's local database, after every instruction of the
            // table succeeded.
            var sProc = dbName + "." + tbl.ProcedureFin.Trim();

            switch (elem.ModeRechargement)
            {
                case ModeRechargement.Transactionnel:
                    _logger.LogInformation("Chargement et exécution de la procédure stockée : {procedureFin}", sProc);
                    _sw.Start();
                    int nbEnrTotalProcStock = -1;
                    try
                    {
                        var sqlCmdStockf = new CommandDefinition(sProc, null, dbSql.Transaction, 3600, CommandType.StoredProcedure, CommandFlags.Buffered);

                        nbEnrTotalProcStock = dbSql.Execute(sqlCmdStockf);
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    _sw.Stop();
                    _logger.LogInformation("Fin d'exécution de la procédure stockée {procedureFin} =>  Durée : {Elapsed}, Nb Enr. : {NbRecords}", sProc, _sw.Elapsed.ToDurationString(), nbEnrTotalProcStock);

                    break;
                case ModeRechargement.NonTransactionnel:
                    _logger.LogInformation("Ajout au lot de la procédure stockée : {ProcedureFin}", tbl.ProcedureFin.Trim());
                    try
                    {
                        _lotFile.WriteLine("USE " + dbName + ";");
                        _lotFile.WriteLine("EXEC " + tbl.ProcedureFin.Trim() + ";");
                        _lotFile.Flush();
                    }
                    catch (Exception ex)
                    {
                        _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                        goto Label_Failure;
                    }
                    break;

                case ModeRechargement.None:
                    _logger.LogError("Aucun mode de rechargement n'est défini pour la table n°{TId} !", tbl.Id.TId);
                    goto Label_Failure;
                default:
                    _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de la table n°{TId} !", elem.ModeRechargement, tbl.Id.TId);
                    goto Label_Failure;
            }
        }
        #endregion

        _swTbl.Stop();
        _logger.LogInformation("FIN DE TRAITEMENT DE LA TABLE => Durée : {Elapsed}, Nb Enr. : {nbEnrTbl}", _swTbl.Elapsed.ToDurationString(), nbEnrTotalTbl);
        // Sauvegarde des statistiques de la table dans INFOCENTIEL
        tbl.Finished(nbEnrTotalTbl, _swTbl.Elapsed.Ticks);
        // Table statistics use the count and ticks that Finished has just stored on the table.
        string sqlUpdtStatsTbl = GetUpdateStatSql(TypeTableStats.Table, tbl.Id.TId, tbl.NombreEnregistrements, tbl.TempsExecution, userId);

        // Both modes queue the index rebuild for after the commit or the replay. In transactional
        // mode the statistics update runs now, and a count other than one is only logged. In batch
        // mode it is written to the file after a USE of the worker's database, so that the majic
        // tables are found there when the file is replayed.
        switch (elem.ModeRechargement)
        {
            case ModeRechargement.Transactionnel:
                _elementAfterCommitActions.Add($"ALTER INDEX ALL ON {dbName}.{tbl.NomTableLocale} REBUILD;");
                int res = await dbSql.ExecuteAsync(sqlUpdtStatsTbl, cancellationToken: cancellationToken);
                if (res != 1)
                    _logger.LogError("Mise à jour des statistiques de cette table : {res}", "Erreur");
                else
                    _logger.LogInformation("Mise à jour des statistiques de cette table : {res}", "OK");
                break;
            case ModeRechargement.NonTransactionnel:
                _elementAfterCommitActions.Add($"ALTER INDEX ALL ON {dbName}.{tbl.NomTableLocale} REBUILD;");
                _lotFile.WriteLine("USE [" + dbSql.DatabaseName + "];");
                _lotFile.WriteLine(sqlUpdtStatsTbl);
                _lotFile.Flush();
                break;
            case ModeRechargement.None:
                _logger.LogError("Aucun mode de rechargement n'est défini pour la table n°{TId} !", tbl.Id.TId);
                goto Label_Failure;
            default:
                _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de la table n°{TId} !", elem.ModeRechargement, tbl.Id.TId);
                goto Label_Failure;
        }

        // The total starts at zero and only grows by the counts of successful instructions, which
        // are never negative. Every normal path therefore returns success here.
        if (nbEnrTotalTbl >= 0)
        {
            return new IcResult(true, nbEnrTotalTbl);
        }


    Label_Failure:
        return IcResult.Failure;

    }

    #endregion
    #region Traitement : une instruction SQL

    /// <summary>
    /// Runs one source query against the remote server chosen by the instruction's connection code
    /// and loads every returned row. IOExceptions raised before any row is read are retried up to
    /// MaxIOExceptionRetries times with RetryWaitTime between attempts, and any other exception
    /// fails the instruction at once.
    /// </summary>
    private async Task<IcResult> MajInstructionSqlAsync(DapperDBWorker dbSql, Instruction instr, Table tbl, Element elem, UserId userId, CancellationToken cancellationToken)
    {

        _logger.LogInformation("Traitement de l'instruction SQL n°{IId}", instr.Id.IId);

        var curConnexionRech = instr.DbConnexion;
        SybaseDBSettings? dbSettings = null;

        // For the Sybase infocentres, the connection code picks a credential set by name. IcMiroir
        // leaves dbSettings null, which below sends the read to the Elevage SQL Server database
        // instead. None and unknown codes fail the instruction before any query runs.
        switch (curConnexionRech)
        {
            case ConnexionRechargement.Ede67:
                dbSettings = GetInfocentreSettings("EDE67");
                _logger.LogInformation("Connexion utilisée : {IC}", "Infocentre EDE 67");
                break;
            case ConnexionRechargement.Ede68:
                dbSettings = GetInfocentreSettings("EDE68");
                _logger.LogInformation("Connexion utilisée : {IC}", "Infocentre EDE 68");
                break;
            case ConnexionRechargement.Ede52:
                dbSettings = GetInfocentreSettings("EDE52");
                _logger.LogInformation("Connexion utilisée : {IC}", "Infocentre EDE 52");
                break;
            case ConnexionRechargement.Ede3C:
                dbSettings = GetInfocentreSettings("3CE");
                _logger.LogInformation("Connexion utilisée : {IC}", "Infocentre 3CE");
                break;
            case ConnexionRechargement.Vg:
                dbSettings = GetInfocentreSettings("VG");
                _logger.LogInformation("Connexion utilisée : {IC}", "Infocentre OS Vosgienne");
                break;
            case ConnexionRechargement.IcMiroir:
                _logger.LogInformation("Connexion utilisée : {IC}", "Infocentre complémentaire (icmirroir)");
                break;
            case ConnexionRechargement.Gds67:
                dbSettings = GetInfocentreSettings("GDS67");
                _logger.LogInformation("Connexion utilisée : {IC}", "Infocentre GDS 67");
                break;
            case ConnexionRechargement.Gds68:
                dbSettings = GetInfocentreSettings("GDS68");
                _logger.LogInformation("Connexion utilisée : {IC}", "Infocentre GDS 68");
                break;
            case ConnexionRechargement.None:
                _logger.LogError("Echec lors de l'execution de l'instruction SQL n°{IId}. Le code de connexion n'est pas défini !", instr.Id.IId);
                return IcResult.Failure;
            default:
                _logger.LogError("Echec lors de l'execution de l'instruction SQL n°{IId}. Le code de connexion n'est pas défini !", instr.Id.IId);
                return IcResult.Failure;
        }


        #region Chargement infocentre => traitement
        _logger.LogInformation("Démarrage du traitement pour l'instruction SQL n°{IId}", instr.Id.IId);

        _logger.LogInformation("Début du chargement à partir de l'instruction n°{IId}", instr.Id.IId);
        Stopwatch _swInstr = new();
        _swInstr.Start();

        // Clearing _params makes the read helpers rebuild the column mapping from this
        // instruction's reader, since each instruction can return different columns.
        _params = null;

        _logger.LogInformation("Commande SQL de chargement envoyé sur Infocentre : {SqlText} - TimeOut = {TimeOut} secondes", instr.SqlText.Trim(), instr.TimeOut);

        // The source query uses the instruction's own timeout and no transaction. It runs on the
        // read worker, not on dbSql.
        var sqlCmdChargement = new CommandDefinition(instr.SqlText.Trim(), null, null, instr.TimeOut, null, CommandFlags.Buffered);

        IcResult icResult = IcResult.Failure;
        int retries = 0;
        object? caughtIoEx = null;
   
        // Example with MaxIOExceptionRetries = 3: IOExceptions on four attempts in a row bring
        // retries to 1, 2 and 3, each followed by a wait of RetryWaitTime milliseconds. The fourth
        // one brings retries to 4, which exceeds 3, so the instruction fails after at most four
        // attempts.
        do
        {
            // boucle si IO exception
            int bContinue = 0;
            // readStarted becomes true only after ExecuteReader returns. An IOException while
            // connecting or starting the query is therefore retried, while one raised during row
            // reading fails at once, since rows may already be loaded or written.
            bool readStarted = false;
            try
            {
                if (dbSettings is null)
                {
                    // IC MIROIR
                    using var read = _dbStore.NewWorker<SqlServerDapperWorker>(LordarenDatabases.Elevage);
                    read.AttachLogger(_logger);
                    read.SetSqlLogLevel(LogLevel.None);

                    switch (elem.ModeRechargement)
                    {
                        case ModeRechargement.Transactionnel:
                            var mirTransReader = read.ExecuteReader(sqlCmdChargement);
                            readStarted = true;
                            icResult = ModeTrans_ReadInfocentre(dbSql, mirTransReader, tbl, instr);
                            break;

                        case ModeRechargement.NonTransactionnel:
                            var mirLotReader = read.ExecuteReader(sqlCmdChargement);
                            readStarted = true;
                            icResult = ModeLot_ReadInfocentre(mirLotReader, tbl, instr);
                            break;

                        case ModeRechargement.None:
                        default:
                            icResult = IcResult.Failure;
                            break;
                    }
                }
                else
                {
                    // GDS67 | GDS68 | 3CE | EDE52 | EDE68 | EDE67 | VG
                    using var infoDataWorker = new InfocentreDapperDataWorker(dbSettings, _serviceProvider);
                    infoDataWorker.AttachLogger(_logger);
                    infoDataWorker.SetSqlLogLevel(LogLevel.None);

                    switch (elem.ModeRechargement)
                    {
                        case ModeRechargement.Transactionnel:
                            var icTransReader = infoDataWorker.ExecuteReader(sqlCmdChargement);
                            readStarted = true;
                            icResult = ModeTrans_ReadInfocentre(dbSql, icTransReader, tbl, instr);
                            break;

                        case ModeRechargement.NonTransactionnel:
                            var icLotReader = infoDataWorker.ExecuteReader(sqlCmdChargement);
                            readStarted = true;
                            icResult = ModeLot_ReadInfocentre(icLotReader, tbl, instr);
                            break;

                        case ModeRechargement.None:
                        default:
                            icResult = IcResult.Failure;
                            break;
                    }
                }

            }
            catch (IOException ioEx) when (!readStarted)
            {
                caughtIoEx = ioEx;
                bContinue = 1;
            }
            catch (Exception ex)
            {
                // Any other exception, or an IOException once rows are being read, fails the
                // instruction with no retry.
                _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                icResult = IcResult.Failure;
            }

            // retrying manually 
            if (bContinue == 1)
            {
                // caughtIoEx is set only in the IOException catch, which is also the only place
                // bContinue becomes 1, so the cast cannot fail.
                var ioEx = (IOException)caughtIoEx!;

                _logger.LogWarning("Une erreur de communication avec le serveur s'est produite : {Message}", ioEx.Message);
                retries++;
                if (retries > _majicSettings.MaxIOExceptionRetries)
                {
                    _logger.LogError("L'opération de chargement a échouée malgré {MaxIOExceptionRetries} tentatives qui se sont toutes soldées par un échec.", _majicSettings.MaxIOExceptionRetries);
                    icResult = IcResult.Failure;
                    break;
                }
                // The wait runs outside the try, so if the token is cancelled during Task.Delay,
                // the exception leaves this method instead of reaching the handlers above.
                _logger.LogInformation("Une nouvelle tentative ({retries}/{MaxIOExceptionRetries}) de chargement va être exécutée après un délai d'attente de {RetryWaitTime} millisecondes.", retries, _majicSettings.MaxIOExceptionRetries, _majicSettings.RetryWaitTime);
                // Wait for some delay then retry
                await Task.Delay(_majicSettings.RetryWaitTime, cancellationToken);
            }
            else
            {
                // Success or a failure that is not retried both leave the loop after one pass.
                break;
            }

        } while (true);

        #endregion

        // A failed read marks the dump file as corrupted in either mode. Only FreeDumpFile reads
        // the flag, and it deletes the file when the element then fails.
        if (!icResult.Success)
        {
            _lotFileCorrupted = true;
            return IcResult.Failure;
        }

        if (elem.ModeRechargement == ModeRechargement.NonTransactionnel)
        {
            _lotFile.Flush();
        }

        _swInstr.Stop();
        _logger.LogInformation("Fin d'exécution de la commande SQL de chargement => Durée : {Elapsed}, Nb Enr. : {NbEnregistrements}", _swInstr.Elapsed.ToDurationString(), icResult.Count);

        // Sauvegarde des statistiques de l'instruction dans INFOCENTIEL
        instr.Finished(icResult.Count, _swInstr.Elapsed.Ticks);
        // Instruction statistics follow the table rule: in transactional mode they run at once,
        // and in batch mode they are written to the dump file after a USE of the worker's
        // database.
        string sqlUpdtStatsInstr = GetUpdateStatSql(TypeTableStats.Instruction, instr.Id.IId, instr.NombreEnregistrements, instr.TempsExecution, userId);

        switch (elem.ModeRechargement)
        {
            case ModeRechargement.Transactionnel:
                int res = await dbSql.ExecuteAsync(sqlUpdtStatsInstr, cancellationToken: cancellationToken);
                if (res != 1)
                    _logger.LogError("Mise à jour des statistiques de cette instruction : {res}", "Erreur");
                else
                    _logger.LogInformation("Mise à jour des statistiques de cette instruction : {res}", "OK");
                break;
            case ModeRechargement.NonTransactionnel:
                _lotFile.WriteLine("USE [" + dbSql.DatabaseName + "];");
                _lotFile.WriteLine(sqlUpdtStatsInstr);
                _lotFile.Flush();
                break;
            case ModeRechargement.None:
                _logger.LogError("Aucun mode de rechargement n'est défini pour l'instruction SQL n°{IId} !", instr.Id.IId);
                return IcResult.Failure;
            default:
                _logger.LogError("Le mode de rechargement '{ModeRechargement}' n'est par reconnu pour le traitement de l'instruction SQL n°{IId} !", elem.ModeRechargement, instr.Id.IId);
                return IcResult.Failure;
        }

        // The returned count is the number of rows read from the source, which MajTableAsync adds
        // to the table total.
        return new IcResult(true, icResult.Count);
    }

    #endregion

    #region Transfert des données 

    /// <summary>
    /// Replays a SQL file of statement lines against dbSql, in chunks of nbEnrParLot lines, inside
    /// one ReadCommitted transaction. Commits and returns true when every chunk succeeds; otherwise
    /// rolls back and returns false. A missing file counts as failure, and on success
    /// ProcessLotToDatabase deletes the file.
    /// </summary>
    public bool ExecuteSqlFile(DapperDBWorker dbSql, string fileName, int nbEnrParLot)
    {
        if (dbSql is null)
            throw new ArgumentNullException(nameof(dbSql));

        Stopwatch _sw = new();
        _sw.Start();
        _logger.LogInformation("EXECUTION D'UN FICHIER D'INSTRUCTIONS SQL");

        _logger.LogInformation("Début du traitement du fichier <{fileName}>.", fileName);

        var curDbDumpFile = _fileSystem.FileInfo.New(fileName);

        // Ouverture de la transaction pour ce fichier d'instructions SQL
        var idTran = dbSql.BeginTransaction(IsolationLevel.ReadCommitted);

        // Exécution du fichier d'instructions SQL
        var curResult = ProcessLotToDatabase(dbSql, curDbDumpFile, nbEnrParLot);

        _sw.Stop();

        // Gestion du résultat du traitement
        if (!curResult.Success)
        {
            dbSql.RollbackTransaction(idTran);
            _logger.LogError("Le fichier d'instructions SQL <{fileName}> comporte une erreur ! Le traitement va être interrompu.", fileName);
        }
        else
        {
            dbSql.CommitTransaction(idTran);
            // The count logged here is the number of file lines executed, not the number of rows
            // affected.
            _logger.LogInformation("FIN DE TRAITEMENT DU FICHIER -> [Durée : {Elapsed}, Nb instructions SQL : {Count}]", _sw.Elapsed.ToDurationString(), curResult.Count);
            return true;
        }

        _logger.LogError("FIN DE TRAITEMENT DU FICHIER -> [Durée : {Elapsed}, Nb Enr. : ## ERREUR ##]", _sw.Elapsed.ToDurationString());
        return false;
    }

    #endregion
    #region Méthodes privées agissant sur la base de données de l'Infocentre EDE

    private IcResult ModeLot_ReadInfocentre(IDataReader reader, Table curTbl, Instruction curInstr)
    {
        // Initialisation si besoin puis écriture dans le fichier
        // _params == null est la condition obligatoire pour le mode de rechargement sans transaction
        if (_params == null && !ModeLot_InitNewReadInfocentre(reader, curTbl, curInstr))
        {
            return IcResult.Failure;
        }

        string dbName = GetFormattedDatabaseName(new DBId(DatabaseTypeEnum.SqlServer, curTbl.BDLocale));

        SqlParameter[]? curParameters = null;
        System.Array.Resize(ref curParameters, _params!.Length);

        int nbEnrTotalTbl = 0;
        int iNbLigne = 0;

        // On commence un nouveau "USE" pour chaque début de traitement pour une nouvelle instruction
        _lotFile.WriteLine("USE " + dbName + ";");

        while (reader.Read())
        {
            var infocentreRecord = new StringBuilder();
            infocentreRecord.Append($"EXEC {curTbl.ProcedureChargement}");

            for (int i = 0; i <= reader.FieldCount - 1; i++)
            {
                infocentreRecord.Append(" @");
                infocentreRecord.Append(_params![i].NomChamp);
                infocentreRecord.Append('=');

                switch (_params[i].Type)
                {
                    case SqlDbType.Bit:
                    case SqlDbType.Int:
                    case SqlDbType.SmallInt:
                        // DBNull turns into an empty string, so it is written as NULL here, and a
                        // value whose text is exactly "NULL" is written as NULL too. The
                        // non-short-circuit | evaluates both tests.
                        if (string.IsNullOrEmpty(reader.GetValue(i).ToString()) | reader.GetValue(i).ToString() == "NULL")
                        {
                            infocentreRecord.Append("NULL");
                        }
                        else
                        {
                            infocentreRecord.Append(reader.GetValue(i));
                        }
                        break;
                    case SqlDbType.Decimal:
                        if (string.IsNullOrEmpty(reader.GetValue(i).ToString()) | reader.GetValue(i).ToString() == "NULL")
                        {
                            infocentreRecord.Append("NULL");
                        }
                        else
                        {
                            // Decimal text follows the current culture, so a comma used as decimal
                            // separator is replaced with a dot to form a SQL literal; for example
                            // 3,75 becomes 3.75.
                            infocentreRecord.Append(reader.GetValue(i).ToString()!.Replace(',', '.'));
                        }
                        break;
                    case SqlDbType.VarChar:
                        if (string.IsNullOrEmpty(reader.GetValue(i).ToString()) | reader.GetValue(i).ToString() == "NULL")
                        {
                            infocentreRecord.Append("NULL");
                        }
                        else
                        {
                            infocentreRecord.Append('\'');
                            // Single quotes inside strings are doubled, as SQL string literals
                            // require, so l'eau is written 'l''eau'.
                            infocentreRecord.Append(reader.GetValue(i).ToString()!.Replace("'", "''"));
                            infocentreRecord.Append('\'');
                        }
                        break;
                    case SqlDbType.DateTime:
                        if (string.IsNullOrEmpty(reader.GetValue(i).ToString()) | reader.GetValue(i).ToString() == "NULL")
                        {
                            infocentreRecord.Append("NULL");
                        }
                        else
                        {
                            infocentreRecord.Append('\'');
                            // Dates are written in quotes as the current culture's short date, a
                            // space and the long time, so the literal's layout follows the process
                            // culture.
                            infocentreRecord.Append(((DateTime)reader.GetValue(i)).ToShortDateString());
                            infocentreRecord.Append(' ');
                            infocentreRecord.Append(((DateTime)reader.GetValue(i)).ToLongTimeString());
                            infocentreRecord.Append('\'');
                        }
                        break;
                    // ModeLot_CreateMapping only produces Bit, Int, SmallInt, Decimal, VarChar and
                    // DateTime, so any other type here fails the instruction.
                    case SqlDbType.BigInt:
                    case SqlDbType.Binary:
                    case SqlDbType.Char:
                    case SqlDbType.Float:
                    case SqlDbType.Image:
                    case SqlDbType.Money:
                    case SqlDbType.NChar:
                    case SqlDbType.NText:
                    case SqlDbType.NVarChar:
                    case SqlDbType.Real:
                    case SqlDbType.UniqueIdentifier:
                    case SqlDbType.SmallDateTime:
                    case SqlDbType.SmallMoney:
                    case SqlDbType.Text:
                    case SqlDbType.Timestamp:
                    case SqlDbType.TinyInt:
                    case SqlDbType.VarBinary:
                    case SqlDbType.Variant:
                    case SqlDbType.Xml:
                    case SqlDbType.Udt:
                    case SqlDbType.Structured:
                    case SqlDbType.Date:
                    case SqlDbType.Time:
                    case SqlDbType.DateTime2:
                    case SqlDbType.DateTimeOffset:
                        _logger.LogError("Le type '{Type}' n'est pas pris en charge par la fonction <ModeLot_OnReadInfocentre(IDataReader reader)>.", _params[i].Type.ToString());
                        return IcResult.Failure;
                    default:
                        _logger.LogError("Le type '{Type}' n'est pas pris en charge par la fonction <ModeLot_OnReadInfocentre(IDataReader reader)>.", _params[i].Type.ToString());
                        return IcResult.Failure;
                }
                // Parameters are separated by a comma, and each one starts with a space, which
                // gives "@a=1, @b=2".
                if (i != reader.FieldCount - 1)
                {
                    infocentreRecord.Append(',');
                }
            }

            // audit 24042022 ajout departement
            if (curInstr.AvecDepartement)
            {
                // The department is appended after the source columns as one extra quoted
                // parameter named Departement.
                infocentreRecord.Append($", @Departement='{curInstr.Departement}'");
            }

            infocentreRecord.Append(';');

            try
            {
                _lotFile.WriteLine(infocentreRecord);

                nbEnrTotalTbl++;
                //on captive les logs MAIS en grindant par x enr pour près visualiser
                iNbLigne++;
                // Progress is logged every NBENRPARLOT rows.
                if (nbEnrTotalTbl % NBENRPARLOT == 0)
                {
                    _logger.LogInformation("{totalEnr} enregistrements chargées et intégrés dans le fichier.", nbEnrTotalTbl);
                }

                //flush le buffer writer
                if (iNbLigne > NBENRPARLOT)
                {
                    // iNbLigne must exceed NBENRPARLOT, so the writer is flushed every 1001 rows.
                    // The size on disk is then compared with FILEMAXSIZE GiB, which means the
                    // limit is only checked at these points.
                    _lotFile.Flush();
                    iNbLigne = 0;
                    //regarde si le fichier ne dépasse pas la taille max autorisée
                    var curFile = _fileSystem.FileInfo.New(_lotFileName);
                    if (curFile.Length > FILEMAXSIZE * Math.Pow(1024, 3))
                    {
                        _logger.LogError("Dans le cadre du traitement d'un chargement non transactionnel, la taille du fichier temporaire '{LotFileName}' a atteint le maximum autorisé ({FILE_MAX_SIZE} Go). Le traitement est annulé et le fichier a été supprimé.", _lotFileName, FILEMAXSIZE);
                        // Going over the limit fails the instruction. The file is then deleted by
                        // FreeDumpFile, because MajInstructionSqlAsync sets _lotFileCorrupted on
                        // this failure.
                        return IcResult.Failure;
                    }
                }
            }
            catch (IOException ex)
            {
                // Only write errors of type IOException are turned into failure here. Other
                // exceptions propagate to MajInstructionSqlAsync, which also fails the
                // instruction.
                _logger.LogError(ex, "Une exception s'est produite : {Message}", ex.Message);
                return IcResult.Failure;
            }
        }

        return new IcResult(true, nbEnrTotalTbl);
    }

    /// <summary>
    /// Runs the same checks as the transactional version but builds the mapping with
    /// ModeLot_CreateMapping.
    /// </summary>
    private bool ModeLot_InitNewReadInfocentre(IDataReader reader, Table curTbl, Instruction curInstr)
    {
        if (curTbl is null)
        {
            _logger.LogError("La table courante 'curTbl' n'est pas définie !");
            return false;
        }
        if (curInstr is null)
        {
            _logger.LogError("L'instruction courante 'curInstr' n'est pas définie !");
            return false;
        }

        string dbName = GetFormattedDatabaseName(new DBId(DatabaseTypeEnum.SqlServer, curTbl.BDLocale));
        var sProcChargement = dbName + "." + curTbl.ProcedureChargement;

        ModeLot_CreateMapping(reader, curInstr);

        if (_params == null)
            return false;

        _logger.LogInformation("Initialisation des variables de chargement -> Procédure stockée de chargement utilisée : {procChargement}", sProcChargement);
        _logger.LogInformation("Début du chargement des données et écriture des instructions du lot");

        return true;
    }

    private void ModeLot_CreateMapping(IDataReader reader, Instruction curInstr)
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

            // No extra slot is reserved for Departement, because the department is added as
            // literal text and not through _params.
            Array.Resize(ref _params, schemaTbl.Rows.Count);

            _logger.LogDebug("{Count} colonnes dans la table source.", schemaTbl.Rows.Count);

            foreach (DataRow colValues in schemaTbl.Rows)
            {
                SqlDbType curSqlType;
                int curLong = 0;
                SqlParamDef param;

                switch (colValues["DataType"].ToString())
                {
                    case "System.String":
                        curSqlType = SqlDbType.VarChar;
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
                // Entries are placed by ColumnOrdinal, so _params[i] matches reader column i in
                // ModeLot_ReadInfocentre.
                _params.SetValue(param, (int)colValues["ColumnOrdinal"]!);

                _logger.LogDebug("{ColumnName} : {DataType}({ColumnSize}) --> {typSQL}({iLongueur})", colValues["ColumnName"].ToString(), colValues["DataType"].ToString(), colValues["ColumnSize"].ToString(), Enum.GetName(typeof(SqlDbType), curSqlType), curLong);
            }
        }

    // En cas d'erreur d'affectation d'un type, le chargement de la table
    // est annulée car il n'est pas possible de la recharger
    Label_Failure:

        if (hasTypeError)
        {
            _logger.LogError("ERREUR DE MAPPAGE - Arrêt du traitement de la table !");
            _params = null;
            return;
        }

        // audit 04022022 ajout departement
        if (curInstr.AvecDepartement)
        {
            _logger.LogDebug("AJOUT SPECIAL --> Departement : Varchar(2)");
        }

        _logger.LogInformation("MAPPAGE TERMINE !");
    }

    /// <summary>
    /// Replays a dump file in chunks. Lines are collected until nbEnrParLot of them are gathered
    /// and then sent as one command, and the last USE seen is repeated at the head of the next
    /// chunk so that it runs in the right database. Example with nbEnrParLot 1000 and a 2,500-line
    /// file: chunks of 1000, 1000 and 500 counted lines, the second and third starting with the
    /// repeated USE, and a returned count of 2500. The file is deleted only when every chunk
    /// succeeds.
    /// </summary>
    private IcResult ProcessLotToDatabase(DapperDBWorker dbSql, IFileInfo file, int nbEnrParLot)
    {
        StringBuilder curSb = new StringBuilder();
        int iCounter;
        int iTotalEnr = 0;

        if (!file.Exists)
        {
            _logger.LogError("Le fichier d'instructions SQL <{fileName}> n'existe pas !", file.FullName);
            return IcResult.Failure;
        }

        try
        {
            using (var sr = new StreamReader(file.FullName))
            {
                iCounter = 0;

                // on enrgistre le use courant pour l'instruction et on le rejoue en début de tout fichier pour passer
                // d'une bd à l'autre
                string curCommandeUse = string.Empty;

                while (!sr.EndOfStream)
                {
                    var sLine = sr.ReadLine()!;

                    // Only lines starting with "USE " are remembered. The repeated USE is not
                    // counted, so the returned count equals the number of lines in the file.
                    if (sLine.StartsWith("USE "))
                    {
                        curCommandeUse = sLine;
                    }

                    curSb.AppendLine(sLine);
                    iCounter += 1;
                    if (iCounter == nbEnrParLot)
                    {
                        var tResult = ExecuteLotToDatabase(dbSql, curSb, iCounter);
                        if (tResult.Success)
                        {
                            iTotalEnr += iCounter;
                        }
                        else
                        {
                            // Leaving the using block disposes the reader before failure is
                            // returned, and the file stays on disk.
                            goto Label_Failure;
                        }

                        iCounter = 0;
                        curSb = new StringBuilder();
                        // If no USE line has been read yet, this adds an empty line instead.
                        curSb.AppendLine(curCommandeUse);
                    }

                }
                // The last partial chunk is sent after the loop. An empty file sends nothing,
                // returns a count of zero and is still deleted.
                if (iCounter > 0)
                {
                    var tResult = ExecuteLotToDatabase(dbSql, curSb, iCounter);
                    if (tResult.Success)
                    {
                        iTotalEnr += iCounter;
                    }
                    else
                    {
                        goto Label_Failure;
                    }
                }
            }
            if (file.Exists)
            {
                file.Delete();
            }

            return new IcResult(true, iTotalEnr);
        }
        catch (Exception ex)
        {
            // Any exception, including one thrown while a chunk runs, is logged and returned as
            // failure, and the file is kept.
            _logger.LogError(ex, "Une exception s'est produite dans le traitement du fichier d'instructions SQL <{fileName}> : {Message}", file.FullName, ex.Message);
            return IcResult.Failure;
        }

    Label_Failure:

        return IcResult.Failure;
    }

    /// <summary>
    /// Sends the whole chunk text as a single command, with no parameters, no transaction and a
    /// 21600-second (six-hour) timeout.
    /// </summary>
    private IcResult ExecuteLotToDatabase(DapperDBWorker dbSql, StringBuilder sql, int iNbCommandesSql)
    {
        Stopwatch sw = new Stopwatch();
        sw.Start();

        var sqlCmdLot = new CommandDefinition(sql.ToString(), null, null, 21600, null, CommandFlags.Buffered);

        int iNbEnrModif = dbSql.Execute(sqlCmdLot);

        sw.Stop();

        // A negative count from Execute is treated as failure. On success the count is rows
        // affected, which ProcessLotToDatabase ignores in favour of its own line count.
        if (iNbEnrModif >= 0)
        {
            _logger.LogInformation("Execution d'un lot de commandes SQL -> Durée : {Elapsed}, Nb Com. SQL : {iNbCommandesSql}, Nb enr. affectés : {iNbEnrAffected}", sw.Elapsed.ToDurationString(), iNbCommandesSql, iNbEnrModif);
        }
        else
        {
            _logger.LogError("Echec lors de l'execution d'un lot de commandes SQL.");
            return IcResult.Failure;
        }

        return new IcResult(true, iNbEnrModif);
    }

    #endregion

    #region Gestion du fichier sql (Rollback)

    /// <summary>
    /// Releases the batch writer and deletes the dump file only when _lotFileCorrupted is set, so
    /// after a failed replay the file stays on disk. A second call finds _lotFile null and skips
    /// the dispose.
    /// </summary>
    private void FreeDumpFile()
    {
        if (_lotFile != null)
        {
            _lotFile.Dispose();
            _lotFile = null!;
        }

        // si le traitement a échoué, on met un flag pour supprimer le fichier !
        if (_lotFileCorrupted && !string.IsNullOrEmpty(_lotFileName))
        {
            var curFile = _fileSystem.FileInfo.New(_lotFileName);
            if (curFile.Exists)
            {
                curFile.Delete();
            }
        }
    }

    #endregion


    #region Outils

    private string GetFormattedDatabaseName(DBId dbUid)
    {
        var dbName = _dbStore.DatabaseName(dbUid);
        // As a side effect, the name is recorded for the final shrink; for each id the first name
        // found is kept. The returned name is bracketed, so Base becomes [Base].
        _affectedDatabases.TryAdd(dbUid, dbName);

        return "[" + dbName + "]";
    }

    /// <summary>
    /// Builds the UPDATE of NbEnr, TpsExec, DtMaj and UMaj for one row of majic.ELEMENTS,
    /// majic.TABLES or majic.INSTRUCTIONS, chosen by tblType. Values are written into the text, so
    /// nbEnr 120 and ticks 5000000 give "NbEnr=120, TpsExec=5000000".
    /// </summary>
    private static string GetUpdateStatSql(TypeTableStats tblType, int tblId, int? nbEnr, long? tpsExec, UserId userId)
    {
        // A null tpsExec writes the literal NULL, while a null nbEnr makes .Value throw
        // InvalidOperationException.
        string sTpsExec = "NULL";
        if (tpsExec != null)
        { sTpsExec = tpsExec.Value.ToString(); }

        var sqlUpdtText = tblType switch
        {
            TypeTableStats.Element => $"UPDATE majic.ELEMENTS \n                                         SET NbEnr={nbEnr!.Value}, TpsExec={sTpsExec}, \n                                             DtMaj=GETDATE(), UMaj = {userId.UsrId}\n                                         WHERE Id={tblId};",
            TypeTableStats.Table => $"UPDATE majic.TABLES \n                                       SET NbEnr={nbEnr!.Value}, TpsExec={sTpsExec}, \n                                           DtMaj=GETDATE(), UMaj = {userId.UsrId}\n                                       WHERE Id={tblId};",
            TypeTableStats.Instruction => $"UPDATE majic.INSTRUCTIONS \n                                             SET NbEnr={nbEnr!.Value}, TpsExec={sTpsExec}, \n                                                 DtMaj=GETDATE(), UMaj = {userId.UsrId}\n                                             WHERE Id={tblId};",
            _ => throw new InvalidOperationException(CA_ReloadProcess_Infocentre.InfocentreLoader_GetUpdateStatSql_InvalidOperationException.ToFormatInvariant(tblType)),
        };
        // The multi-line template is passed through Flatten before it is returned.
        return sqlUpdtText.Flatten();
    }


    #endregion

    #region Outils handler d'erreurs

    /// <summary>
    /// Result of each load step: Success with a row or line count, or Failure with a count of -1.
    /// </summary>
    private class IcResult
    {
        public IcResult(bool success, int count)
        {
            Success = success;
            Count = count;
        }

        /// <summary>
        /// Each access creates a new failure instance.
        /// </summary>
        public static IcResult Failure => new(success: false, count: -1);

        public bool Success { get; init; }
        public int Count { get; init; }
    }

    #endregion

    #region Dispose

    /// <summary>
    /// Calls the private Dispose(true), which frees the batch writer and deletes a dump file that
    /// is flagged as corrupted.
    /// </summary>
    public void Dispose()
    {
        // Ne changez pas ce code. Placez le code de nettoyage dans la méthode 'Dispose(bool disposing)'
        Dispose(disposing: true);
        GC.SuppressFinalize(this);
    }

    #endregion
}
