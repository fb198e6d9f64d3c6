' Moves each ledger's settings out of fixed columns of REF_COMPTABILITE into a dated code/value
' table, REF_COMPTABILITE_PARAM, and moves its last-sync user and date into REF_COMPTABILITE_SYNC,
' taking the schema from 170 to 171. FillSqlCommands first queues the two new tables and their
' procedures. It then reads one in-memory snapshot of every ledger joined to its organismes'
' validity dates. Migrate_CodeLogiciel, Migrate_Data and Update_TableComptaSync each turn snapshot
' rows into literal INSERT statements, then queue the drop of the column they copied. Because the
' snapshot lives in memory, later helpers can still read columns whose drop is already queued.
' Values are inlined as SQL literals through AddQuotes and FormatSqlDate, not passed as
' parameters.
Imports GallaTor.Extensions

Namespace Lordaren.InterServices.Data.Updates

''' <summary>
''' Supplies the command list for its base SQL Server updater by overriding FillSqlCommands and
''' filling the queue through the inherited Enqueue helpers.
''' </summary>
Friend NotInheritable Class Version0170To0171Updater
  Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

  Public Sub New()
    ' Passes a worker from InterServicesDataWorker.NewInstance, a new checker and the from/to
    ' schema numbers 170 and 171 to the base updater.
    MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 170, 171)
  End Sub

  ''' <summary>
  ''' Order matters here. The two tables are queued before any INSERT into them. The snapshot is
  ''' read while REF_COMPTABILITE still has its old columns. Update_TableComptabilite runs after the
  ''' parameter copies.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()

    Create_REF_COMPTABILITE_PARAM()
    Create_REF_COMPTABILITE_SYNC()

    ' Read at once with GetDataTable rather than queued, so the rows carry the old columns
    ' CodeLogiciel, Rib, Iban, DtMajEtatRestes and the rest. DISTINCT over compt.* plus the
    ' organisme dates gives one row per ledger and distinct date range. A ledger whose organismes
    ' have two different ranges appears twice, and a ledger with no organisme is absent.
    Dim tCodeLogicielBefore = DatabaseWorker.GetDataTable(
      CommandType.Text,
      "SELECT DISTINCT compt.*, org.DtDebValidite, org.DtFinValidite " &
      "FROM dbo.REF_COMPTABILITE compt " &
      "INNER JOIN dbo.REF_ORGANISME org ON compt.IdComptabilite = org.CodeComptabilite;")

    ' Registers the PARCPT parameter codes. Each ValRef is a CdParametre value written into
    ' REF_COMPTABILITE_PARAM below: LOGI by Migrate_CodeLogiciel, the others by Migrate_Data.
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','LOGI','Logiciel utilisé');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','NEPA','N° d''émetteur pour les prélèvements automatiques');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','NRIB','N° de RIB');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','DRIB','Domiciliation du RIB');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','IBAN','N° IBAN');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','BIC','N° BIC');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','ORDR','Ordre à noter sur les chèques');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','SEPA','N° Emetteur pour prélèvements SEPA');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','MUCE','MUSE : Code Etablissement');")
    ' OCTA is the one boolean parameter; Migrate_Data writes it as 1, and only for true values.
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','OCTA','BELLEMEX : Indique si la comptabilité est liée à BELLEMEX ou non');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('PARCPT','OPCE','BELLEMEX : Préfixe des code produit externes');")

    ' QUAL is the software code that Migrate_CodeLogiciel gives from 2023-01-01 to ledgers still
    ' open on MUSE.
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('LCOMPT','QUAL','Logiciel QUALIAC');")

    ' CAAL and GDSA are the values Update_TableComptabilite writes into the new Groupe column, and
    ' the values sp_SuiviImpaye and sp_getcol_REF_COMPTABILITE_Groupe filter on.
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('GRPCPT','CAAL','Chambre d''agriculture 67/68/Quarelia');")
    Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('GRPCPT','GDSA','G.D.S 67/68/Quarelia');")

    ' Each call below gets the same snapshot and the same INSERT template, whose placeholders are
    ' ledger, parameter code, value, start and end. Every argument is passed already quoted, or as
    ' NULL.
    Migrate_CodeLogiciel(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});")
    ' Each Migrate_Data call copies one old column into rows with the given parameter code, then
    ' queues that column's drop. The final argument marks UsesBellemex as the only boolean source.
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "NEPA", "NumEmetteurPrelAuto", False)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "NRIB", "Rib", False)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "DRIB", "DomiciliationRib", False)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "IBAN", "Iban", False)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "BIC", "Bic", False)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "ORDR", "OrdreCheque", False)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "SEPA", "NumEmetteurSepa", False)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "MUCE", "MuseCodeEtablissement", False)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "OCTA", "UsesBellemex", True)
    Migrate_Data(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});",
                 "OPCE", "BellemexPrefixeCdExt", False)

    ' Gives REF_COMPTABILITE its Groupe and its own validity dates after its old settings have
    ' been moved out.
    Update_TableComptabilite(tCodeLogicielBefore, "UPDATE dbo.REF_COMPTABILITE SET DtDebValidite={1}, DtFinValidite={2} WHERE IdComptabilite={0};")
    ' Still reads CodeLogiciel from the in-memory snapshot, even though Migrate_CodeLogiciel has
    ' already queued that column's drop.
    Update_TableComptaSync(tCodeLogicielBefore, "INSERT INTO dbo.REF_COMPTABILITE_SYNC (CdComptabilite, CdLogiciel, DtLastSync, UserLastSync) VALUES ({0}, {1}, {2}, {3});")

    ' These dates match the MUSE cutoff and QUAL start hard-coded in Migrate_CodeLogiciel, so
    ' change them together. The template already wraps {0} in quotes, so FormatSqlDate output goes
    ' in without AddQuotes.
    Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, RefBoolean, Commentaire) VALUES ('DT_MUSE_ARRET',NULL, '{0}', NULL, 0, 'MUSE : Date d''arrêt d''utilisation du logiciel.');".ToFormatInvariant(FormatSqlDate(2022, 12, 31)))
    Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, RefBoolean, Commentaire) VALUES ('DT_QUALIAC_DEMARRAGE',NULL, '{0}', NULL, 0, 'QUALIAC : Date de mise en route du logiciel.');".ToFormatInvariant(FormatSqlDate(2023, 1, 1)))
  End Sub

  ''' <summary>
  ''' Turns any text into a T-SQL string literal by doubling each single quote and wrapping the
  ''' result in quotes. For example, l'an becomes 'l''an' and CAB becomes 'CAB'. Callers compare
  ''' against these quoted forms, such as "'MUSE'" and "'True'".
  ''' </summary>
  Private Shared Function AddQuotes(txt As String) As String

    Dim retour As String

    retour = txt.Replace("'", "''")
    Return "'" & retour & "'"
  End Function

  ''' <summary>
  ''' Queues the parameter table and its five procedures. The table must exist before the INSERTs
  ''' built by the migration helpers run.
  ''' </summary>
  Private Sub Create_REF_COMPTABILITE_PARAM()

    ' Rows are keyed by an identity id. The unique constraint allows one row per ledger, parameter
    ' code and start date, so two values of the same parameter must differ in DtDebValidite.
    ' Because of NO ACTION, a ledger that still has parameter rows cannot be deleted.
    EnqueueWithInfo("CREATE TABLE dbo.REF_COMPTABILITE_PARAM (" & Environment.NewLine &
                    "  IdParamCompta int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                    "  CdComptabilite varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  CdParametre varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  Valeur varchar(250) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  DtDebValidite datetime NOT NULL," & Environment.NewLine &
                    "  DtFinValidite datetime NULL," & Environment.NewLine &
                    "  CONSTRAINT REF_COMPTABILITE_PARAM_pk PRIMARY KEY CLUSTERED (IdParamCompta)" & Environment.NewLine &
                    "    WITH (" & Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                    "  CONSTRAINT REF_COMPTABILITE_PARAM_uq UNIQUE (CdComptabilite, CdParametre, DtDebValidite)" & Environment.NewLine &
                    "    WITH (" & Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                    "  CONSTRAINT REF_COMPTABILITE_PARAM_fk FOREIGN KEY (CdComptabilite)" & Environment.NewLine &
                    "  REFERENCES dbo.REF_COMPTABILITE (IdComptabilite)" & Environment.NewLine &
                    "  ON UPDATE NO ACTION" & Environment.NewLine &
                    "  ON DELETE NO ACTION" & Environment.NewLine &
                    ")" & Environment.NewLine &
                    "ON [PRIMARY]")

    ' Single write entry point chosen by @MODE. 'I' inserts and returns the new id in
    ' @IdParamCompta via SCOPE_IDENTITY, 'U' overwrites every column of the row with that id, and
    ' 'D' deletes it. Any other mode does nothing.
    EnqueueWithInfo("CREATE PROCEDURE dbo.Action_REF_COMPTABILITE_PARAM" & Environment.NewLine &
                    "       @MODE char(1)," & Environment.NewLine &
                    "       @IdParamCompta int OUTPUT," & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @CdParametre varchar(4)," & Environment.NewLine &
                    "       @Valeur varchar(250)," & Environment.NewLine &
                    "       @DtDebValidite datetime," & Environment.NewLine &
                    "       @DtFinValidite datetime" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine & Environment.NewLine &
                    "     IF (@MODE='I')" & Environment.NewLine &
                    "     BEGIN" & Environment.NewLine &
                    "            INSERT INTO dbo.REF_COMPTABILITE_PARAM" & Environment.NewLine &
                    "                   (CdComptabilite," & Environment.NewLine &
                    "                    CdParametre," & Environment.NewLine &
                    "                    Valeur," & Environment.NewLine &
                    "                    DtDebValidite," & Environment.NewLine &
                    "                    DtFinValidite)" & Environment.NewLine &
                    "            VALUES" & Environment.NewLine &
                    "                   (@CdComptabilite," & Environment.NewLine &
                    "                    @CdParametre," & Environment.NewLine &
                    "                    @Valeur," & Environment.NewLine &
                    "                    @DtDebValidite," & Environment.NewLine &
                    "                    @DtFinValidite);" & Environment.NewLine &
                    "     " & vbTab & vbTab & "SET @IdParamCompta = SCOPE_IDENTITY();" & Environment.NewLine &
                    "     END" & Environment.NewLine & Environment.NewLine &
                    "     IF (@MODE='U')" & Environment.NewLine &
                    "            UPDATE dbo.REF_COMPTABILITE_PARAM" & Environment.NewLine &
                    "            SET CdComptabilite=@CdComptabilite," & Environment.NewLine &
                    "                CdParametre=@CdParametre," & Environment.NewLine &
                    "                Valeur=@Valeur," & Environment.NewLine &
                    "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                    "                DtFinValidite=@DtFinValidite" & Environment.NewLine &
                    "            WHERE IdParamCompta=@IdParamCompta;" & Environment.NewLine & Environment.NewLine &
                    "     IF (@MODE='D')" & Environment.NewLine &
                    "            DELETE FROM dbo.REF_COMPTABILITE_PARAM" & Environment.NewLine &
                    "            WHERE IdParamCompta = @IdParamCompta;" & Environment.NewLine & Environment.NewLine &
                    "END")

    ' Fetches one parameter row by its identity id.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_REF_COMPTABILITE_PARAM_Id" & Environment.NewLine &
                    "       @IdParamCompta int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "  SELECT *" & Environment.NewLine &
                    "  FROM dbo.REF_COMPTABILITE_PARAM" & Environment.NewLine &
                    "  WHERE IdParamCompta=@IdParamCompta" & Environment.NewLine &
                    "END")

    ' Returns the value of one parameter in force on @DtRech. Both bounds are inclusive and a NULL
    ' end is open. With a LOGI MUSE row ending 2022-12-31 and a QUAL row starting 2023-01-01,
    ' @DtRech 2022-12-31 returns MUSE and 2023-01-01 returns QUAL.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_REF_COMPTABILITE_PARAM_ParamDate" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @CdParametre varchar(4)," & Environment.NewLine &
                    "       @DtRech datetime" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "  SELECT *" & Environment.NewLine &
                    "  FROM dbo.REF_COMPTABILITE_PARAM" & Environment.NewLine &
                    "  WHERE ((CdComptabilite=@CdComptabilite)" & Environment.NewLine &
                    "     AND (CdParametre=@CdParametre)" & Environment.NewLine &
                    "     AND (DtDebValidite<=@DtRech)" & Environment.NewLine &
                    "     AND ((DtFinValidite IS NULL) OR (DtFinValidite>=@DtRech)));" & Environment.NewLine & Environment.NewLine &
                    "END")

    ' Same validity test as the previous procedure, applied to every parameter of one ledger,
    ' giving the whole settings set in force on @DtRech.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_COMPTABILITE_PARAM_Date" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @DtRech datetime" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "  SELECT *" & Environment.NewLine &
                    "  FROM dbo.REF_COMPTABILITE_PARAM" & Environment.NewLine &
                    "  WHERE ((CdComptabilite=@CdComptabilite)" & Environment.NewLine &
                    "     AND (DtDebValidite<=@DtRech)" & Environment.NewLine &
                    "     AND ((DtFinValidite IS NULL) OR (DtFinValidite>=@DtRech)));" & Environment.NewLine & Environment.NewLine &
                    "END")

    ' Unfiltered list of all parameter rows, across every ledger and every period.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_COMPTABILITE_PARAM" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "  SELECT *" & Environment.NewLine &
                    "  FROM dbo.REF_COMPTABILITE_PARAM;" & Environment.NewLine &
                    "END")
  End Sub

  ''' <summary>
  ''' Queues the sync table and its two procedures, which must exist before Update_TableComptaSync
  ''' inserts into it.
  ''' </summary>
  Private Sub Create_REF_COMPTABILITE_SYNC()

    ' The composite primary key allows one row per ledger and software pair, and the foreign key
    ' requires the ledger to exist.
    EnqueueWithInfo("CREATE TABLE dbo.REF_COMPTABILITE_SYNC (" & Environment.NewLine &
                    "  CdComptabilite varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  CdLogiciel varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  DtLastSync datetime NOT NULL," & Environment.NewLine &
                    "  UserLastSync varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  CONSTRAINT REF_COMPTABILITE_SYNC_pk PRIMARY KEY CLUSTERED (CdComptabilite, CdLogiciel)" & Environment.NewLine &
                    "    WITH (" & Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                    "  CONSTRAINT REF_COMPTABILITE_SYNC_fk FOREIGN KEY (CdComptabilite)" & Environment.NewLine &
                    "  REFERENCES dbo.REF_COMPTABILITE (IdComptabilite)" & Environment.NewLine &
                    "  ON UPDATE NO ACTION" & Environment.NewLine &
                    "  ON DELETE NO ACTION" & Environment.NewLine &
                    ")" & Environment.NewLine &
                    "ON [PRIMARY]")

    ' Upsert: updates date and user when the ledger/software pair exists, otherwise inserts it.
    ' Callers need not know whether a sync was recorded before.
    EnqueueWithInfo("CREATE PROCEDURE dbo.Update_REF_COMPTABILITE_SYNC" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @CdLogiciel varchar(4)," & Environment.NewLine &
                    "       @DtLastSync datetime," & Environment.NewLine &
                    "       @UserLastSync varchar(50)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine & Environment.NewLine &
                    "     IF EXISTS (SELECT * FROM dbo.REF_COMPTABILITE_SYNC WHERE ((CdComptabilite=@CdComptabilite) AND (CdLogiciel=@CdLogiciel)))" & Environment.NewLine &
                    "     BEGIN" & Environment.NewLine &
                    "            UPDATE dbo.REF_COMPTABILITE_SYNC" & Environment.NewLine &
                    "            SET DtLastSync=@DtLastSync," & Environment.NewLine &
                    "                UserLastSync=@UserLastSync" & Environment.NewLine &
                    "            WHERE ((CdComptabilite=@CdComptabilite) AND (CdLogiciel=@CdLogiciel));" & Environment.NewLine &
                    "     END" & Environment.NewLine &
                    "     ELSE" & Environment.NewLine &
                    "     BEGIN" & Environment.NewLine &
                    "            INSERT INTO dbo.REF_COMPTABILITE_SYNC" & Environment.NewLine &
                    "                   (CdComptabilite," & Environment.NewLine &
                    "                    CdLogiciel," & Environment.NewLine &
                    "                    DtLastSync," & Environment.NewLine &
                    "                    UserLastSync)" & Environment.NewLine &
                    "            VALUES" & Environment.NewLine &
                    "                   (@CdComptabilite," & Environment.NewLine &
                    "                    @CdLogiciel," & Environment.NewLine &
                    "                    @DtLastSync," & Environment.NewLine &
                    "                    @UserLastSync);" & Environment.NewLine &
                    "     END" & Environment.NewLine & Environment.NewLine &
                    "END")

    ' Reads the single sync row for a ledger/software pair, and returns no rows if none was
    ' recorded.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_REF_COMPTABILITE_SYNC" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @CdLogiciel varchar(4)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT *" & Environment.NewLine &
                    "     FROM dbo.REF_COMPTABILITE_SYNC" & Environment.NewLine &
                    "     WHERE ((CdComptabilite=@CdComptabilite) AND (CdLogiciel=@CdLogiciel));" & Environment.NewLine &
                    "END")
  End Sub

  ''' <summary>
  ''' Writes the LOGI parameter for each snapshot row from the old CodeLogiciel column, then drops
  ''' that column. Open-ended MUSE periods are split at the switch to QUAL, and every other period
  ''' is copied with its own range.
  ''' </summary>
  Private Sub Migrate_CodeLogiciel(refTb As DataTable, tSql As String)

    Dim oIdComptabilite, oCodeLogiciel As String
    Dim dtDebValidite, dtFinValidite As Date
    ' Holds the ledgers that already got their open-ended QUAL row. A ledger can occur in several
    ' snapshot rows, and a second QUAL row with the same 2023-01-01 start would break the unique
    ' constraint on (CdComptabilite, CdParametre, DtDebValidite).
    Dim qualLedgers As New System.Collections.Generic.HashSet(Of String)

    For Each r As DataRow In refTb.Rows
      oIdComptabilite = AddQuotes(r("IdComptabilite").ToString())
      oCodeLogiciel = AddQuotes(r("CodeLogiciel").ToString())
      ' Start and end come from the organisme columns of the snapshot. CDate on a DBNull start
      ' throws, so every joined organisme needs a start date.
      dtDebValidite = CDate(r("DtDebValidite"))

      If r.IsNull("DtFinValidite") Then
        ' Compares against the quoted form produced by AddQuotes. Example: ledger CAB on MUSE with
        ' no end gives a LOGI MUSE row from its start to 2022-12-31. It also gives, once per
        ' ledger, a LOGI QUAL row from 2023-01-01 with a NULL end.
        If oCodeLogiciel = "'MUSE'" Then
          Enqueue(tSql.ToFormatInvariant(oIdComptabilite, "'LOGI'", oCodeLogiciel, AddQuotes(FormatSqlDate(dtDebValidite)), AddQuotes(FormatSqlDate(2022, 12, 31))))
          If qualLedgers.Add(oIdComptabilite) Then
            Enqueue(tSql.ToFormatInvariant(oIdComptabilite, "'LOGI'", "'QUAL'", AddQuotes(FormatSqlDate(2023, 1, 1)), "NULL"))
          End If
        Else
          ' Any other software with no end date stays open-ended unchanged.
          Enqueue(tSql.ToFormatInvariant(oIdComptabilite, "'LOGI'", oCodeLogiciel, AddQuotes(FormatSqlDate(dtDebValidite)), "NULL"))
        End If
      Else
        ' A closed period is copied with its own end, even for MUSE, and gets no QUAL successor.
        dtFinValidite = CDate(r("DtFinValidite"))
        Enqueue(tSql.ToFormatInvariant(oIdComptabilite, "'LOGI'", oCodeLogiciel, AddQuotes(FormatSqlDate(dtDebValidite)), AddQuotes(FormatSqlDate(dtFinValidite))))
      End If
    Next

    ' Dropped after its values have been turned into queued INSERT literals.
    ' Update_TableComptaSync reads this column from refTb, not from the table.
    EnqueueDropColumn("dbo", "REF_COMPTABILITE", "CodeLogiciel", True)
  End Sub

  ''' <summary>
  ''' Copies one old REF_COMPTABILITE column into REF_COMPTABILITE_PARAM rows coded codeParam,
  ''' carrying each organisme's validity range, then queues that column's drop. Rows where the
  ''' column is NULL produce nothing.
  ''' </summary>
  Private Sub Migrate_Data(refTb As DataTable, tSql As String, codeParam As String, dataFieldName As String, fieldIsBool As Boolean)

    Dim oIdComptabilite, oValeur As String
    Dim dtDebValidite, dtFinValidite As Date

    For Each r As DataRow In refTb.Rows
      If Not r.IsNull(dataFieldName) Then
        oIdComptabilite = AddQuotes(r("IdComptabilite").ToString())
        ' The value goes through ToString before quoting, so a Boolean arrives here as 'True' or
        ' 'False'.
        oValeur = AddQuotes(r(dataFieldName).ToString())
        dtDebValidite = CDate(r("DtDebValidite"))

        ' Boolean sources keep only true values, stored as the unquoted number 1, and a false
        ' value writes no row. Example: UsesBellemex True becomes Valeur 1, and False is skipped.
        If fieldIsBool Then
          If oValeur <> "'True'" Then
            Continue For
          Else
            oValeur = "1"
          End If
        End If

        ' Uses the same open/closed split as Migrate_CodeLogiciel but without the MUSE/QUAL
        ' handling, so the value carries on unchanged across the software switch.
        If r.IsNull("DtFinValidite") Then
          Enqueue(tSql.ToFormatInvariant(oIdComptabilite, AddQuotes(codeParam), oValeur, AddQuotes(FormatSqlDate(dtDebValidite)), "NULL"))
        Else
          dtFinValidite = CDate(r("DtFinValidite"))
          Enqueue(tSql.ToFormatInvariant(oIdComptabilite, AddQuotes(codeParam), oValeur, AddQuotes(FormatSqlDate(dtDebValidite)), AddQuotes(FormatSqlDate(dtFinValidite))))
        End If
      End If
    Next

    ' Queued after all of this column's INSERTs, which already hold their values as literals.
    EnqueueDropColumn("dbo", "REF_COMPTABILITE", dataFieldName, True)
  End Sub

  ''' <summary>
  ''' Reshapes REF_COMPTABILITE itself. It removes one ledger, adds Groupe and validity dates filled
  ''' from the snapshot, and makes the start date mandatory. It then alters or creates the
  ''' procedures that use those columns.
  ''' </summary>
  Private Sub Update_TableComptabilite(refTb As DataTable, tSql As String)

    ' GDH's snapshot rows still produce UPDATEs below; those UPDATEs then match no row.
    Enqueue("DELETE FROM dbo.REF_COMPTABILITE WHERE IdComptabilite='GDH';")

    EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "Groupe", "varchar(4)", True)

    ' Ledgers not listed in either statement keep a NULL Groupe. They are never returned by
    ' sp_SuiviImpaye or sp_getcol_REF_COMPTABILITE_Groupe, which match Groupe by equality.
    Enqueue("UPDATE dbo.REF_COMPTABILITE SET Groupe='CAAL' WHERE IdComptabilite IN ('CAB', 'CAH', 'CAI', 'CAR', 'CRA');")
    Enqueue("UPDATE dbo.REF_COMPTABILITE SET Groupe='GDSA' WHERE IdComptabilite IN ('GDB', 'GDS');")

    ' Added before being filled; DtDebValidite becomes NOT NULL only after the loop below has set
    ' it.
    EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "DtDebValidite", "datetime", True)
    EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "DtFinValidite", "datetime", True)

    Dim oIdComptabilite As String
    Dim dtDebValidite, dtFinValidite As Date
    ' Queues one UPDATE per snapshot row, keyed by ledger. When a ledger appears in several rows,
    ' the last row processed sets its dates.
    For Each r As DataRow In refTb.Rows
      oIdComptabilite = AddQuotes(r("IdComptabilite").ToString())
      dtDebValidite = CDate(r("DtDebValidite"))

      If r.IsNull("DtFinValidite") Then
        Enqueue(tSql.ToFormatInvariant(oIdComptabilite, AddQuotes(FormatSqlDate(dtDebValidite)), "NULL"))
      Else

        dtFinValidite = CDate(r("DtFinValidite"))
        Enqueue(tSql.ToFormatInvariant(oIdComptabilite, AddQuotes(FormatSqlDate(dtDebValidite)), AddQuotes(FormatSqlDate(dtFinValidite))))
      End If
    Next

    ' Succeeds only if every remaining ledger received a start date, which means each one was
    ' linked to at least one organisme in the snapshot.
    Enqueue("ALTER TABLE dbo.REF_COMPTABILITE ALTER COLUMN DtDebValidite datetime NOT NULL;")

    ' The procedure now takes Groupe and both dates. In 'U' mode IdComptabilite is the key and is
    ' never changed.
    EnqueueWithInfo("ALTER PROCEDURE dbo.Action_REF_COMPTABILITE" & Environment.NewLine &
        "       @MODE char(1)," & Environment.NewLine &
        "       @IdComptabilite varchar(3)," & Environment.NewLine &
        "       @Libelle varchar(100)," & Environment.NewLine &
        "       @Groupe varchar(4)," & Environment.NewLine &
        "       @DtDebValidite datetime," & Environment.NewLine &
        "       @DtFinValidite datetime" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine & Environment.NewLine &
        "     IF (@MODE='I')" & Environment.NewLine &
        "     BEGIN" & Environment.NewLine &
        "            INSERT INTO dbo.REF_COMPTABILITE" & Environment.NewLine &
        "                   (IdComptabilite," & Environment.NewLine &
        "                    Libelle," & Environment.NewLine &
        "                    Groupe," & Environment.NewLine &
        "                    DtDebValidite," & Environment.NewLine &
        "                    DtFinValidite)" & Environment.NewLine &
        "            VALUES" & Environment.NewLine &
        "                   (@IdComptabilite," & Environment.NewLine &
        "                    @Libelle," & Environment.NewLine &
        "                    @Groupe," & Environment.NewLine &
        "                    @DtDebValidite," & Environment.NewLine &
        "                    @DtFinValidite);" & Environment.NewLine &
        "     END" & Environment.NewLine & Environment.NewLine &
        "     IF (@MODE='U')" & Environment.NewLine &
        "            UPDATE dbo.REF_COMPTABILITE" & Environment.NewLine &
        "            SET Libelle=@Libelle," & Environment.NewLine &
        "                Groupe=@Groupe," & Environment.NewLine &
        "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
        "                DtFinValidite=@DtFinValidite" & Environment.NewLine &
        "            WHERE IdComptabilite=@IdComptabilite;" & Environment.NewLine & Environment.NewLine &
        "     IF (@MODE='D')" & Environment.NewLine &
        "            DELETE FROM dbo.REF_COMPTABILITE" & Environment.NewLine &
        "            WHERE IdComptabilite = @IdComptabilite;" & Environment.NewLine & Environment.NewLine &
        "END")

    ' sp_SuiviImpaye below covers the CL-only case through @FiltrerOnlyCL=1, in place of this
    ' dropped procedure.
    EnqueueDropProcedure("dbo.sp_SuiviImpayeCL", True)
    ' Lists unpaid, uncancelled, billed invoices of ledgers in @GroupeComptabilite whose emission
    ' date is on or before @DtMaxEmissionFact. Emission is the billing date, replaced by the MUSE
    ' title date when a title exists. Each Filtrer flag set to 0 turns its condition off.
    ' @FiltrerOnlyCL=1 keeps only invoices whose NumeroTiers matches a CL_UL row with TDaCes NULL.
    ' It reads cpt.Groupe, so it must follow that column's creation.
    EnqueueWithInfo("ALTER PROCEDURE dbo.sp_SuiviImpaye" & Environment.NewLine &
                    "       @DtMaxEmissionFact datetime," & Environment.NewLine &
                    "       @FiltrerGroupePrestation bit," & Environment.NewLine &
                    "       @GroupePrestation varchar(4)," & Environment.NewLine &
                    "       @FiltrerOnlyCL bit," & Environment.NewLine &
                    "       @GroupeComptabilite varchar(4)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine & Environment.NewLine &
                    "   /* Création d'une table temporaire */" & Environment.NewLine &
                    "   CREATE TABLE #tmpSuiviImpaye(" & Environment.NewLine &
                    "                [IdFacture] int NOT NULL," & Environment.NewLine &
                    "                [DtMiseEnFact] datetime NOT NULL," & Environment.NewLine &
                    "                [DtTitre] datetime NULL," & Environment.NewLine &
                    "                [DtEmission] datetime NULL)" & Environment.NewLine & Environment.NewLine &
                    "   /* Remplissage de la table temporaire */" & Environment.NewLine &
                    "   INSERT INTO #tmpSuiviImpaye" & Environment.NewLine &
                    "   SELECT fa.IdFacture," & Environment.NewLine &
                    "          fa.DtMiseEnFact," & Environment.NewLine &
                    "          ti.DtTitre," & Environment.NewLine &
                    "          fa.DtMiseEnFact AS DtEmission" & Environment.NewLine &
                    "   FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                    "   INNER JOIN dbo.FAC_PRESTATIONS prest ON fa.CdPrestation = prest.IdPrestation" & Environment.NewLine &
                    "   INNER JOIN dbo.REF_ORGANISME org ON fa.CdOrganisme = org.IdOrganisme" & Environment.NewLine &
                    "   INNER JOIN dbo.REF_COMPTABILITE cpt ON org.CodeComptabilite = cpt.IdComptabilite" & Environment.NewLine &
                    "   LEFT JOIN (SELECT * FROM EDE.belterex.CL_UL WHERE TDaCes IS NULL) ul ON fa.NumeroTiers = ul.Cheptel" & Environment.NewLine &
                    "   LEFT JOIN dbo.FAC_MUSE_TITRE ti ON fa.CdMuseTitre = ti.IdMuseTitre" & Environment.NewLine &
                    "   WHERE ((fa.ResteAPayer>0)" & Environment.NewLine &
                    "      AND (fa.DtMiseEnFact IS NOT NULL)" & Environment.NewLine &
                    "      AND (((@FiltrerGroupePrestation=1) AND (prest.Groupe=@GroupePrestation)) OR (@FiltrerGroupePrestation=0))" & Environment.NewLine &
                    "      AND (((@FiltrerOnlyCL=1) AND (ul.Cheptel IS NOT NULL)) OR (@FiltrerOnlyCL=0))" & Environment.NewLine &
                    "      AND (fa.Annule=0)" & Environment.NewLine &
                    "      AND (cpt.Groupe=@GroupeComptabilite));" & Environment.NewLine & Environment.NewLine &
                    "  /* Mise à jour de DtEmission s'il y a un titre */" & Environment.NewLine &
                    "  UPDATE #tmpSuiviImpaye" & Environment.NewLine &
                    "  SET DtEmission=DtTitre" & Environment.NewLine &
                    "  WHERE DtTitre IS NOT NULL;" & Environment.NewLine & Environment.NewLine &
                    "  /* Renvoi des factures où DtEmission<=@DtMaxEmissionFact */" & Environment.NewLine &
                    "  SELECT fa.*" & Environment.NewLine &
                    "  FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                    "  INNER JOIN #tmpSuiviImpaye imp ON fa.IdFacture = imp.IdFacture" & Environment.NewLine &
                    "  WHERE (imp.DtEmission<=@DtMaxEmissionFact);" & Environment.NewLine & Environment.NewLine &
                    "  /* Suppression de la table temporaire */" & Environment.NewLine &
                    "  DROP TABLE #tmpSuiviImpaye;" & Environment.NewLine & Environment.NewLine &
                    "END")

    ' Lists the ledgers of one group, such as CAAL or GDSA.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_COMPTABILITE_Groupe" & Environment.NewLine &
        "       @Groupe varchar(4)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        "  SELECT *" & Environment.NewLine &
        "  FROM dbo.REF_COMPTABILITE" & Environment.NewLine &
        "  WHERE Groupe=@Groupe;" & Environment.NewLine &
        "END")

  End Sub

  ''' <summary>
  ''' Moves the last-sync date and user into REF_COMPTABILITE_SYNC under the ledger's old software
  ''' code, then drops the two source columns.
  ''' </summary>
  Private Sub Update_TableComptaSync(refTb As DataTable, tSql As String)

    Dim oIdComptabilite, oCodeLogiciel, oUserMajEtatRestes As String
    Dim dtMajEtatRestes As Date
    For Each r As DataRow In refTb.Rows
      ' A row is copied only when software, date and user are all present, because each target
      ' column is NOT NULL. The key is (CdComptabilite, CdLogiciel), so each ledger and software
      ' pair can be inserted only once.
      If (Not r.IsNull("CodeLogiciel")) AndAlso (Not r.IsNull("DtMajEtatRestes")) AndAlso (Not r.IsNull("UserMajEtatRestes")) Then
        oIdComptabilite = AddQuotes(r("IdComptabilite").ToString())

        ' Uses the raw software code, MUSE included, not the QUAL value that Migrate_CodeLogiciel
        ' adds.
        oCodeLogiciel = AddQuotes(r("CodeLogiciel").ToString())
        dtMajEtatRestes = CDate(r("DtMajEtatRestes"))
        oUserMajEtatRestes = AddQuotes(r("UserMajEtatRestes").ToString())

        Enqueue(tSql.ToFormatInvariant(oIdComptabilite, oCodeLogiciel, AddQuotes(FormatSqlDate(dtMajEtatRestes)), oUserMajEtatRestes))
      End If
    Next

    ' Both drops follow the loop, whose INSERTs already hold the values as literals.
    EnqueueDropColumn("dbo", "REF_COMPTABILITE", "DtMajEtatRestes", True)
    EnqueueDropColumn("dbo", "REF_COMPTABILITE", "UserMajEtatRestes", True)
  End Sub
End Class
End Namespace
