' Reloads local SQL Server tables from remote infocentre databases. TraitementMaj selects the
' programmations and runs MajElement for each element. MajElement calls MajTable for each table,
' which clears the table and calls MajInstructionSql for each source query. The row callbacks of
' MajInstructionSql map the reader schema on the first row, then feed every row to the table's
' loading procedure. In transactional mode rows go straight to the target inside one transaction
' per element; in lot mode they become EXEC lines in a dump file that ProcessLotToDatabase replays
' in batches. Shared fields carry the current table, instruction, mapping and file between calls,
' so one instance handles one element at a time.
Imports Lordaren.Elevage.Objets
Imports GallaTor.Common
Imports GallaTor.Data
Imports GallaTor.Data.Common
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports System.Data.Common
Imports Microsoft.Data.SqlClient

Imports Lordaren.Belterex.Data
Imports Lordaren.Core.Data
Imports Lordaren.Core.Process
Imports Lordaren.Elevage.Objets.MajIC
Namespace Global.Lordaren.Elevage.Process.MajIC
''' <summary>
''' Service de mise à jour du réseau à partir des infocentres.
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class InfocentreLoader
    Implements IDisposable

#Region " Constantes "

    ''' <summary>
    ''' Repertoire de dump
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _DUMP_DIRECTORY As String = "C:\SQL_Dump\"

    ''' <summary>
    ''' Taille maximum du fichier ( en Go )
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _FILE_MAX_SIZE As Integer = 6

    ''' <summary>
    ''' Repertoire de dump
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property DumpDirectory As String
        Get
            ' Same folder the lot files are written to: each element loaded in lot mode gets a
            ' file named dump_ followed by its title and .sql here.
            Return _DUMP_DIRECTORY
        End Get
    End Property

#End Region

#Region " Types privés "

    ''' <summary>
    ''' Structure représentant un article des tables SQL_TYPES_DEFINITION et SQL_PARAM_ORACLE_TYPE
    ''' </summary>
    ''' <remarks></remarks>
    Private Structure SqlParamDef
        ''' <summary>
        ''' Source column name read from the reader schema; it becomes the loading procedure's
        ''' parameter name, prefixed with @ in the lot-mode EXEC text.
        ''' </summary>
        Dim NomChamp As String
        ''' <summary>
        ''' SQL Server type chosen by the mapping from the column's .NET type; the mapping only ever
        ''' produces VarChar, Int, SmallInt, Decimal, DateTime and Bit.
        ''' </summary>
        Dim [Type] As SqlDbType
        ''' <summary>
        ''' Set only for VarChar, from the schema ColumnSize; it stays 0 for every other type and is
        ''' passed as the SqlParameter size in transactional mode.
        ''' </summary>
        Dim Longueur As Integer
    End Structure


#End Region

#Region " Variables privées "

    ''' <summary>
    ''' Table being loaded. MajInstructionSql sets it before the reader starts, because the row
    ''' callbacks receive only the reader and need it to find the loading procedure.
    ''' </summary>
    Private _CurrentTbl As Table
    ''' <summary>
    ''' Instruction being read; the row callbacks consult it for AvecDepartement and Departement.
    ''' </summary>
    Private _CurrentInstr As InstructionSql
    ''' <summary>
    ''' Column mapping for the current reader, indexed by ColumnOrdinal. MajInstructionSql resets it
    ''' to Nothing before each instruction, so the first row of every reader rebuilds it. A failed
    ''' mapping leaves it Nothing, which makes the callback return False.
    ''' </summary>
    Private _Params() As SqlParamDef
    ''' <summary>
    ''' Dump file of the element being processed in lot mode. MajElement opens it; MajElement,
    ''' MajTable, MajInstructionSql and ModeLot_OnReadInfocentre write to it; it is closed before
    ''' replay or on rollback.
    ''' </summary>
    Private _LotFile As System.IO.StreamWriter
    Private _LotFileName As String
    ''' <summary>
    ''' Rows written since the last flush; reset to 0 at the start of each element and each time it
    ''' reaches _NbEnrParLot.
    ''' </summary>
    Private _LotNbInstructions As Integer
    ''' <summary>
    ''' Set when a source read fails; MajElement's lot-mode rollback then deletes the dump file
    ''' instead of leaving it on disk.
    ''' </summary>
    Private _LotFileCorrupted As Boolean
    ''' <summary>
    ''' Target database worker used by every step. Statements sent through it between
    ''' BeginTransaction and the commit or rollback belong to the element's transaction.
    ''' ExecuteSqlFile replaces it with a fresh instance.
    ''' </summary>
    Private _SQLServ As BelterexDataWorker = BelterexDataWorker.NewInstance
    ''' <summary>
    ''' SQL to run after an element's transaction is committed: an index DISABLE and REBUILD pair
    ''' for each table loaded in transactional mode. Recreated empty at the start of each element.
    ''' </summary>
    Private _ElementAfterCommitActions As List(Of String)

    ''' <summary>
    ''' Batch size shared by two mechanisms: how many rows ModeLot_OnReadInfocentre writes between a
    ''' flush and size check, and how many statement lines ProcessLotToDatabase groups into one
    ''' command. TraitementMaj sets it to 1000; ExecuteSqlFile takes it from its argument.
    ''' </summary>
    Private _NbEnrParLot As Integer

#End Region

#Region " Evènements "

    ''' <summary>
    ''' Evènement déclenché lors de l'intialisation du processus de traitement des éléments dans l'infocentre.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TraitementMajStarted As EventHandler(Of RefProgrammeEventArgs)
    ''' <summary>
    ''' Raised once per TraitementMaj call after the programme check passes and before the
    ''' programmations are searched; it is not raised when prog is Nothing.
    ''' </summary>
    Private Sub OnTraitementMajStarted(ByVal e As RefProgrammeEventArgs)
        RaiseEvent TraitementMajStarted(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque le processus de traitement des éléments dans l'infocentre s'est terminé sans erreur. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TraitementMajFinished As EventHandler(Of LoadInfocentreFinishedEventArgs)
    ''' <summary>
    ''' Raised only when the run reaches its end, with the total and error counts from the bilan; an
    ''' empty selection returns before this point.
    ''' </summary>
    Private Sub OnTraitementMajFinished(ByVal e As LoadInfocentreFinishedEventArgs)
        RaiseEvent TraitementMajFinished(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lors de l'intialisation du traîtement d'un élément
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ElementMajIntialize As EventHandler(Of ElementEventArgs)
    ''' <summary>
    ''' Element events fire in the order Intialize, Started, then Finished or Error. An element
    ''' rejected for its reload mode, or whose dump file cannot be opened, gets Intialize only.
    ''' </summary>
    Private Sub OnElementMajIntialize(ByVal e As ElementEventArgs)
        RaiseEvent ElementMajIntialize(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lors de la mise à jour d'un élément
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ElementMajStarted As EventHandler(Of ElementEventArgs)
    Private Sub OnElementMajStarted(ByVal e As ElementEventArgs)
        RaiseEvent ElementMajStarted(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque la mise à jour de l'élément s'est terminée.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ElementMajFinished As EventHandler(Of ElementEventArgs)
    Private Sub OnElementMajFinished(ByVal e As ElementEventArgs)
        RaiseEvent ElementMajFinished(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque une erreur se produit lors du traîtement de la mise à jour de l'élément
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ElementMajError As EventHandler(Of ElementEventArgs)
    Private Sub OnElementMajError(ByVal e As ElementEventArgs)
        RaiseEvent ElementMajError(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lors de l'intialisation du traitement des données de la table
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TableMajIntialize As EventHandler(Of TableEventArgs)
    ''' <summary>
    ''' Table events follow the same order: Intialize, Started, then Finished or Error. MajTable
    ''' raises Error on every path that reaches its Rollback label.
    ''' </summary>
    Private Sub OnTableMajIntialize(ByVal e As TableEventArgs)
        RaiseEvent TableMajIntialize(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lors de la mise à jour d'une table
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TableMajStarted As EventHandler(Of TableEventArgs)
    Private Sub OnTableMajStarted(ByVal e As TableEventArgs)
        RaiseEvent TableMajStarted(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque la mise à jour de la table s'est terminée.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TableMajFinished As EventHandler(Of TableEventArgs)
    Private Sub OnTableMajFinished(ByVal e As TableEventArgs)
        RaiseEvent TableMajFinished(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque une erreur se produit lors du traîtement de la mise à jour de la table
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TableMajError As EventHandler(Of TableEventArgs)
    Private Sub OnTableMajError(ByVal e As TableEventArgs)
        RaiseEvent TableMajError(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lors de l'intialisation du traitement de l'instruction SQL
    ''' </summary>
    ''' <remarks></remarks>
    Public Event InstructionSqlMajIntialize As EventHandler(Of InstructionSqlEventArgs)
    ''' <summary>
    ''' Instruction events: Intialize, then Started once a connection is chosen, then Finished or
    ''' Error. A connection code that is undefined or unknown raises Error without Started.
    ''' </summary>
    Private Sub OnInstructionSqlMajIntialize(ByVal e As InstructionSqlEventArgs)
        RaiseEvent InstructionSqlMajIntialize(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lors de la mise à jour d'une table à partir de l'instruction SQL
    ''' </summary>
    ''' <remarks></remarks>
    Public Event InstructionSqlMajStarted As EventHandler(Of InstructionSqlEventArgs)
    Private Sub OnInstructionSqlMajStarted(ByVal e As InstructionSqlEventArgs)
        RaiseEvent InstructionSqlMajStarted(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque la mise à jour de la table s'est terminée suite à l'instruction SQL.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event InstructionSqlMajFinished As EventHandler(Of InstructionSqlEventArgs)
    Private Sub OnInstructionSqlMajFinished(ByVal e As InstructionSqlEventArgs)
        RaiseEvent InstructionSqlMajFinished(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque une erreur se produit lors du traîtement de la mise à jour de la table.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event InstructionSqlMajError As EventHandler(Of InstructionSqlEventArgs)
    Private Sub OnInstructionSqlMajError(ByVal e As InstructionSqlEventArgs)
        RaiseEvent InstructionSqlMajError(Me, e)
    End Sub


    ''' <summary>
    ''' Evènement déclenché lorsque l'execution du lot d'instructions SQL a commencée.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event LotSqlProcessStarted As EventHandler
    Private Sub OnLotSqlProcessStarted(ByVal e As EventArgs)
        RaiseEvent LotSqlProcessStarted(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque l'execution du lot d'instructions SQL est terminée.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event LotSqlProcessFinished As EventHandler
    Private Sub OnLotSqlProcessFinished(ByVal e As EventArgs)
        RaiseEvent LotSqlProcessFinished(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lors de la mise à jour du travail d'execution du lot d'instructions SQL.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event LotSqlProcessUpdated As EventHandler(Of LotSqlProcessEventArgs)
    ''' <summary>
    ''' Carries the number of full batches found in the first pass and the number executed so far;
    ''' the trailing partial batch runs without an update.
    ''' </summary>
    Private Sub OnLotSqlProcessUpdated(ByVal e As LotSqlProcessEventArgs)
        RaiseEvent LotSqlProcessUpdated(Me, e)
    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque une erreur s'est produit lors de l'execution d'un infocentre.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event LotSqlProcessError As EventHandler
    ''' <summary>
    ''' Raised when a batch fails; ProcessLotToDatabase then returns -1 and leaves the dump file on
    ''' disk.
    ''' </summary>
    Private Sub OnLotSqlProcessError(ByVal e As EventArgs)
        RaiseEvent LotSqlProcessError(Me, e)
    End Sub

#End Region

#Region " Méthodes publiques "


    ''' <summary>
    ''' Methode : Traitement complet des données de l'infocentre grâce au programme du référentiel donné en paramètre 
    ''' </summary>
    ''' <param name="idProgramme">ID du programme.</param>
    ''' <remarks></remarks>
    Public Function TraitementMaj(ByVal idProgramme As String) As BilanTraitement
        ' Loads the programme by its ID and delegates; if Load returns Nothing, the other overload
        ' reports it and returns Nothing.
        Return TraitementMaj(RefProgramme.Load(idProgramme))
    End Function

    ''' <summary>
    ''' Methode : Traitement complet des données de l'infocentre grâce au programme du référentiel donné en paramètre 
    ''' </summary>
    ''' <param name="prog">Programme à utiliser pour la mise à jour.</param>
    ''' <remarks></remarks>
    Public Function TraitementMaj(ByVal prog As RefProgramme) As BilanTraitement

        Dim bilan As BilanTraitement
        Dim progs As ProgrammationCollection

        ' Fixes the lot-mode batch size for this run: rows are flushed and size-checked every 1000
        ' rows, and the dump file is replayed in groups of 1000 statement lines.
        _NbEnrParLot = 1000

        ' With no programme nothing is loaded, no event is raised and the caller gets Nothing
        ' rather than an empty bilan.
        If prog Is Nothing Then
            UserMessage.MessageCritical("Programme de mise à jour non défini !", "Le programme à utiliser pour la mise à jour n'est pas défini !")
            Return Nothing
        End If

        ' Création du bilan de traitement
        bilan = New BilanTraitement(prog)

        ' DEBUT DU TRAITEMENT
        OnTraitementMajStarted(New RefProgrammeEventArgs(prog))
        MessageLogger.Logger(LogMode.SummaryPlusPerCent, "Lancement de la mise à jour : Programme = {0} ({1})", prog.IdProgramme, prog.Description)

        ' Chargement des éléments à mettre à jour
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Recherche des éléments à mettre à jour")

        ' Current user, used only to filter the programmations of the on-demand programme.
        Dim _LordarenUser As New Progs.Objets.Security.LordarenUser()
        ' Programme DI loads the programmations of the current user name with False as the last
        ' argument; every other programme loads them with True and no user filter.
        If prog.IdProgramme = "DI" Then 'Programme "A la demande" et pas par utilisateur
            progs = ProgrammationCollection.Load(prog, _LordarenUser.NomUtilisateur, False)
        Else
            progs = ProgrammationCollection.Load(prog, True)
        End If


        MessageLogger.Logger(LogMode.Summary, "{0} éléments(s) sélectionné(s)", progs.Count)

        ' Vérification du nombre d'éléments à charger
        If progs.Count = 0 Then
            ' An empty selection returns the new bilan with no element, skips the database
            ' maintenance and raises no finished event.
            UserMessage.MessageWarning("AUCUN ELEMENT A CHARGER !", "Aucun élément n'a été sélectionné. Veuillez sélectionner au moins un élément.")
            Return bilan
        End If

        ' Chargement des éléments
        MessageLogger.Logger(LogMode.SummaryPlusPlusPlus, "DEBUT : TRAITEMENT DE CHARGEMENT")

        ' Elements run one after another; a failed element is still added to the bilan and the
        ' loop goes on with the next one.
        For Each prg As Programmation In progs
            Dim elem As ElementTraite = MajElement(prg.Element)
            bilan.Elements.Add(elem)
            ' Programmations with code NX are deleted and saved once their element ends with
            ' FinOk; other codes, and NX ones whose element failed, stay in the database.
            If elem.FinOk And prg.CodeProgramme = "NX" Then
                prg.Delete()
                prg.SaveToDatabase()
            End If
        Next

        ' Maintenance de la base de données
        MessageLogger.Logger(LogMode.SummaryPlusPlusCrLf, "OPERATION DE MAINTENANCE DE LA BASE DE DONNEES")
        ' Both shrink commands run outside any transaction with a 1800-second timeout after all
        ' elements, whatever their outcome; their results are not checked.
        _SQLServ.ExecuteNonQueryNotTransactionnal(CommandType.Text, "DBCC SHRINKDATABASE (EDE);", 1800)
        _SQLServ.ExecuteNonQueryNotTransactionnal(CommandType.Text, "DBCC SHRINKDATABASE (INTER_SERVICES);", 1800)

        ' FIN DE TRAITEMENT DES ELEMENTS
        bilan.FinTraitement(DateTime.Now)

        ' The closing message and TraitementMajFinished use the bilan after FinTraitement has
        ' stamped the end time.
        MessageLogger.Logger(LogMode.SummaryPlusPlusCrLf, "MESSAGE DE FIN DE TRAITEMENT")
        UserMessage.MessageInformation("Mise à jour terminée !", bilan.MessageFinTraitement)
        MessageLogger.Logger(LogMode.SummaryPlusPlusPlus, "FIN : TRAITEMENT DE CHARGEMENT")
        OnTraitementMajFinished(New LoadInfocentreFinishedEventArgs(bilan.NombreTotal, bilan.NombreErreur))

        Return bilan

    End Function

    ''' <summary>
    ''' Runs one element: opens a transaction or a dump file, runs ProcGlobaleDebut, MajTable for
    ''' each table and ProcGlobaleFin, then commits or replays the file, saves statistics and runs
    ''' the post-commit index work. Any failure jumps to Rollback. The returned ElementTraite is
    ''' marked successful only by ProcessTraitementOk at the end of the normal path; every other
    ''' exit returns it as created.
    ''' </summary>
    Private Function MajElement(ByVal elem As Element) As ElementTraite
        Dim result As QueryResult
        Dim dureeProc As Stopwatch = New Stopwatch
        Dim dureeTotale As Stopwatch = New Stopwatch
        ' Stays Guid.Empty in lot mode; only the transactional path uses it to commit or roll
        ' back.
        Dim transID As Guid = Guid.Empty
        ' -1 stands for both an unknown count and a failed table; after the loop it holds the
        ' count of the last table only.
        Dim nbEnr As Integer = -1
        Dim bilan As ElementTraite

        bilan = New ElementTraite(elem)

        OnElementMajIntialize(New ElementEventArgs(elem))
        MessageLogger.Logger(LogMode.SummaryPlusPlusCrLf, "Traitement de l'élément '{0} ({1})'", elem.Titre, elem.IdElement)

        ' Démarrage du chronometre TOTAL
        dureeTotale.Start()

        ' Must be reset for each element: MajTable appends to it, and the post-commit step runs
        ' whatever it holds.
        _ElementAfterCommitActions = New List(Of String)() ' réinitialisation de la liste des actions post-commit

        ' Initialisation du traitement sur mode transactionnel ou non transactionnel
        Select Case elem.ModeRechargement
            ' All SQL of the element (start procedure, clearing, row inserts and end procedure)
            ' then runs inside this one transaction, so a failure anywhere undoes the whole
            ' element.
            Case ModeRechargement.Transactionnel
                MessageLogger.Logger(LogMode.SummaryPlusPlus, "Mode de rechargement utilisé")
                MessageLogger.Logger(LogMode.Summary, "Mode transactionnel")

                ' BEGIN TRANSACTION
                transID = _SQLServ.BeginTransaction(IsolationLevel.ReadUncommitted, True)

            ' In lot mode nothing reaches the target until the end: every statement is appended to
            ' a file, which is replayed after all tables have been read.
            Case ModeRechargement.ParLotNonTransactionnel
                MessageLogger.Logger(LogMode.SummaryPlusPlus, "Mode de rechargement utilisé")
                MessageLogger.Logger(LogMode.Summary, "Mode lot non transactionnel")

                Try
                    ' Ouverture du fichier de lot
                    _LotFileName = _DUMP_DIRECTORY & "dump_" & elem.Titre & ".sql"
                    ' Example: title Bovins gives C:\SQL_Dump\dump_Bovins.sql. The folder is
                    ' created if absent, and an existing file of the same name is overwritten
                    ' because append is False.
                    Dim f As New System.IO.FileInfo(_LotFileName)
                    Dim dir As System.IO.DirectoryInfo = f.Directory
                    If Not dir.Exists Then System.IO.Directory.CreateDirectory(dir.FullName)
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Ouverture du fichier <{0}> de stockage des instructions.", _LotFileName)
                    _LotFile = New System.IO.StreamWriter(_LotFileName, False)
                    ' Counters restart for each element, so neither the flush cadence nor the
                    ' corruption flag carries over from the previous element.
                    _LotNbInstructions = 0
                    _LotFileCorrupted = False
                    MessageLogger.Logger(LogMode.Summary, "TERMINE")
                Catch ex As System.IO.IOException
                    ' Only IO exceptions are caught here; the element ends without Started or
                    ' Error events and the bilan stays unmarked.
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageException(ex)
                    Return bilan
                End Try

            ' Elements with no reload mode, or an unknown one, end here before any database work
            ' and before any event other than Intialize.
            Case ModeRechargement.NonDefini
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour l'élément n°{0} !", elem.IdElement)
                Return bilan

            Case Else
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de l'élément n°{0} !", elem.IdElement, elem.ModeRechargement)
                Return bilan

        End Select

        ' DEBUT DU TRAITEMENT DE CHARGEMENT DES DONNEES
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Démarrage du traitement pour l'élément '{0} ({1})'", elem.Titre, elem.IdElement)
        OnElementMajStarted(New ElementEventArgs(elem))

        ' CHARGEMENT ET EXECUTION DE LA PROCEDURE STOCKEE GLOBALE DE DEBUT !
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Recherche si une procédure stockée est à executer en premier lieu")
        ' The global start procedure is optional. In transactional mode it runs at once with a
        ' 3600-second timeout; in lot mode its EXEC line is the first one in the file, so it runs
        ' before every table statement.
        If String.IsNullOrEmpty(elem.ProcGlobaleDebut) Then
            MessageLogger.Logger(LogMode.Summary, "NON")
        Else
            MessageLogger.Logger(LogMode.Summary, "OUI")
            Select Case elem.ModeRechargement
                Case ModeRechargement.Transactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Chargement et execution de la procédure stockée : " & elem.ProcGlobaleDebut.Trim)
                    dureeProc.Start()
                    result = _SQLServ.ExecuteNonQuery(CommandType.StoredProcedure, elem.ProcGlobaleDebut.Trim, 3600)
                    dureeProc.Stop()
                    If result.Success Then
                        MessageLogger.Logger(LogMode.Summary, "[OK -> Durée : {0}, Nb Enr. : {1}]", dureeProc.Elapsed.ToDurationString(), result.NbRecords)
                    Else
                        UserMessage.MessageCritical("Erreur de mise à jour d'un élément !", "Echec lors de l'execution de la procédure stockée <{0}>", elem.ProcGlobaleDebut.Trim)
                        ' Jumps to the shared Rollback label, which rolls back the transaction
                        ' opened above.
                        GoTo Rollback
                    End If
                    Exit Select

                Case ModeRechargement.ParLotNonTransactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Ajout au lot de la procédure stockée : {0}", elem.ProcGlobaleDebut.Trim)
                    ' WriteLine fills {0} with the trimmed name, so a procedure named dbo.P gives
                    ' the line EXEC dbo.P;.
                    _LotFile.WriteLine("EXEC {0};", elem.ProcGlobaleDebut.Trim)
                    _LotFile.Flush()
                    Exit Select

                Case ModeRechargement.NonDefini
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour l'élément n°{0} !", elem.IdElement)
                    Return bilan

                Case Else
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de l'élément n°{0} !", elem.IdElement, elem.ModeRechargement)
                    Return bilan
            End Select
        End If

        ' INITIALISATION DES TABLES A TRAITER
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Recherche des tables à traiter pour cet élement")
        MessageLogger.Logger(LogMode.Summary, "{0} table(s) trouvée(s)", elem.Tables.Count)

        ' Tables are processed in collection order; the first one that returns -1 aborts the
        ' element, and later tables are not touched.
        For Each tb As Table In elem.Tables
            nbEnr = -1

            ' CHARGEMENT DES TABLES
            nbEnr = MajTable(tb, elem)

            ' TRAITEMENT DE L'ERREUR 
            If nbEnr = -1 Then
                UserMessage.MessageCritical("Erreur de mise à jour d'un élément !", "Echec lors de la mise à jour de la table <{0}>", tb.TitreTable)
                GoTo Rollback
            End If
        Next

        ' FIN DU TRAITEMENT DES TABLES

        If elem.Tables.Count > 1 Then ' ==> RAZ si il y plus d'une table à traiter - Le chronomètre correspond aux durées cumulées des tables
            ' Example: with two tables returning 300 and 500, nbEnr holds 500 after the loop and
            ' is set to -1 here, so the saved statistic, the log and the bilan show -1; with a
            ' single table they show its count.
            nbEnr = -1
        End If

        ' Restarts the procedure stopwatch, so the end procedure is timed on its own.
        dureeProc.Reset()

        ' CHARGEMENT ET EXECUTION DE LA PROCEDURE STOCKEE GLOBALE DE FIN !
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Recherche si une procédure stockée est à executer en dernier lieu")
        ' Same handling as the start procedure, except that in lot mode its EXEC line comes after
        ' every table's statements.
        If String.IsNullOrEmpty(elem.ProcGlobaleFin) Then
            MessageLogger.Logger(LogMode.Summary, "NON")
        Else
            MessageLogger.Logger(LogMode.Summary, "OUI")
            Select Case elem.ModeRechargement
                Case ModeRechargement.Transactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Chargement et execution de la procédure stockée : {0}", elem.ProcGlobaleFin.Trim)
                    dureeProc.Start()
                    result = _SQLServ.ExecuteNonQuery(CommandType.StoredProcedure, elem.ProcGlobaleFin.Trim, 3600)
                    dureeProc.Stop()
                    If result.Success Then
                        MessageLogger.Logger(LogMode.Summary, "[OK -> Durée : {0}, Nb Enr. : {1}]", dureeProc.Elapsed.ToDurationString, result.NbRecords)
                    Else
                        UserMessage.MessageCritical("Erreur de mise à jour d'un élément !", "Echec lors de l'execution de la procédure stockée <{0}>", elem.ProcGlobaleFin.Trim)
                        GoTo Rollback
                    End If
                    Exit Select

                Case ModeRechargement.ParLotNonTransactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Ajout au lot de la procédure stockée : {0}", elem.ProcGlobaleFin.Trim)
                    _LotFile.WriteLine("EXEC {0};", elem.ProcGlobaleFin.Trim)
                    _LotFile.Flush()
                    Exit Select

                Case ModeRechargement.NonDefini
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour l'élément n°{0} !", elem.IdElement)
                    GoTo Rollback

                Case Else
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de l'élément n°{0} !", elem.IdElement, elem.ModeRechargement)
                    GoTo Rollback

            End Select
        End If

        ' Traîtement de fin : COMMIT ou FICHIER ==> TABLE DE LOG
        dureeProc.Reset()
        ' Transactional mode commits all the element's work at once; lot mode closes the file and
        ' replays it through _SQLServ.
        Select Case elem.ModeRechargement
            Case ModeRechargement.Transactionnel
                ' COMMIT DE LA TRANSACTION
                _SQLServ.CommitTransaction(transID)

            Case ModeRechargement.ParLotNonTransactionnel
                ' On execute le fichier et vide la table de BlockInsert
                _LotFile.Close()
                ' The writer is closed before replay so ProcessLotToDatabase reads the complete
                ' file; ProcessLotToDatabase deletes the file only when every batch succeeds.
                MessageLogger.Logger(LogMode.SummaryPlusPlus, "Chargement et execution des instruction du fichier <{0}>", _LotFileName)
                dureeProc.Start()
                Dim nbcom As Integer = ProcessLotToDatabase(_LotFileName)
                dureeProc.Stop()
                ' nbcom is the number of full batches, not of statements: with 1000 lines per
                ' batch and 2500 lines in the file it is 2.
                If nbcom <> -1 Then
                    MessageLogger.Logger(LogMode.Summary, "[OK -> Durée : {0}, Nb Com. SQL : {1}]", dureeProc.Elapsed.ToDurationString, nbcom)
                Else
                    MessageLogger.Logger(LogMode.Summary, "Erreur !")
                    ' On a failed replay, Rollback closes the writer again and keeps the file
                    ' unless an instruction had marked it corrupted.
                    GoTo Rollback
                End If


            Case ModeRechargement.NonDefini
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour l'élément n°{0} !", elem.IdElement)
                Return bilan

            Case Else
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de l'élément n°{0} !", elem.IdElement, elem.ModeRechargement)
                Return bilan
        End Select

        ' The total time runs from before the start procedure to the end of the commit or replay.
        dureeTotale.Stop()

        ' ENREGISTREMENT DES STATISTIQUES 
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Mise à jour des statistiques de cet élément")
        ' Element statistics are saved after the commit or replay; nbEnr may be -1 for elements
        ' with several tables.
        With elem
            .TicksExecution = dureeTotale.Elapsed.Ticks
            .NombreEnregristrements = nbEnr
            .DateMajOk = DateTime.Now
            .SaveToDatabase()
        End With
        MessageLogger.Logger(LogMode.Summary, "[OK]")

        ' In lot mode MajTable writes the index statements into the file instead, so this list has
        ' entries only for transactional elements. Each entry runs outside the transaction with a
        ' 1800-second timeout, and its result is not checked.
        If _ElementAfterCommitActions.Count > 0 Then ' Les actions post-commit ne sont exécutés que si l'element possède au moins une table qui a été chargée avec succès.
            ' ALTER INDEX ALL ON table REBUILD/ALTER
            MessageLogger.Logger(LogMode.SummaryPlusPlus, "Opération de maintenance post-chargement de l'élément <{0}>.", elem.Titre)
            For Each sql As String In _ElementAfterCommitActions
                _SQLServ.ExecuteNonQueryNotTransactionnal(CommandType.Text, sql, 1800)
            Next
            MessageLogger.Logger(LogMode.Summary, "Terminé")
        End If

        MessageLogger.Logger(LogMode.SummaryPlusPlusCrLf, "FIN DE TRAITEMENT DE L'ELEMENT <{0}> | Durée : {1}, Nb Enr. : {2}", elem.Titre, dureeTotale.Elapsed.ToDurationString(), nbEnr)
        OnElementMajFinished(New ElementEventArgs(elem))

        ' Only this path marks the bilan as successful, with the total duration and the record
        ' count.
        bilan.ProcessTraitementOk(dureeTotale.Elapsed, nbEnr)
        Return bilan

Rollback:
        ' Reached by GoTo from any failure after the reload mode was set up.
        Select Case elem.ModeRechargement
            Case ModeRechargement.Transactionnel

                ' ROLLBACK DE LA TRANSACTION
                _SQLServ.RollbackTransaction(transID)

            Case ModeRechargement.ParLotNonTransactionnel

                ' The writer is closed in both cases. The file stays on disk unless
                ' _LotFileCorrupted is set, which happens only in MajInstructionSql when a source
                ' read fails.
                _LotFile.Close()
                If _LotFileCorrupted Then ' Le fichier est corrompu donc on libère la variable et on le supprime
                    _LotFile = Nothing
                    System.IO.File.Delete(_LotFileName)
                End If

            Case ModeRechargement.NonDefini
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour l'élément n°{0} !", elem.IdElement)
                Return bilan

            Case Else
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de l'élément n°{0} !", elem.IdElement, elem.ModeRechargement)
                Return bilan
        End Select

        ' ElementMajError is raised only after a handled rollback; the bilan is returned unmarked.
        OnElementMajError(New ElementEventArgs(elem))

        Return bilan
    End Function

    ''' <summary>
    ''' Loads one table: start procedure, clearing, every SQL instruction, end procedure, then index
    ''' maintenance and statistics. Returns the sum of the rows reported by its instructions, or -1
    ''' after raising TableMajError; MajElement treats -1 as a failure of the whole element.
    ''' </summary>
    Private Function MajTable(ByVal tbl As Table, ByVal elem As Element) As Integer

        Dim memPartiel As Integer
        Dim result As QueryResult
        Dim dureeProc As Stopwatch = New Stopwatch
        Dim dureeTotale As Stopwatch = New Stopwatch
        Dim nbEnrTotal As Integer = 0

        OnTableMajIntialize(New TableEventArgs(tbl))
        MessageLogger.Logger(LogMode.SummaryPlusPerCent, "Traitement de la table '{0} ({1})'", tbl.TitreTable, tbl.IdTable)

        ' Démarrage du chronometre TOTAL
        dureeTotale.Start()

        ' DEBUT DU TRAITEMENT DE CHARGEMENT DES DONNEES POUR CETTE TABLE
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Démarrage du traitement pour la table '{0} ({1})'", tbl.TitreTable, tbl.IdTable)
        OnTableMajStarted(New TableEventArgs(tbl))

        ' CHARGEMENT ET EXECUTION DE LA PROCEDURE STOCKEE GLOBALE DE DEBUT POUR CETTE TABLE
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Recherche si une procédure stockée est à executer en premier lieu pour cette table")
        ' Table start procedure, with the same pattern as the element one: run now with a
        ' 3600-second timeout, or written to the file as an EXEC line.
        If String.IsNullOrEmpty(tbl.ProcDebut) Then
            MessageLogger.Logger(LogMode.Summary, "NON")
        Else
            MessageLogger.Logger(LogMode.Summary, "OUI")
            Select Case elem.ModeRechargement
                Case ModeRechargement.Transactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Chargement et execution de la procédure stockée : {0}", tbl.ProcDebut.Trim)
                    dureeProc.Start()
                    result = _SQLServ.ExecuteNonQuery(CommandType.StoredProcedure, tbl.ProcDebut.Trim, 3600)
                    dureeProc.Stop()
                    If result.Success Then
                        MessageLogger.Logger(LogMode.Summary, "[OK -> Durée : {0}, Nb Enr. : {1}]", dureeProc.Elapsed.ToDurationString, result.NbRecords)
                    Else
                        UserMessage.MessageCritical("Erreur de mise à jour d'une table !", "Echec lors de l'execution de la procédure stockée <{0}>", tbl.ProcDebut.Trim)
                        GoTo Rollback
                    End If
                    Exit Select

                Case ModeRechargement.ParLotNonTransactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Ajout au lot de la procédure stockée : {0}", tbl.ProcDebut.Trim)
                    ' Here ToFormatInvariant fills the name before writing; the resulting line has
                    ' the same EXEC name; form as the other procedure lines.
                    _LotFile.WriteLine("EXEC {0};".ToFormatInvariant(tbl.ProcDebut.Trim))
                    _LotFile.Flush()
                    Exit Select

                Case ModeRechargement.NonDefini
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour la table n°{0} !", tbl.IdTable)
                    GoTo Rollback

                Case Else
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de la table n°{0} !", tbl.IdTable, elem.ModeRechargement)
                    GoTo Rollback

            End Select
        End If

        dureeProc.Reset()

        ' CHARGEMENT DE LA PROCEDURE D'EFFACEMENT DE LA TABLE
        Dim instrEff As String = String.Empty ' Instruction d'effacement de la table
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Recherche de la procédure d'effacement de la table locale")
        MessageLogger.Logger(LogMode.Summary, "Mode : ")

        ' Chooses the clearing statement; an empty instrEff, as with PasEffacement, means no
        ' clearing statement is run or written.
        Select Case tbl.ModeEffacement
            Case ModeEffacement.PasEffacement
                ' Do nothing

                MessageLogger.Logger(LogMode.Debug, "Pas d'effacement")

            Case ModeEffacement.EffacementTotal
                ' TRUNCATE TABLE tbl.NomTableLocale

                MessageLogger.Logger(LogMode.Debug, "Effacement total")

                ' Example: local table T_X gives TRUNCATE TABLE T_X;.
                instrEff = "TRUNCATE TABLE {0};".ToFormatInvariant(tbl.NomTableLocale)

            Case ModeEffacement.EffacementParSql
                ' SQL tbl.SqlEffacement.Trim

                MessageLogger.Logger(LogMode.Debug, "Effacement selon requête SQL")

                ' Custom delete text from the table definition, trimmed. Example: DELETE FROM T
                ' WHERE D=1 becomes DELETE FROM T WHERE D=1; after the semicolon check below.
                instrEff = tbl.SqlEffacement.Trim

                ' Ajout du point virgule s'il est absent de la requete SQL
                If Not instrEff.EndsWith(";", StringComparison.Ordinal) Then instrEff &= ";"

            ' An undefined or unknown clearing mode stops the table before anything is cleared.
            Case ModeEffacement.NonDefini
                MessageLogger.Logger(LogMode.Debug, "!! NON DEFINI !!")
                UserMessage.MessageCritical("Erreur de traitement d'une table !", "Echec lors de la recherche du mode d'effacement pour la table '{0} ({1})'. Le mode d'effacement n'est pas défini !", tbl.TitreTable, tbl.IdTable)
                GoTo Rollback

            Case Else
                MessageLogger.Logger(LogMode.Debug, "!! NON DEFINI !!")
                UserMessage.MessageCritical("Erreur de traitement d'une table !", "Echec lors de la recherche du mode d'effacement pour la table '{0} ({1})'. Le mode d'effacement n'est pas défini !", tbl.TitreTable, tbl.IdTable)
                GoTo Rollback
        End Select

        ' EXECUTION DE L'INSTRUCTION D'EFFACEMENT DE LA TABLE
        If Not String.IsNullOrEmpty(instrEff) Then
            ' In transactional mode the clearing statement runs with a 300-second timeout and is
            ' undone with the rest on rollback; in lot mode it is written before this table's row
            ' statements.
            Select Case elem.ModeRechargement
                Case ModeRechargement.Transactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Execution de l'instruction d'effacement : {0}", instrEff)
                    dureeProc.Start()
                    result = _SQLServ.ExecuteNonQuery(CommandType.Text, instrEff, 300)
                    dureeProc.Stop()
                    If result.Success Then
                        MessageLogger.Logger(LogMode.Summary, "[OK -> Durée : {0}, Nb Enr. : {1}]", dureeProc.Elapsed.ToDurationString, result.NbRecords)
                    Else
                        UserMessage.MessageCritical("Erreur de mise à jour d'une table !", "Echec lors de l'instruction d'effacement <{0}>", instrEff)
                        GoTo Rollback
                    End If
                    Exit Select

                Case ModeRechargement.ParLotNonTransactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Ajout au lot de l'instruction d'effacement : {0}", instrEff)
                    _LotFile.WriteLine(instrEff)
                    _LotFile.Flush()
                    Exit Select

                Case ModeRechargement.NonDefini
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour la table n°{0} !", tbl.IdTable)
                    GoTo Rollback

                Case Else
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de la table n°{0} !", tbl.IdTable, elem.ModeRechargement)
                    GoTo Rollback

            End Select
        End If

        dureeProc.Reset()

        ' CHARGEMENT DES DONNEES
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Début du chargement de cette table '{0} ({1})'", tbl.TitreTable, tbl.IdTable)

        ' This stopwatch spans all instructions of the table together.
        dureeProc.Start()
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Recherche des instructions à traiter pour cette table")
        MessageLogger.Logger(LogMode.Summary, "{0} instruction(s) trouvée(s)", tbl.InstructionsSql.Count)

        ' A table with no instruction counts as an error, not as an empty load, so in
        ' transactional mode its start procedure and clearing are rolled back.
        If tbl.InstructionsSql.Count > 0 Then
            For Each instr As InstructionSql In tbl.InstructionsSql
                ' Reset before each call, so a count left from the previous instruction is never
                ' mistaken for success.
                memPartiel = -1

                ' CHARGEMENT DES TABLES
                memPartiel = MajInstructionSql(instr, tbl, elem)

                ' TRAITEMENT DE L'ERREUR 
                If memPartiel = -1 Then
                    UserMessage.MessageCritical("Erreur de mise à jour d'un élément !", "Echec lors de la mise à jour de la table <{0}>", tbl.TitreTable)
                    GoTo Rollback
                End If

                ' Comptage des enregistrements mis à jour par l'instruction
                nbEnrTotal += memPartiel
            Next
        Else
            UserMessage.MessageCritical("Erreur de mise à jour d'un élément !", "Echec lors de la mise à jour de la table <{0}> car celle-ci ne comporte aucune instruction SQL.", tbl.TitreTable)
            GoTo Rollback
        End If

        dureeProc.Stop()
        MessageLogger.Logger(LogMode.Summary, "[Fin de chargement de la table -> Durée : {0}, Nb Enr. : {1}]", dureeProc.Elapsed.ToDurationString(), nbEnrTotal)

        ' FIN DU TRAITEMENT DES INSTRUCTIONS SQL

        ' CHARGEMENT ET EXECUTION DE LA PROCEDURE STOCKEE GLOBALE DE FIN POUR CETTE TABLE
        dureeProc.Reset()
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Recherche si une procédure stockée est à executer après le traitement de la table")
        ' Optional end procedure, run only after every instruction of the table has loaded.
        If String.IsNullOrEmpty(tbl.ProcFin) Then
            MessageLogger.Logger(LogMode.Summary, "NON")
        Else
            MessageLogger.Logger(LogMode.Summary, "OUI")
            Select Case elem.ModeRechargement
                Case ModeRechargement.Transactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Chargement et execution de la procédure stockée : {0}", tbl.ProcFin.Trim)
                    dureeProc.Start()
                    result = _SQLServ.ExecuteNonQuery(CommandType.StoredProcedure, tbl.ProcFin.Trim, 3600)
                    dureeProc.Stop()
                    If result.Success Then
                        MessageLogger.Logger(LogMode.Summary, "[OK -> Durée : {0}, Nb Enr. : {1}]", dureeProc.Elapsed.ToDurationString, result.NbRecords)
                    Else
                        UserMessage.MessageCritical("Erreur de mise à jour d'une table !", "Echec lors de l'execution de la procédure stockée <{0}>", tbl.ProcFin.Trim)
                        GoTo Rollback
                    End If
                    Exit Select

                Case ModeRechargement.ParLotNonTransactionnel
                    MessageLogger.Logger(LogMode.SummaryPlusPlus, "Ajout au lot de la procédure stockée : {0}", tbl.ProcFin.Trim)
                    _LotFile.WriteLine("EXEC {0};", tbl.ProcFin.Trim)
                    _LotFile.Flush()
                    Exit Select

                Case ModeRechargement.NonDefini
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour la table n°{0} !", tbl.IdTable)
                    GoTo Rollback

                Case Else
                    MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                    UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de la table n°{0} !", tbl.IdTable, elem.ModeRechargement)
                    GoTo Rollback

            End Select
        End If

        dureeTotale.Stop()
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "FIN DE TRAITEMENT DE LA TABLE -> [Durée : {0}, Nb Enr. : {1}]", dureeTotale.Elapsed.ToDurationString, nbEnrTotal)

        ' Traîtement de fin : COMMIT ou FICHIER ==> TABLE DE LOG
        Select Case elem.ModeRechargement
            ' Index maintenance is deferred until after the element commit. Example: for local
            ' table T_X the list gains ALTER INDEX ALL ON T_X DISABLE; followed by ALTER INDEX ALL
            ' ON T_X REBUILD;. Statistics are saved now: the total table time and the summed
            ' instruction rows.
            Case ModeRechargement.Transactionnel
                ' Ajout des tâches de maintenance post-chargement de l'élément
                _ElementAfterCommitActions.Add("ALTER INDEX ALL ON " & tbl.NomTableLocale & " DISABLE;")
                _ElementAfterCommitActions.Add("ALTER INDEX ALL ON " & tbl.NomTableLocale & " REBUILD;")

                ' ENREGISTREMENT DES STATISTIQUES 
                MessageLogger.Logger(LogMode.SummaryPlusPlus, "Mise à jour des statistiques de cette table")
                With tbl
                    .TicksExecution = dureeTotale.Elapsed.Ticks
                    .NombreEnregristrements = nbEnrTotal
                    .DateMajOk = DateTime.Now
                    .SaveToDatabase()
                End With
                MessageLogger.Logger(LogMode.Summary, "[OK]")
                Exit Select

            Case ModeRechargement.ParLotNonTransactionnel
                ' Ecriture des instructions complémentaires
                _LotFile.WriteLine("ALTER INDEX ALL ON " & tbl.NomTableLocale & " DISABLE;")
                _LotFile.WriteLine("ALTER INDEX ALL ON " & tbl.NomTableLocale & " REBUILD;")

                ' Ecriture de l'instruction d'update des statistiques de la table
                _LotFile.WriteLine("UPDATE progs.MAJIC_TABLES SET DtMaj=GETDATE(), NbEnr={0}, TpsExec=NULL WHERE IdTable={1};", nbEnrTotal, tbl.IdTable)
                _LotFile.Flush()
                Exit Select

            Case ModeRechargement.NonDefini
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour la table n°{0} !", tbl.IdTable)
                GoTo Rollback

            Case Else
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de la table n°{0} !", tbl.IdTable, elem.ModeRechargement)
                GoTo Rollback
        End Select

        OnTableMajFinished(New TableEventArgs(tbl))
        Return nbEnrTotal

' Every failure path of MajTable ends here. Nothing is undone at table level; the element's
' rollback in MajElement does that.
Rollback:
        OnTableMajError(New TableEventArgs(tbl))
        Return -1

    End Function

    ''' <summary>
    ''' Traite l'InstructionSQL
    ''' </summary>
    ''' <param name="instr">Instruction SQL à traiter</param>
    ''' <param name="tbl">Table contenant l'instruction</param>
    ''' <returns>Nombre total d'instructions traitées, -1 si erreur.</returns>
    Private Function MajInstructionSql(ByVal instr As InstructionSql, ByVal tbl As Table, ByVal elem As Element) As Integer
        ' Each known connection code replaces this worker below; the one created here remains only
        ' on the error paths.
        Dim cnInfoc As DBWorker = MiscOdbcDataWorker.NewInstance()
        Dim dureeProc As Stopwatch = New Stopwatch
        Dim result As QueryResult

        OnInstructionSqlMajIntialize(New InstructionSqlEventArgs(instr))

        MessageLogger.Logger(LogMode.SummaryPlusPerCent, "Traitement de l'instruction SQL n°{0}", instr.IdInstuctionSql)

        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Connexion utilisée : ")

        ' Chooses the source from the instruction's connection code. Each ODBC case builds its
        ' connection string from three fixed arguments; ICMirroir uses its own worker, and no
        ' connection string is set here for it.
        Select Case instr.CodeConnexion
            Case ConnexionRechargement.Ede67
                cnInfoc = MiscOdbcDataWorker.NewInstance()
                cnInfoc.ChaineConnexion = OdbcWorker.BuildConnectionString("infocentre", "EDE67", "<EDE67_PASSWORD>")
                MessageLogger.Logger(LogMode.Debug, "Infocentre EDE 67")

            Case ConnexionRechargement.Ede68
                cnInfoc = MiscOdbcDataWorker.NewInstance()
                cnInfoc.ChaineConnexion = OdbcWorker.BuildConnectionString("infocentre", "EDE68", "<EDE68_PASSWORD>")
                MessageLogger.Logger(LogMode.Debug, "Infocentre EDE 68")

            Case ConnexionRechargement.Ede52
                cnInfoc = MiscOdbcDataWorker.NewInstance()
                cnInfoc.ChaineConnexion = OdbcWorker.BuildConnectionString("infocentre", "INFOCL52", "<INFOCL52_PASSWORD>")
                MessageLogger.Logger(LogMode.Debug, "Infocentre EDE 52")

            Case ConnexionRechargement.Info3CE
                cnInfoc = MiscOdbcDataWorker.NewInstance()
                cnInfoc.ChaineConnexion = OdbcWorker.BuildConnectionString("infocentre", "INFO3CE", "<INFO3CE_PASSWORD>")
                MessageLogger.Logger(LogMode.Debug, "Infocentre 3CE")

            Case ConnexionRechargement.OSVosgienne
                cnInfoc = MiscOdbcDataWorker.NewInstance()
                cnInfoc.ChaineConnexion = OdbcWorker.BuildConnectionString("infocentre", "RACIALVG", "<RACIALVG_PASSWORD>")
                MessageLogger.Logger(LogMode.Debug, "Infocentre OS Vosgienne")

            Case ConnexionRechargement.ICMirroir
                cnInfoc = IcMirroirDataWorker.NewInstance()
                MessageLogger.Logger(LogMode.Debug, "Infocentre complémentaire (icmirroir)")

            Case ConnexionRechargement.Gds67
                cnInfoc = MiscOdbcDataWorker.NewInstance()
                cnInfoc.ChaineConnexion = OdbcWorker.BuildConnectionString("infocentre", "GDS67USR", "<GDS67_PASSWORD>")
                MessageLogger.Logger(LogMode.Debug, "Infocentre GDS 67")

            Case ConnexionRechargement.Gds68
                cnInfoc = MiscOdbcDataWorker.NewInstance()
                cnInfoc.ChaineConnexion = OdbcWorker.BuildConnectionString("infocentre", "GDS683", "<GDS68_PASSWORD>")
                MessageLogger.Logger(LogMode.Debug, "Infocentre GDS 68")

            ' With no usable connection code the instruction fails before any read, and MajTable
            ' aborts the table.
            Case ConnexionRechargement.NonDefini
                MessageLogger.Logger(LogMode.Debug, "!! NON DEFINI !!")
                UserMessage.MessageCritical("Erreur d'exécution d'une instruction SQL !", "Echec lors de l'execution de l'instruction SQL n°{0}. Le code de connexion n'est pas défini !", instr.IdInstuctionSql)
                GoTo Rollback

            Case Else
                MessageLogger.Logger(LogMode.Debug, "!! NON DEFINI !!")
                UserMessage.MessageCritical("Erreur d'exécution d'une instruction SQL !", "Echec lors de l'execution de l'instruction SQL n°{0}. Le code de connexion n'est pas défini !", instr.IdInstuctionSql)
                GoTo Rollback

        End Select

        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Démarrage du traitement pour l'instruction SQL n°{0}", instr.IdInstuctionSql)
        OnInstructionSqlMajStarted(New InstructionSqlEventArgs(instr))

        ' CHARGEMENT DES DONNEES SUR INFOCENTRE
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Début du chargement à partir de l'instruction n°{0}", instr.IdInstuctionSql)
        dureeProc.Start()

        ' These fields must be set before ExecuteReader, because the row callbacks receive only
        ' the reader.
        _CurrentTbl = tbl
        _CurrentInstr = instr
        ' Redéfinition des variables pour chaque nouvelle instruction
        _Params = Nothing

        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Commande SQL de chargement envoyé sur Infocentre")
        MessageLogger.Logger(LogMode.Summary, instr.RequeteSql.Trim)
        ' TimeOutHours is only logged; the reader itself uses TimeOutSecondes.
        MessageLogger.Logger(LogMode.Summary, "TimeOut = {0}:00:00", instr.TimeOutHours)
        Try
            ' The callback chosen here runs once per source row. Its first call builds the
            ' mapping; after that each call returns True for a handled row and False on failure.
            Select Case elem.ModeRechargement
                Case ModeRechargement.Transactionnel
                    result = cnInfoc.ExecuteReader(CommandType.Text, instr.RequeteSql.Trim, instr.TimeOutSecondes, AddressOf ModeTrans_OnReadInfocentre)

                Case ModeRechargement.ParLotNonTransactionnel
                    result = cnInfoc.ExecuteReader(CommandType.Text, instr.RequeteSql.Trim, instr.TimeOutSecondes, AddressOf ModeLot_OnReadInfocentre)

                ' Undefined or unknown modes produce a failed result without reading the source.
                Case ModeRechargement.NonDefini
                    result = New QueryResult(-1)

                Case Else
                    result = New QueryResult(-1)

            End Select

        Catch ex As DbException
            ' Only DbException is caught; the failure then follows the same result.Success = False
            ' path as a failed read.
            MessageLogger.Logger(LogMode.Summary, "ERREUR !")
            UserMessage.MessageException(ex)
            result = New QueryResult(-1)

        End Try

        ' Vérification de l'état du Reader - Fermeture automatique du Reader - Cloture du fichier de lot
        If result.Success = False Then
            ' Set in both modes, but only MajElement's lot-mode rollback reads it, where it causes
            ' the dump file to be deleted.
            _LotFileCorrupted = True 'plus d'intéret de rédiger dans le fichier Lot, il va supprimé donc.
            OnInstructionSqlMajError(New InstructionSqlEventArgs(instr))
            Return -1
        Else
            ' After a successful read in lot mode, the rows still buffered since the last
            ' _NbEnrParLot boundary are flushed.
            If elem.ModeRechargement = ModeRechargement.ParLotNonTransactionnel Then _LotFile.Flush()
        End If

        dureeProc.Stop()
        MessageLogger.Logger(LogMode.Summary, "[OK -> Durée : {0}, Nb Enr. : {1}]", dureeProc.Elapsed.ToDurationString, result.NbRecords)

        ' ENREGISTREMENT DES STATISTIQUES : instruction SQL
        Select Case elem.ModeRechargement
            ' In transactional mode the instruction's counters are filled in and the owning table
            ' is saved.
            Case ModeRechargement.Transactionnel
                MessageLogger.Logger(LogMode.SummaryPlusPlus, "Mise à jour des statistiques de cette table")
                With instr
                    .TicksExecution = dureeProc.Elapsed.Ticks
                    .NombreEnregristrements = result.NbRecords
                    .DateMajOk = DateTime.Now
                    tbl.SaveToDatabase()
                End With
                MessageLogger.Logger(LogMode.Summary, "[OK]")

            Case ModeRechargement.ParLotNonTransactionnel
                ' Ecriture de l'instruction d'update des statistiques de l'instruction sql
                Dim sql As String = "UPDATE progs.MAJIC_INSTRUCTIONSQL SET DtMaj=GETDATE(), NbEnr={0}, TpsExec=NULL WHERE IdInstructionSql={1};".ToFormatInvariant(result.NbRecords, instr.IdInstuctionSql)
                _LotFile.WriteLine(sql)
                _LotFile.Flush()

            Case ModeRechargement.NonDefini
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Aucun mode de rechargement n'est défini pour l'instruction SQL n°{0} !", instr.IdInstuctionSql)
                GoTo Rollback

            Case Else
                MessageLogger.Logger(LogMode.Summary, "ERREUR !")
                UserMessage.MessageCritical("Erreur", "Le mode de rechargement ""{1}"" n'est par reconnu pour le traitement de l'instruction SQL n°{0} !", instr.IdInstuctionSql, elem.ModeRechargement)
                GoTo Rollback
        End Select

        OnInstructionSqlMajFinished(New InstructionSqlEventArgs(instr))

        cnInfoc = Nothing

        ' This row count from the reader result is what MajTable adds to nbEnrTotal.
        Return result.NbRecords

Rollback:
        OnInstructionSqlMajError(New InstructionSqlEventArgs(instr))
        Return -1

    End Function


    ''' <summary>
    ''' Row callback for transactional mode. It builds one typed SqlParameter per source column,
    ''' named and typed from _Params, and adds Departement when required. It then calls the table's
    ''' loading procedure with a 60-second timeout, and that call's success is the row's result.
    ''' </summary>
    Private Function ModeTrans_OnReadInfocentre(ByVal reader As DbDataReader) As Boolean

        ' On the first row of a reader _Params is Nothing, because MajInstructionSql reset it, so
        ' the mapping is built from this reader's schema.
        If _Params Is Nothing Then
            If Not ModeTrans_InitNewReadInfocentre(reader) Then Return False
        End If

        ' Déclaration des variables
        Dim _SqlParams() As SqlParameter = Nothing

        ' Redimensionnement du tableau de paramètres SQL
        Array.Resize(_SqlParams, _Params.Length)

        ' Création des paramètres SQL
        For index As Integer = 0 To reader.FieldCount - 1

            ' Column index and parameter slot match because the mapping stored each definition at
            ' its ColumnOrdinal. Example: a VarChar(10) column NOM holding X gives parameter NOM,
            ' VarChar, size 10, value X.
            Dim param As New SqlParameter(_Params(index).NomChamp, _Params(index).Type, _Params(index).Longueur) With {.Value = reader.GetValue(index)}

            ' Ajout du paramètre
            _SqlParams.SetValue(param, index)
        Next

        ' Ajout du paramètre de départment si traitement par département
        If _CurrentInstr.AvecDepartement Then
            ' Fills the extra slot the mapping reserved at index FieldCount with Departement as
            ' VarChar(2), trimmed. Example: 3 source columns give parameters 0 to 2, plus
            ' Departement at 3.
            Dim paramDep As New SqlParameter("Departement", SqlDbType.VarChar, 2) With {.Value = _CurrentInstr.Departement.Trim}
            ' Ajout du paramètre
            _SqlParams.SetValue(paramDep, reader.FieldCount)
        End If

        ' Insertion des données dans un table BlockInsert en fonction de la table trouvée
        Return _SQLServ.ExecuteNonQuery(CommandType.StoredProcedure, _CurrentTbl.ProcChargement, 60, _SqlParams).Success

    End Function

    ''' <summary>
    ''' Checks the shared fields set by MajInstructionSql and builds the mapping; returning False
    ''' stops the read of the current instruction.
    ''' </summary>
    Private Function ModeTrans_InitNewReadInfocentre(ByVal reader As DbDataReader) As Boolean

        If _CurrentTbl Is Nothing Then
            UserMessage.MessageCritical("Erreur dans la boucle de lecture de la base distante", "La table courante '_CurrentTbl' n'est pas définie !")
            Return False
        End If

        If _CurrentInstr Is Nothing Then
            UserMessage.MessageCritical("Erreur dans la boucle de lecture de la base distante", "L'instruction courante '_CurrentInstr' n'est pas définie !")
            Return False
        End If

        ModeTrans_CreateMapping(reader)

        ' ModeTrans_CreateMapping reports failure by leaving _Params as Nothing.
        If _Params Is Nothing Then Return False

        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Initialisation des variables de chargement -> Procédure stockée de chargement utilisée")
        MessageLogger.Logger(LogMode.Summary, _CurrentTbl.ProcChargement)

        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Début du chargement des données")

        Return True

    End Function

    ''' <summary>
    ''' Translates the reader's schema table into _Params: one SqlParamDef per source column, at its
    ''' ordinal, plus an empty trailing slot when the instruction adds Departement.
    ''' </summary>
    Private Sub ModeTrans_CreateMapping(ByVal reader As DbDataReader)

        ' Déclaration des variables
        Dim schemaTbl As DataTable
        Dim hasError As Boolean = False

        ' Réinitialisation de la structure de données
        _Params = Nothing

        ' Recherche de la structure de la table
        Try
            schemaTbl = reader.GetSchemaTable()
        Catch ex As DbException
            MessageLogger.Logger(LogMode.Summary, "ERREUR DE MAPPING - Une exception s'est produite !")
            UserMessage.MessageException(ex)
            GoTo MappingError
        End Try

        ' Vérification que la table existe
        If schemaTbl Is Nothing Then
            MessageLogger.Logger(LogMode.Summary, "ERREUR DE MAPPING - <schemaTbl> non défini !")
            GoTo MappingError
        End If


        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Mappage des données avec la procédure stockée utilisée")

        ' Redimensionnement de la variable de stockage du mapping
        If _CurrentInstr.AvecDepartement Then
            ' Example: 4 source columns with AvecDepartement give 5 slots; the last one keeps a
            ' default SqlParamDef and only sizes the SqlParameter array.
            Array.Resize(_Params, schemaTbl.Rows.Count + 1)
        Else
            Array.Resize(_Params, schemaTbl.Rows.Count)
        End If

        MessageLogger.Logger(LogMode.Summary, "{0} colonnes dans la table source.", schemaTbl.Rows.Count)

        ' Parcours de schemaTbl et création de la liste des paramètres
        For Each rowSchema As DataRow In schemaTbl.Rows

            ' Déclaration des variables
            Dim sqlTypeDef As SqlDbType
            Dim sqlLength As Integer = 0
            Dim paramDef As SqlParamDef

            ' Only six .NET types are mapped, compared by the type name held in DataType, so a
            ' column of any other type, such as Int64 or Double, falls to Case Else.
            Select Case rowSchema("DataType").ToString
                Case "System.String"
                    sqlTypeDef = SqlDbType.VarChar
                    ' ColumnSize becomes the VarChar length, so the parameter size follows the
                    ' source column.
                    sqlLength = DirectCast(rowSchema("ColumnSize"), Integer)

                Case "System.Int32"
                    sqlTypeDef = SqlDbType.Int

                Case "System.Int16"
                    sqlTypeDef = SqlDbType.SmallInt

                Case "System.Decimal"
                    sqlTypeDef = SqlDbType.Decimal

                Case "System.DateTime"
                    sqlTypeDef = SqlDbType.DateTime

                Case "System.Boolean"
                    sqlTypeDef = SqlDbType.Bit

                Case Else
                    MessageLogger.Logger(LogMode.Summary, "{0} : {1}({2}) --> TYPE DE MAPPAGE NON RECONNU !", rowSchema("ColumnName").ToString, rowSchema("DataType").ToString(), rowSchema("ColumnSize").ToString())

                    ' The loop goes on, so every unsupported column is logged before the mapping
                    ' is dropped.
                    hasError = True
                    Continue For

            End Select

            ' Création de la définition de la colonne
            paramDef = New SqlParamDef With {.NomChamp = rowSchema("ColumnName").ToString,
                                             .Type = sqlTypeDef,
                                             .Longueur = sqlLength}

            ' Ajout de la colonne à la table
            _Params.SetValue(paramDef, DirectCast(rowSchema("ColumnOrdinal"), Integer))

            MessageLogger.Logger(LogMode.Summary, "{0} : {1}({2}) --> {3}({4})", rowSchema("ColumnName").ToString, rowSchema("DataType").ToString(), rowSchema("ColumnSize").ToString(), [Enum].GetName(GetType(SqlDbType), sqlTypeDef), sqlLength)
        Next

        ' A single unsupported column fails the whole mapping and leaves _Params as Nothing.
        If hasError Then GoTo MappingError

        If _CurrentInstr.AvecDepartement Then
            MessageLogger.Logger(LogMode.Summary, "AJOUT SPECIAL --> Departement : Varchar(2)")
        End If

        MessageLogger.Logger(LogMode.Summary, "MAPPAGE TERMINE !")

        Exit Sub

MappingError:
        MessageLogger.Logger(LogMode.Summary, "ERREUR DE MAPPAGE - Arrêt du traitement de la table !")
        _Params = Nothing
    End Sub


    ''' <summary>
    ''' Row callback for lot mode. It turns the row into one EXEC line with inline literal values
    ''' and appends it to the dump file. Every _NbEnrParLot rows it flushes the file and checks its
    ''' size. Returns False on an unsupported type, an IO error or a file over the size limit.
    ''' </summary>
    Private Function ModeLot_OnReadInfocentre(ByVal reader As DbDataReader) As Boolean

        If _Params Is Nothing Then
            If Not ModeLot_InitNewReadInfocentre(reader) Then Return False
        End If

        ' Déclaration des variables
        Dim _SqlParams() As SqlParameter = Nothing

        ' Redimensionnement du tableau de paramètres SQL
        Array.Resize(_SqlParams, _Params.Length)

        ' Création du texte de l'instruction
        Dim ins As New System.Text.StringBuilder()

        ' Header
        ins.Append("EXEC " & _CurrentTbl.ProcChargement)

        ' Création & chargement des données
        For index As Integer = 0 To reader.FieldCount - 1

            ' Example: procedure P with columns A (Int, value 1) and B (VarChar, value O'Neil)
            ' yields EXEC P @A=1, @B='O''Neil';.
            ins.Append(" @")
            ins.Append(_Params(index).NomChamp)
            ins.Append("="c)

            Select Case _Params(index).Type
                Case SqlDbType.Bit, SqlDbType.Int, SqlDbType.SmallInt
                    ' A DBNull value gives an empty string, so it and the literal text NULL are
                    ' both written as NULL; any other value is written unquoted from its ToString.
                    If String.IsNullOrEmpty(reader.GetValue(index).ToString) Or reader.GetValue(index).ToString = "NULL" Then
                        ins.Append("NULL")
                    Else
                        ins.Append(reader.GetValue(index))
                    End If

                Case SqlDbType.Decimal
                    If String.IsNullOrEmpty(reader.GetValue(index).ToString) Or (reader.GetValue(index).ToString = "NULL") Then
                        ins.Append("NULL")
                    Else
                        ' Comma decimal separators become dots, so 12,5 is written as 12.5
                        ' whatever the current culture.
                        ins.Append(reader.GetValue(index).ToString.Replace(","c, "."c))
                    End If

                Case SqlDbType.VarChar
                    If String.IsNullOrEmpty(reader.GetValue(index).ToString) Or reader.GetValue(index).ToString = "NULL" Then
                        ins.Append("NULL")
                    Else
                        ins.Append("'"c)
                        ' Single quotes are doubled inside the quoted literal, so O'Neil is
                        ' written as 'O''Neil'.
                        ins.Append(reader.GetValue(index).ToString.Replace("'", "''"))
                        ins.Append("'"c)
                    End If

                Case SqlDbType.DateTime
                    If String.IsNullOrEmpty(reader.GetValue(index).ToString) Or reader.GetValue(index).ToString = "NULL" Then
                        ins.Append("NULL")
                    Else
                        ins.Append("'"c)
                        ' Date and time are written in quotes using the current culture's short
                        ' date and long time patterns; how the target reads them depends on its
                        ' date settings.
                        ins.Append(DirectCast(reader.GetValue(index), Date).ToShortDateString)
                        ins.Append(" "c)
                        ins.Append(DirectCast(reader.GetValue(index), Date).ToLongTimeString)
                        ins.Append("'"c)
                    End If

                ' The mapping produces only the types handled above, so these cases are reached
                ' only if _Params holds some other type.
                Case SqlDbType.BigInt, SqlDbType.Binary, SqlDbType.Char, SqlDbType.Float, SqlDbType.Image, SqlDbType.Money, SqlDbType.NChar, _
                    SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Real, SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, _
                    SqlDbType.SmallMoney, SqlDbType.Text, SqlDbType.Timestamp, SqlDbType.TinyInt, SqlDbType.VarBinary, SqlDbType.Variant, _
                    SqlDbType.Xml, SqlDbType.Udt, SqlDbType.Structured, SqlDbType.Date, SqlDbType.Time, SqlDbType.DateTime2, SqlDbType.DateTimeOffset
                    UserMessage.MessageCritical("Erreur de conversion de données.", "Le type '{0}' n'est pas pris en charge dans le prédicat <ModeLot_OnReadInfocentre(reader As Odbc.OdbcDataReader) As Boolean>.", _Params(index).Type.ToString)
                    Return False

                Case Else
                    UserMessage.MessageCritical("Erreur de conversion de données.", "Le type '{0}' n'est pas pris en charge dans le prédicat <ModeLot_OnReadInfocentre(reader As Odbc.OdbcDataReader) As Boolean>.", _Params(index).Type.ToString())
                    Return False

            End Select

            ' Ajout d'une virgule séparateur de champ
            If index <> reader.FieldCount - 1 Then
                ' No comma follows the last column; the optional Departement part adds its own
                ' leading comma.
                ins.Append(","c)
            End If

        Next

        ' Ajout du paramètre de départment si traitement par département
        If _CurrentInstr.AvecDepartement Then ins.Append(", @Departement='{0}'".ToFormatInvariant(If(_CurrentInstr.Departement, String.Empty).Replace("'", "''")))

        ' fin de l'instruction SQL
        ins.Append(";"c)

        ' Ecriture dans le fichier de lot
        Try
            ' Each row becomes one statement line, except that a value containing a line break
            ' spans several lines; ProcessLotToDatabase relies on the quote parity of those lines
            ' to count the statement once.
            _LotFile.WriteLine(ins.ToString)
            _LotNbInstructions += 1

            ' The flush and the size check happen only at each multiple of _NbEnrParLot rows.
            If _LotNbInstructions = _NbEnrParLot Then
                ' Genère un flush sur le lot de commande
                _LotFile.Flush()
                _LotNbInstructions = 0

                ' Vérification de la volumétrie du fichier de lot
                Dim FInfo As New System.IO.FileInfo(_LotFileName)
                ' _FILE_MAX_SIZE * 1024 ^ 3 is computed as a Double: 6 × 1073741824 = 6442450944
                ' bytes. The length is read after the flush, so it includes the rows just written.
                If FInfo.Length > _FILE_MAX_SIZE * 1024 ^ 3 Then
                    UserMessage.MessageCritical("Taille maximum du fichier atteinte!", "Dans le cadre du traitement d'un chargement non transactionnel, la taille du fichier temporaire '{0}' a atteint le maximum autorisé ({1} Go). Le traitement est annulé et le fichier a été supprimé.".ToFormatInvariant(_LotFileName, _FILE_MAX_SIZE))
                    ' Returning False reports this row as failed to the reader loop.
                    Return False
                End If
            End If

            Return True

        Catch ex As System.IO.IOException
            UserMessage.MessageException(ex)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Same checks as the transactional variant, but builds the lot-mode mapping.
    ''' </summary>
    Private Function ModeLot_InitNewReadInfocentre(ByVal reader As DbDataReader) As Boolean

        If _CurrentTbl Is Nothing Then
            UserMessage.MessageCritical("Erreur dans la boucle de lecture de la base distante", "La table courante '_CurrentTbl' n'est pas définie !")
            Return False
        End If

        If _CurrentInstr Is Nothing Then
            UserMessage.MessageCritical("Erreur dans la boucle de lecture de la base distante", "L'instruction courante '_CurrentInstr' n'est pas définie !")
            Return False
        End If

        ModeLot_CreateMapping(reader)

        If _Params Is Nothing Then Return False

        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Initialisation des variables de chargement -> Procédure stockée de chargement utilisée")
        MessageLogger.Logger(LogMode.Summary, _CurrentTbl.ProcChargement)

        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Début du chargement des données et écriture des instructions du lot")

        Return True

    End Function

    ''' <summary>
    ''' Same mapping as the transactional variant but without the extra slot, since Departement is
    ''' written directly into the EXEC text.
    ''' </summary>
    Private Sub ModeLot_CreateMapping(ByVal reader As DbDataReader)

        ' Déclaration des variables
        Dim schemaTbl As DataTable
        Dim hasError As Boolean = False

        ' Réinitialisation de la structure de données
        _Params = Nothing

        ' Recherche de la structure de la table
        Try
            schemaTbl = reader.GetSchemaTable()
        Catch ex As DbException
            MessageLogger.Logger(LogMode.Summary, "ERREUR DE MAPPING - Une exception s'est produite !")
            UserMessage.MessageException(ex)
            GoTo MappingError
        End Try

        ' Vérification que la table existe
        If schemaTbl Is Nothing Then
            MessageLogger.Logger(LogMode.Summary, "ERREUR DE MAPPING - <schemaTbl> non défini !")
            GoTo MappingError
        End If


        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Mappage des données avec la procédure stockée utilisée")

        ' Redimensionnement de la variable de stockage du mapping
        Array.Resize(_Params, schemaTbl.Rows.Count)

        MessageLogger.Logger(LogMode.Summary, "{0} colonnes dans la table source.".ToFormatInvariant(schemaTbl.Rows.Count))

        ' Parcours de schemaTbl et création de la liste des paramètres
        For Each rowSchema As DataRow In schemaTbl.Rows

            ' Déclaration des variables
            Dim sqlTypeDef As SqlDbType
            Dim sqlLength As Integer = 0
            Dim paramDef As SqlParamDef

            Select Case rowSchema("DataType").ToString
                Case "System.String"
                    sqlTypeDef = SqlDbType.VarChar
                    sqlLength = DirectCast(rowSchema("ColumnSize"), Integer)

                Case "System.Int32"
                    sqlTypeDef = SqlDbType.Int

                Case "System.Int16"
                    sqlTypeDef = SqlDbType.SmallInt

                Case "System.Decimal"
                    sqlTypeDef = SqlDbType.Decimal

                Case "System.DateTime"
                    sqlTypeDef = SqlDbType.DateTime

                Case "System.Boolean"
                    sqlTypeDef = SqlDbType.Bit

                Case Else
                    MessageLogger.Logger(LogMode.Summary, rowSchema("ColumnName").ToString & " : " & rowSchema("DataType").ToString() & "(" & rowSchema("ColumnSize").ToString() & ") --> TYPE DE MAPPAGE NON RECONNU !")

                    hasError = True
                    Continue For

            End Select

            ' Création de la définition de la colonne
            paramDef = New SqlParamDef With {.NomChamp = rowSchema("ColumnName").ToString,
                                             .Type = sqlTypeDef,
                                             .Longueur = sqlLength}

            ' Ajout de la colonne à la table
            _Params.SetValue(paramDef, DirectCast(rowSchema("ColumnOrdinal"), Integer))

            MessageLogger.Logger(LogMode.Summary, rowSchema("ColumnName").ToString & " : " & rowSchema("DataType").ToString() & "(" & rowSchema("ColumnSize").ToString() & ") --> " & [Enum].GetName(GetType(SqlDbType), sqlTypeDef) & "(" & sqlLength.ToNumberInvariantString & ")")

        Next

        If hasError Then GoTo MappingError

        If _CurrentInstr.AvecDepartement Then
            MessageLogger.Logger(LogMode.Summary, "AJOUT SPECIAL --> Departement : Varchar(2)")
        End If

        MessageLogger.Logger(LogMode.Summary, "MAPPAGE TERMINE !")

        Exit Sub
MappingError:

        MessageLogger.Logger(LogMode.Summary, "ERREUR DE MAPPAGE - Arrêt du traitement de la table !")
        _Params = Nothing

    End Sub

    ''' <summary>
    ''' Replays an existing SQL file through a new _SQLServ instance inside one ReadCommitted
    ''' transaction, using the given batch size. Returns True once all batches succeed and the
    ''' transaction is committed, and False when the file is missing or a batch fails, after a
    ''' rollback. On success ProcessLotToDatabase deletes the file.
    ''' </summary>
    Public Function ExecuteSqlFile(ByVal fileName As String, ByVal nbEnrParLot As Integer) As Boolean

        ' This batch size stays in force for later lot-mode work until TraitementMaj resets it to
        ' 1000. With 0 or a negative value no batch is ever full, so the whole file runs as one
        ' command.
        _NbEnrParLot = nbEnrParLot

        Dim sw As New Stopwatch
        sw.Start()
        MessageLogger.Logger(LogMode.SummaryPlusPlusPlus, "EXECUTION D'UN FICHIER D'INSTRUCTIONS SQL")
        MessageLogger.Logger(LogMode.SummaryPlusPlus, "Debut du traitement du fichier <{0}>.", fileName)

        If Not System.IO.File.Exists(fileName) Then
            UserMessage.MessageCritical("Fichier non trouvé !", "Le fichier d'instructions SQL <{0}> n'existe pas !", fileName)
            GoTo eject
        End If

        ' The new worker replaces _SQLServ, so the transaction begun next and every batch of
        ' ProcessLotToDatabase go through the same instance.
        _SQLServ = BelterexDataWorker.NewInstance

        Dim transID As Guid = _SQLServ.BeginTransaction(IsolationLevel.ReadCommitted)
        Dim result As Integer = ProcessLotToDatabase(fileName)
        sw.Stop()

        ' -1 is the only failure value of ProcessLotToDatabase; 0 is a success for a file shorter
        ' than one batch.
        If result = -1 Then
            _SQLServ.RollbackTransaction(transID)
            UserMessage.MessageCritical("Une erreur s'est produite !", "Le fichier d'instructions SQL <{0}> comporte une erreur ! Le traitement va être interrompu.", fileName)
            GoTo eject
        Else
            _SQLServ.CommitTransaction(transID)
            MessageLogger.Logger(LogMode.SummaryPlusPlus, "FIN DE TRAITEMENT DU FICHIER -> [Durée : {0}, Nb Enr. : {1}]", sw.Elapsed.ToDurationString, result)
            Return True
        End If

eject:

        MessageLogger.Logger(LogMode.SummaryPlusPlus, "FIN DE TRAITEMENT DU FICHIER -> [Durée : {0}, Nb Enr. : ## ERREUR ##]", sw.Elapsed.ToDurationString)
        Return False

    End Function

    ''' <summary>
    ''' Reads the file twice: first to count full batches for progress reports, then to execute it
    ''' in batches of _NbEnrParLot logical lines, each sent as one command text by
    ''' ExecuteLotToDatabase. Returns the full-batch count, or -1 after LotSqlProcessError when a
    ''' batch fails; the file is deleted only on success.
    ''' </summary>
    Private Function ProcessLotToDatabase(ByVal fileName As String) As Integer

        ' Lecture du nombre d'instructions dans le fichier
        Dim tasksTotal As Integer
        Dim tasksCurrent As Integer
        Dim sql As New System.Text.StringBuilder

        Using fileReader As New System.IO.StreamReader(fileName)
            Dim currentLine As Integer = 0
            Dim inLiteral As Boolean = False

            OnLotSqlProcessStarted(EventArgs.Empty)

            While Not fileReader.EndOfStream
                ' Doubled quotes inside a literal add two and leave the parity unchanged:
                ' 'O''Neil' has four quotes, so it does not toggle inLiteral.
                Dim line As String = fileReader.ReadLine()
                ' A line with an odd number of quotes opens or closes a string literal.
                If (line.Length - line.Replace("'", String.Empty).Length) Mod 2 = 1 Then inLiteral = Not inLiteral
                If Not inLiteral Then currentLine += 1

                ' Example: 2500 counted lines with a batch size of 1000 give tasksTotal 2, and the
                ' remaining 500 lines are not counted. With 0 or a negative size the counter never
                ' matches, and tasksTotal stays 0.
                If Not inLiteral AndAlso currentLine = _NbEnrParLot Then
                    tasksTotal += 1
                    currentLine = 0
                End If
            End While
        End Using

        ' Lecture et execution des instructions
        Using fileReader As New System.IO.StreamReader(fileName)

            Dim currentLine As Integer = 0
            Dim inLiteral As Boolean = False

            While Not fileReader.EndOfStream

                Dim line As String = fileReader.ReadLine()
                ' Every physical line goes into the batch, including lines inside a literal; only
                ' the line count waits for the literal to close.
                sql.AppendLine(line)
                ' A line with an odd number of quotes opens or closes a string literal.
                If (line.Length - line.Replace("'", String.Empty).Length) Mod 2 = 1 Then inLiteral = Not inLiteral
                If Not inLiteral Then currentLine += 1

                If Not inLiteral AndAlso currentLine = _NbEnrParLot Then

                    ' A batch is cut only outside a literal, so no statement is split across two
                    ' commands.
                    If ExecuteLotToDatabase(sql) = -1 Then GoTo Rollback

                    tasksCurrent += 1
                    OnLotSqlProcessUpdated(New LotSqlProcessEventArgs(tasksTotal, tasksCurrent))

                    currentLine = 0
                    sql = New System.Text.StringBuilder
                End If

            End While

            ' The trailing lines (500 in the 2500-line example, or the whole file when no batch
            ' fills) run as a final batch, without a progress update.
            If currentLine > 0 Then
                If ExecuteLotToDatabase(sql) = -1 Then GoTo Rollback
            End If

        End Using

        ' Deletion happens only after every batch has succeeded; a failure jumps past it and
        ' leaves the file on disk.
        If System.IO.File.Exists(fileName) Then System.IO.File.Delete(fileName)

        OnLotSqlProcessFinished(EventArgs.Empty)

        Return tasksTotal

Rollback:
        OnLotSqlProcessError(EventArgs.Empty)
        Return -1

    End Function

    ''' <summary>
    ''' Runs one batch as a single text command with a 21600-second (6-hour) timeout and returns the
    ''' count the worker reports, or -1 on failure.
    ''' </summary>
    Private Function ExecuteLotToDatabase(ByVal sql As System.Text.StringBuilder) As Integer
        ' Execution du bloc 
        Dim dureeProc As Stopwatch = New Stopwatch
        Dim resultSql As QueryResult

        dureeProc.Start()
        resultSql = _SQLServ.ExecuteNonQuery(CommandType.Text, sql.ToString, 21600)
        dureeProc.Stop()

        If resultSql.Success = True Then
            MessageLogger.Logger(LogMode.Summary, "Execution d'un lot de commandes SQL -> Durée : {0}, Nb Com. SQL : {1}]", dureeProc.Elapsed.ToDurationString, resultSql.NbRecords)
        Else
            UserMessage.MessageCritical("Erreur de mise à jour d'un lot SQL !", "Echec lors de l'execution d'un lot de commandes SQL.")
            Return -1
        End If

        Return resultSql.NbRecords
    End Function

#End Region

#Region " Implémentation (template standard) IDisposable "

    ' IDisposable
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Releases the dump writer and the target worker only on the first call; later calls just
        ' set the flag again.
        If Not _DisposedValue Then
            If disposing Then
                If _LotFile IsNot Nothing Then _LotFile.Dispose()
                If _SQLServ IsNot Nothing Then _SQLServ.Dispose()
            End If
        End If
        _DisposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Ce code ajouté par Visual Basic pour permettre l'implémentation correcte du modèle Disposable.
    Private _DisposedValue As Boolean ' Pour détecter les appels redondants

    ' Ce code ajouté par Visual Basic pour permettre l'implémentation correcte du modèle Disposable.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Ne pas modifier ce code. Pour le nettoyage, placez le code ci-dessus dans la méthode Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region


End Class
End Namespace
