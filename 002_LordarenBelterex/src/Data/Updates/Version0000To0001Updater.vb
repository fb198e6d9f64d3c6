' Upgrades a SQL Server database from step 0 to step 1 by queuing DDL and DML statements through
' the inherited Enqueue helpers. FillSqlCommands overrides the base hook and calls the private
' builder methods in a fixed sequence, and each builder appends the statements for one table. The
' progs tables get their columns renamed one by one, and their CRUD stored procedures are altered
' or created to use the new names. A new instruction table is added as a child of MAJIC_TABLES.
' Two belterex tables, BOV and FG, are created together with insert procedures that load rows from
' text dates. The class declares no fields, and everything it produces goes through the base
' class's queue methods.
Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' The class is Friend and NotInheritable, so only code in this assembly can build it and nothing
  ''' can derive from it. All of its work is to fill the inherited queue in the order
  ''' FillSqlCommands calls the builders.
  ''' </summary>
  Friend NotInheritable Class Version0000To0001Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region " Constructeur "

    Public Sub New()
      ' Passes a new data worker and a new BelterexDataChecker to the base updater, together with
      ' 0 and 1, which match the 0000 and 0001 in the class name. The constructor sets up nothing
      ' else, so every statement comes from FillSqlCommands.
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 0, 1)
    End Sub

#End Region

#Region " FillSqlCommands "

    ''' <summary>
    ''' The order matters. The foreign keys are dropped before any renames and recreated last,
    ''' because Ajout_CleEtrangeres names IdElement, IdProg and CdElement, which exist only after
    ''' the renames. Maj_InstructionSql must come after Maj_Tables because its key references
    ''' MAJIC_TABLES.IdTable, which Maj_Tables creates by renaming IDTABL. Maj_Bov and Maj_Fg touch
    ''' only the belterex schema.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' The three keys dropped here are exactly the three recreated in Ajout_CleEtrangeres. The
      ' schema therefore ends with the same constraint names, now pointing at the renamed columns.
      Suppression_CleEtrangeres()

      ' Maj_Elements must come before Maj_Prog, because the new sp_getcol_MAJIC_PROG_Programme
      ' joins on MAJIC_ELEMENTS.IdElement and orders by NumColonne and NumLigne. Those names exist
      ' only after the element renames.
      Maj_Elements()
      Maj_ProgRef()
      Maj_Prog()
      Maj_Tables()
      Maj_InstructionSql()

      Maj_Bov()
      Maj_Fg()

      Ajout_CleEtrangeres()
    End Sub

#End Region

    ''' <summary>
    ''' Each drop names both the table and the constraint, so both must match the version 0
    ''' database. MAJIC_PROG has two keys, one for each parent table it references.
    ''' </summary>
    Private Sub Suppression_CleEtrangeres()
      MyBase.EnqueueDropForeignKey("progs.MAJIC_TABLES", "MAJIC_TABLES_fk")
      MyBase.EnqueueDropForeignKey("progs.MAJIC_PROG", "MAJIC_PROG_fk")
      MyBase.EnqueueDropForeignKey("progs.MAJIC_PROG", "MAJIC_PROG_fk2")
    End Sub

    Private Sub Maj_ProgRef()
      ' Only the letter case changes here, from IDProg to IdProg. The rename is queued before the
      ' procedure statements below, which all spell the column IdProg.
      MyBase.EnqueueRenameField("progs.MAJIC_PROG_REF.[IDProg]", "IdProg")

      ' This is ALTER rather than CREATE, so the procedure must already exist in the version 0
      ' database or the statement fails. @MODE picks the action: 'I' inserts, 'U' updates
      ' Description for the given IdProg, and 'D' deletes that row. Any other letter matches none
      ' of the three IF blocks and changes nothing.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE progs.Action_MAJIC_PROG_REF" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdProg char(2)," & Environment.NewLine &
"       @Description varchar(100)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            INSERT INTO progs.MAJIC_PROG_REF" & Environment.NewLine &
"                   (IdProg," & Environment.NewLine &
"                    Description)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@IdProg," & Environment.NewLine &
"                    @Description);" & Environment.NewLine &
"" & Environment.NewLine &
"      IF (@MODE='U')" & Environment.NewLine &
"            UPDATE progs.MAJIC_PROG_REF" & Environment.NewLine &
"            SET Description = @Description" & Environment.NewLine &
"            WHERE IdProg = @IdProg;" & Environment.NewLine &
"" & Environment.NewLine &
"      IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM progs.MAJIC_PROG_REF" & Environment.NewLine &
"            WHERE IdProg = @IdProg;" & Environment.NewLine &
"" & Environment.NewLine &
"END")

      ' This is CREATE, so the statement fails if a procedure with this name already exists. It
      ' returns every column of the one reference row whose IdProg matches, or an empty result
      ' when none does.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_MAJIC_PROG_REF" & Environment.NewLine &
"       @IdProg char(2)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_PROG_REF" & Environment.NewLine &
"  WHERE IdProg=@IdProg;" & Environment.NewLine &
"END")

      ' Takes no parameters and lists the whole reference table sorted by IdProg.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_MAJIC_PROG_REF" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_PROG_REF" & Environment.NewLine &
"  ORDER BY IdProg;" & Environment.NewLine &
"END")
    End Sub

    ''' <summary>
    ''' No MAJIC_PROG columns are renamed; only the procedures that work on the table change.
    ''' </summary>
    Private Sub Maj_Prog()
      ' Before any write, NomUtil is normalized. It is forced to '[vide]' for every CdProg other
      ' than 'DI', and a null NomUtil also becomes '[vide]'. Examples: CdProg 'AB' with NomUtil
      ' 'x' stores '[vide]'; 'DI' with null stores '[vide]'; 'DI' with 'x' stores 'x'. The delete
      ' compares against the normalized value, so a non-DI row is deleted whatever NomUtil the
      ' caller passes. Only modes 'I' and 'D' are handled, and any other letter does nothing.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE progs.Action_MAJIC_PROG" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @CdProg char(2)," & Environment.NewLine &
"       @CdElement int," & Environment.NewLine &
"       @NomUtil varchar(20)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
"     IF (@CdProg not like 'DI') SET @NomUtil = '[vide]';" & Environment.NewLine &
"     IF (@NomUtil is null) SET @NomUtil = '[vide]';" & Environment.NewLine &
"" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            INSERT INTO progs.MAJIC_PROG" & Environment.NewLine &
"                   (CdProg," & Environment.NewLine &
"                   CdElement," & Environment.NewLine &
"                   NomUtil)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@CdProg," & Environment.NewLine &
"                   @CdElement," & Environment.NewLine &
"                   @NomUtil);" & Environment.NewLine &
"" & Environment.NewLine &
"      IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM progs.MAJIC_PROG" & Environment.NewLine &
"            WHERE ((CdProg = @CdProg)" & Environment.NewLine &
"            AND (CdElement = @CdElement)" & Environment.NewLine &
"            AND (NomUtil = @NomUtil));" & Environment.NewLine &
"" & Environment.NewLine &
"END")

      ' Unlike the action procedure, this lookup does not normalize NomUtil. A caller looking for
      ' a row whose CdProg is not 'DI' must pass '[vide]' to find it. Under the default ANSI_NULLS
      ' setting, a null @NomUtil matches no row.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_MAJIC_PROG" & Environment.NewLine &
"       @CdElement int," & Environment.NewLine &
"       @CdProg char(2)," & Environment.NewLine &
"       @NomUtil varchar(20)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_PROG" & Environment.NewLine &
"  WHERE ((CdElement=@CdElement) AND (CdProg=@CdProg) AND (NomUtil=@NomUtil));" & Environment.NewLine &
"END")

      ' Returns the program rows attached to one element, ordered by program code.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_MAJIC_PROG_Element" & Environment.NewLine &
"       @CdElement int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_PROG" & Environment.NewLine &
"  WHERE CdElement=@CdElement" & Environment.NewLine &
"  ORDER BY CdProg;" & Environment.NewLine &
"END")

      ' Setting @WithNX to 1 also returns rows whose CdProg is 'NX'. Example: @CdProg 'AB' with
      ' @WithNX 1 returns the AB and NX rows, while @WithNX 0 returns only the AB rows. The inner
      ' join leaves out program rows that have no matching element. Through SELECT * it returns
      ' the columns of both tables, ordered by the element's NumColonne and then NumLigne.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_MAJIC_PROG_Programme" & Environment.NewLine &
"       @CdProg char(2)," & Environment.NewLine &
"       @WithNX bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_PROG" & Environment.NewLine &
"  INNER JOIN progs.MAJIC_ELEMENTS ON (progs.MAJIC_PROG.CdElement = progs.MAJIC_ELEMENTS.IdElement)" & Environment.NewLine &
"  WHERE (" & Environment.NewLine &
"         (CdProg=@CdProg)" & Environment.NewLine &
"         OR" & Environment.NewLine &
"         ((CdProg='NX') AND (@WithNX=1))" & Environment.NewLine &
"        )" & Environment.NewLine &
"  ORDER BY NumColonne ASC, NumLigne ASC;" & Environment.NewLine &
"END")
    End Sub

    ''' <summary>
    ''' Renames every listed MAJIC_ELEMENTS column to its new spelling, then alters the action
    ''' procedure and creates two read procedures. All three procedures use only the new names.
    ''' </summary>
    Private Sub Maj_Elements()
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[IDElement]", "IdElement")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[TYPPAN]", "TypePanel")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[TITLBL]", "TitreLabel")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[TITTBL]", "TitreElement")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[NUMCOL]", "NumColonne")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[NUMLIG]", "NumLigne")
      ' The type and collation change runs while the column still has its old name DESCRI, and the
      ' rename follows. Swapping the two lines would make the ALTER name a column that no longer
      ' exists. The new width of 50 matches the @Description varchar(50) parameter of
      ' Action_MAJIC_ELEMENTS.
      MyBase.Enqueue("ALTER TABLE [progs].[MAJIC_ELEMENTS] ALTER COLUMN [DESCRI] varchar(50) COLLATE French_CI_AS")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[DESCRI]", "Description")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[SPGLBE]", "ProcDebut")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[GLDTMA]", "DtMaj")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[GLNBEN]", "NbEnr")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[GLEXTI]", "TpsExec")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[SPGLAF]", "ProcFin")
      MyBase.EnqueueRenameField("progs.MAJIC_ELEMENTS.[MODREC]", "ModeRechargement")

      ' Mode 'I' inserts every column except IdElement and returns the new key through the OUTPUT
      ' parameter using SCOPE_IDENTITY. This relies on IdElement being an identity column, and any
      ' value the caller passes in it is ignored on insert. Mode 'U' overwrites every column of
      ' the row with that IdElement, and 'D' deletes it. Once the NO ACTION keys are recreated,
      ' deleting an element that MAJIC_PROG or MAJIC_TABLES rows still reference fails.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE progs.Action_MAJIC_ELEMENTS" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdElement int OUTPUT," & Environment.NewLine &
"       @TypePanel char(1)," & Environment.NewLine &
"       @TitreLabel varchar(15)," & Environment.NewLine &
"       @TitreElement varchar(7)," & Environment.NewLine &
"       @NumColonne tinyint," & Environment.NewLine &
"       @NumLigne tinyint," & Environment.NewLine &
"       @Description varchar(50)," & Environment.NewLine &
"       @ProcDebut varchar(100)," & Environment.NewLine &
"       @ProcFin varchar(100)," & Environment.NewLine &
"       @DtMaj datetime," & Environment.NewLine &
"       @NbEnr int," & Environment.NewLine &
"       @TpsExec bigint," & Environment.NewLine &
"       @ModeRechargement tinyint" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='I')" & Environment.NewLine &
"       BEGIN" & Environment.NewLine &
"            INSERT INTO progs.MAJIC_ELEMENTS" & Environment.NewLine &
"                   (TypePanel," & Environment.NewLine &
"                    TitreLabel," & Environment.NewLine &
"                    TitreElement," & Environment.NewLine &
"                    NumColonne," & Environment.NewLine &
"                    NumLigne," & Environment.NewLine &
"                    Description," & Environment.NewLine &
"                    ProcDebut," & Environment.NewLine &
"                    ProcFin," & Environment.NewLine &
"                    DtMaj," & Environment.NewLine &
"                    NbEnr," & Environment.NewLine &
"                    TpsExec," & Environment.NewLine &
"                    ModeRechargement)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@TypePanel," & Environment.NewLine &
"                    @TitreLabel," & Environment.NewLine &
"                    @TitreElement," & Environment.NewLine &
"                    @NumColonne," & Environment.NewLine &
"                    @NumLigne," & Environment.NewLine &
"                    @Description," & Environment.NewLine &
"                    @ProcDebut," & Environment.NewLine &
"                    @ProcFin," & Environment.NewLine &
"                    @DtMaj," & Environment.NewLine &
"                    @NbEnr," & Environment.NewLine &
"                    @TpsExec," & Environment.NewLine &
"                    @ModeRechargement);" & Environment.NewLine &
"            SET @IdElement = SCOPE_IDENTITY();" & Environment.NewLine &
"       END" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='U')" & Environment.NewLine &
"            UPDATE progs.MAJIC_ELEMENTS" & Environment.NewLine &
"            SET TypePanel=@TypePanel," & Environment.NewLine &
"                TitreLabel=@TitreLabel," & Environment.NewLine &
"                TitreElement=@TitreElement," & Environment.NewLine &
"                NumColonne=@NumColonne," & Environment.NewLine &
"                NumLigne=@NumLigne," & Environment.NewLine &
"                Description=@Description," & Environment.NewLine &
"                ProcDebut=@ProcDebut," & Environment.NewLine &
"                ProcFin=@ProcFin," & Environment.NewLine &
"                DtMaj=@DtMaj," & Environment.NewLine &
"                NbEnr=@NbEnr," & Environment.NewLine &
"                TpsExec=@TpsExec," & Environment.NewLine &
"                ModeRechargement=@ModeRechargement" & Environment.NewLine &
"            WHERE IdElement=@IdElement;" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM progs.MAJIC_ELEMENTS" & Environment.NewLine &
"            WHERE IdElement=@IdElement;" & Environment.NewLine &
"" & Environment.NewLine &
"END")

      ' Reads one row by key and returns an empty result when the IdElement is unknown.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_MAJIC_ELEMENTS" & Environment.NewLine &
"       @IdElement int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_ELEMENTS" & Environment.NewLine &
"  WHERE IdElement=@IdElement;" & Environment.NewLine &
"END")

      ' Sorts by column and then by line, the same order sp_getcol_MAJIC_PROG_Programme uses.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_MAJIC_ELEMENTS" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_ELEMENTS" & Environment.NewLine &
"  ORDER BY NumColonne, NumLigne;" & Environment.NewLine &
"END")
    End Sub

    ''' <summary>
    ''' Brings MAJIC_TABLES to its new layout in three phases: renames, the ModeEffacement column
    ''' built from two flag columns, and drops. Its procedures come last, once every column has its
    ''' final name.
    ''' </summary>
    Private Sub Maj_Tables()
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[IDTABL]", "IdTable")
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[CDELEM]", "CdElement")
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[NOMTBL]", "TitreTable")
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[SPTBBE]", "ProcDebut")

      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[NOTBLO]", "NomTableLocale")

      ' The column is added as nullable first, because SQL Server cannot add a NOT NULL column
      ' without a default to a table that already holds rows. It is filled by the three updates
      ' and only then made NOT NULL.
      MyBase.Enqueue("ALTER TABLE [progs].[MAJIC_TABLES] ADD [ModeEffacement] tinyint NULL")
      ' Every row starts at 1. Rows with DELALL set get 2, and rows with FILDEL set get 3. FILDEL
      ' is applied last, so it wins when both flags are 1. Examples: DELALL 1 with FILDEL 0 gives
      ' 2; both at 1 gives 3; both 0 or null gives 1. These updates read DELALL and FILDEL, so
      ' they must stay ahead of the drops further down.
      MyBase.Enqueue("UPDATE [progs].[MAJIC_TABLES] SET [ModeEffacement]=1;")
      MyBase.Enqueue("UPDATE [progs].[MAJIC_TABLES] SET [ModeEffacement]=2 WHERE [DELALL]=1;")
      MyBase.Enqueue("UPDATE [progs].[MAJIC_TABLES] SET [ModeEffacement]=3 WHERE [FILDEL]=1;")
      ' This succeeds only because the first update gave every row a value; a row left null would
      ' make this ALTER fail.
      MyBase.Enqueue("ALTER TABLE [progs].[MAJIC_TABLES] ALTER COLUMN [ModeEffacement] tinyint NOT NULL")

      ' The column is widened to varchar(1000) with the French_CI_AS collation while it still has
      ' its old name FILTRE, and the rename follows. The width matches @SqlEffacement in the
      ' altered procedure and the SqlText column of the new instruction table.
      MyBase.Enqueue("ALTER TABLE [progs].[MAJIC_TABLES] ALTER COLUMN [FILTRE] varchar(1000) COLLATE French_CI_AS")
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[FILTRE]", "SqlEffacement")

      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[SPTBCH]", "ProcChargement")
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[SPTBAF]", "ProcFin")
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[TBDTMA]", "DtMaj")
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[TBNBEN]", "NbEnr")
      MyBase.EnqueueRenameField("progs.MAJIC_TABLES.[TBEXTI]", "TpsExec")

      ' These drops come only after the ModeEffacement updates have read DELALL and FILDEL. NOTBDI
      ' gets no replacement, and the altered procedure does not name it.
      MyBase.EnqueueDropColumn("progs", "MAJIC_TABLES", "[DELALL]", True)
      MyBase.EnqueueDropColumn("progs", "MAJIC_TABLES", "[FILDEL]", True)
      MyBase.EnqueueDropColumn("progs", "MAJIC_TABLES", "[NOTBDI]", True)

      ' Follows the same I/U/D pattern as the element procedure: insert returns the new IdTable
      ' through SCOPE_IDENTITY, and update and delete find the row by IdTable. ModeEffacement is
      ' NOT NULL in the table, so an insert or update that passes null for it fails. Once
      ' MAJIC_INSTRUCTIONSQL exists, deleting a table row that still has instructions fails
      ' because of that table's NO ACTION key.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE progs.Action_MAJIC_TABLES" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdTable int OUTPUT," & Environment.NewLine &
"       @CdElement int," & Environment.NewLine &
"       @TitreTable varchar(30)," & Environment.NewLine &
"       @ProcDebut varchar(100)," & Environment.NewLine &
"       @ProcChargement varchar(100)," & Environment.NewLine &
"       @SqlEffacement varchar(1000)," & Environment.NewLine &
"       @NomTableLocale varchar(30)," & Environment.NewLine &
"       @ProcFin varchar(100)," & Environment.NewLine &
"       @DtMaj datetime," & Environment.NewLine &
"       @NbEnr int," & Environment.NewLine &
"       @TpsExec bigint," & Environment.NewLine &
"       @ModeEffacement tinyint" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='I')" & Environment.NewLine &
"       BEGIN" & Environment.NewLine &
"            INSERT INTO progs.MAJIC_TABLES" & Environment.NewLine &
"                   (CdElement," & Environment.NewLine &
"                    TitreTable," & Environment.NewLine &
"                    ProcDebut," & Environment.NewLine &
"                    ProcChargement," & Environment.NewLine &
"                    SqlEffacement," & Environment.NewLine &
"                    NomTableLocale," & Environment.NewLine &
"                    ProcFin," & Environment.NewLine &
"                    DtMaj," & Environment.NewLine &
"                    NbEnr," & Environment.NewLine &
"                    TpsExec," & Environment.NewLine &
"                    ModeEffacement)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@CdElement," & Environment.NewLine &
"                    @TitreTable," & Environment.NewLine &
"                    @ProcDebut," & Environment.NewLine &
"                    @ProcChargement," & Environment.NewLine &
"                    @SqlEffacement," & Environment.NewLine &
"                    @NomTableLocale," & Environment.NewLine &
"                    @ProcFin," & Environment.NewLine &
"                    @DtMaj," & Environment.NewLine &
"                    @NbEnr," & Environment.NewLine &
"                    @TpsExec," & Environment.NewLine &
"                    @ModeEffacement);" & Environment.NewLine &
"            SET @IdTable = SCOPE_IDENTITY();" & Environment.NewLine &
"       END" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='U')" & Environment.NewLine &
"            UPDATE progs.MAJIC_TABLES" & Environment.NewLine &
"            SET CdElement=@CdElement," & Environment.NewLine &
"                TitreTable=@TitreTable," & Environment.NewLine &
"                ProcDebut=@ProcDebut," & Environment.NewLine &
"                ProcChargement=@ProcChargement," & Environment.NewLine &
"                SqlEffacement=@SqlEffacement," & Environment.NewLine &
"                NomTableLocale=@NomTableLocale," & Environment.NewLine &
"                ProcFin=@ProcFin," & Environment.NewLine &
"                DtMaj=@DtMaj," & Environment.NewLine &
"                NbEnr=@NbEnr," & Environment.NewLine &
"                TpsExec=@TpsExec," & Environment.NewLine &
"                ModeEffacement=@ModeEffacement" & Environment.NewLine &
"            WHERE IdTable=@IdTable;" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM progs.MAJIC_TABLES" & Environment.NewLine &
"            WHERE IdTable=@IdTable;" & Environment.NewLine &
"" & Environment.NewLine &
"END")

      ' Reads one row by key and returns an empty result when the IdTable is unknown.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_MAJIC_TABLES" & Environment.NewLine &
"       @IdTable int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_TABLES" & Environment.NewLine &
"  WHERE IdTable=@IdTable;" & Environment.NewLine &
"END")

      ' Lists the table rows of one element, sorted by IdTable.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_MAJIC_TABLES_Element" & Environment.NewLine &
"       @CdElement int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_TABLES" & Environment.NewLine &
"  WHERE CdElement=@CdElement" & Environment.NewLine &
"  ORDER BY IdTable;" & Environment.NewLine &
"END")
    End Sub

    ''' <summary>
    ''' Adds MAJIC_INSTRUCTIONSQL, a child of MAJIC_TABLES that holds ordered SQL texts, together
    ''' with its indexes and three procedures.
    ''' </summary>
    Private Sub Maj_InstructionSql()
      ' The table is created on the EDE filegroup, which must already exist in the target
      ' database. The foreign key is declared inline with NO ACTION, so each CdTable must match an
      ' existing MAJIC_TABLES row. AvecDepartement is required, while Departement and the three
      ' statistics columns may be null.
      MyBase.EnqueueWithInfo("CREATE TABLE [progs].[MAJIC_INSTRUCTIONSQL] (" & Environment.NewLine &
"  [IdInstructionSql] int IDENTITY NOT NULL," & Environment.NewLine &
"  [CdTable] int NOT NULL," & Environment.NewLine &
"  [CdConnexion] int NOT NULL," & Environment.NewLine &
"  [SqlText] varchar(1000) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [Ordre] int NOT NULL," & Environment.NewLine &
"  [AvecDepartement] bit NOT NULL," & Environment.NewLine &
"  [Departement] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [DtMaj] datetime NULL," & Environment.NewLine &
"  [NbEnr] int NULL," & Environment.NewLine &
"  [TpsExec] bigint NULL," & Environment.NewLine &
"  CONSTRAINT [MAJIC_INSTRUCTIONSQL_pk] PRIMARY KEY CLUSTERED ([IdInstructionSql])," & Environment.NewLine &
"  CONSTRAINT [MAJIC_INSTRUCTIONSQL_fk] FOREIGN KEY ([CdTable])" & Environment.NewLine &
"  REFERENCES [progs].[MAJIC_TABLES] ([IdTable])" & Environment.NewLine &
"  ON UPDATE NO ACTION" & Environment.NewLine &
"  ON DELETE NO ACTION" & Environment.NewLine &
")" & Environment.NewLine &
"ON [EDE]")

      MyBase.EnqueueCreateIndex("progs.MAJIC_INSTRUCTIONSQL", "MAJIC_INSTRUCTIONSQL_idx", "CdTable", "INDEX")
      ' The unique index on (CdTable, Ordre) stops two instructions of the same table from sharing
      ' a position. Example: if a row with CdTable 5 and Ordre 1 exists, a second row with that
      ' pair is rejected. Swapping the Ordre of two rows one update at a time through the action
      ' procedure therefore collides on the first update.
      MyBase.EnqueueCreateUniqueIndex("progs.MAJIC_INSTRUCTIONSQL", "MAJIC_INSTRUCTIONSQL_uq", "CdTable, Ordre", "INDEX")

      ' This is CREATE, since the procedure is new in this step. Mode 'I' returns the identity
      ' through @IdInstructionSql, and 'U' and 'D' find the row by it. An insert or update whose
      ' CdTable has no matching MAJIC_TABLES row fails on the foreign key.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.Action_MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdInstructionSql int OUTPUT," & Environment.NewLine &
"       @CdTable int," & Environment.NewLine &
"       @CdConnexion int," & Environment.NewLine &
"       @SqlText varchar(1000)," & Environment.NewLine &
"       @Ordre int," & Environment.NewLine &
"       @AvecDepartement bit," & Environment.NewLine &
"       @Departement tinyint," & Environment.NewLine &
"       @DtMaj datetime," & Environment.NewLine &
"       @NbEnr int," & Environment.NewLine &
"       @TpsExec bigint" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='I')" & Environment.NewLine &
"       BEGIN" & Environment.NewLine &
"            INSERT INTO progs.MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
"                   (CdTable," & Environment.NewLine &
"                    CdConnexion," & Environment.NewLine &
"                    SqlText," & Environment.NewLine &
"                    Ordre," & Environment.NewLine &
"                    AvecDepartement," & Environment.NewLine &
"                    Departement," & Environment.NewLine &
"                    DtMaj," & Environment.NewLine &
"                    NbEnr," & Environment.NewLine &
"                    TpsExec)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@CdTable," & Environment.NewLine &
"                    @CdConnexion," & Environment.NewLine &
"                    @SqlText," & Environment.NewLine &
"                    @Ordre," & Environment.NewLine &
"                    @AvecDepartement," & Environment.NewLine &
"                    @Departement," & Environment.NewLine &
"                    @DtMaj," & Environment.NewLine &
"                    @NbEnr," & Environment.NewLine &
"                    @TpsExec);" & Environment.NewLine &
"            SET @IdInstructionSql = SCOPE_IDENTITY();" & Environment.NewLine &
"       END" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='U')" & Environment.NewLine &
"            UPDATE progs.MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
"            SET CdTable=@CdTable," & Environment.NewLine &
"                CdConnexion=@CdConnexion," & Environment.NewLine &
"                SqlText=@SqlText," & Environment.NewLine &
"                Ordre=@Ordre," & Environment.NewLine &
"                AvecDepartement=@AvecDepartement," & Environment.NewLine &
"                Departement=@Departement," & Environment.NewLine &
"                DtMaj=@DtMaj," & Environment.NewLine &
"                NbEnr=@NbEnr," & Environment.NewLine &
"                TpsExec=@TpsExec" & Environment.NewLine &
"            WHERE IdInstructionSql=@IdInstructionSql;" & Environment.NewLine &
"" & Environment.NewLine &
"       IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM progs.MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
"            WHERE IdInstructionSql=@IdInstructionSql;" & Environment.NewLine &
"" & Environment.NewLine &
"END")

      ' Reads one instruction by key and returns an empty result when the key is unknown.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_get_MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
"       @IdInstructionSql int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
"  WHERE IdInstructionSql=@IdInstructionSql;" & Environment.NewLine &
"END")

      ' Returns the instructions of one table in Ordre sequence; the unique index keeps that
      ' sequence free of ties within a CdTable.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_MAJIC_INSTRUCTIONSQL_Table" & Environment.NewLine &
"       @CdTable int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"  SELECT * FROM progs.MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
"  WHERE CdTable=@CdTable" & Environment.NewLine &
"  ORDER BY Ordre;" & Environment.NewLine &
"END")
    End Sub

    Private Sub Ajout_CleEtrangeres()
      ' Each key points a code column at the renamed identifier of its parent: program rows to
      ' elements and to the program reference list, and table rows to elements. With NO ACTION on
      ' update and delete, a parent row cannot be deleted, or have its key changed, while child
      ' rows reference it.
      MyBase.EnqueueCreateForeignKey("progs.MAJIC_PROG", "MAJIC_PROG_fk", "CdElement", "progs.MAJIC_ELEMENTS", "IdElement", "NO ACTION", "NO ACTION")
      MyBase.EnqueueCreateForeignKey("progs.MAJIC_PROG", "MAJIC_PROG_fk2", "CdProg", "progs.MAJIC_PROG_REF", "IdProg", "NO ACTION", "NO ACTION")
      MyBase.EnqueueCreateForeignKey("progs.MAJIC_TABLES", "MAJIC_TABLES_fk", "CdElement", "progs.MAJIC_ELEMENTS", "IdElement", "NO ACTION", "NO ACTION")
    End Sub

    ''' <summary>
    ''' Creates BOV with its primary key and six secondary indexes, then its insert-only loading
    ''' procedure.
    ''' </summary>
    Private Sub Maj_Bov()
      ' The table is created on the BELTEREX filegroup, which must exist. Only DtNaissance,
      ' CpBovin and NumBovin are NOT NULL. CpBovin and NumBovin also make up the primary key added
      ' next.
      MyBase.EnqueueWithInfo("CREATE TABLE [belterex].[BOV] (" & Environment.NewLine &
"  [Race] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [RaceMere] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [RacePere] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [DtNaissance] datetime NOT NULL," & Environment.NewLine &
"  [DtIdentification] datetime NULL," & Environment.NewLine &
"  [DtFounitureNumNat] datetime NULL," & Environment.NewLine &
"  [CodeFournisseurIdent] char(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CodeFournisseurPremIdent] char(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CodeDocumentIntro] char(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [Nom] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CpNaisseur] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [NumNaisseur] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CpCheptDernDetenteur] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [NumCheptDernDetenteur] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CpMere] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [NumMere] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CpBovin] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [NumBovin] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [NumTravail] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [NumTravailMere] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [NumTravailPere] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [Sexe] char(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [TypeRacial] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [TypeRacialMere] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [TypeRacialPere] char(2) COLLATE French_CI_AS NULL" & Environment.NewLine &
")" & Environment.NewLine &
"ON [BELTEREX]")

      ' Because the primary key is (CpBovin, NumBovin), loading the same pair twice through
      ' sp_SPTBCH_VS_BOV fails on the second insert. The secondary indexes cover the other Cp/Num
      ' pairs and the single columns DtNaissance, Sexe and TypeRacial.
      MyBase.EnqueueCreatePrimaryKey("belterex.BOV", "BOV_pk", "[CpBovin], [NumBovin]", "BELTEREX")
      MyBase.EnqueueCreateIndex("belterex.BOV", "BOV_idx", "[DtNaissance]", "INDEX")
      MyBase.EnqueueCreateIndex("belterex.BOV", "BOV_idx2", "[CpNaisseur], [NumNaisseur]", "INDEX")
      MyBase.EnqueueCreateIndex("belterex.BOV", "BOV_idx3", "[CpCheptDernDetenteur], [NumCheptDernDetenteur]", "INDEX")
      MyBase.EnqueueCreateIndex("belterex.BOV", "BOV_idx4", "[CpMere], [NumMere]", "INDEX")
      MyBase.EnqueueCreateIndex("belterex.BOV", "BOV_idx5", "[Sexe]", "INDEX")
      MyBase.EnqueueCreateIndex("belterex.BOV", "BOV_idx6", "[TypeRacial]", "INDEX")

      ' Parameters follow the table's column order and map to the columns one by one under shorter
      ' names, such as @CfourIden to CodeFournisseurIdent. Text dates are converted with style
      ' 102, the ANSI yyyy.mm.dd layout. The birth date has no fallback, so an unparseable value
      ' stops the procedure and no row is inserted. An unparseable identification date falls back
      ' to the birth date. An unparseable supply date falls back to the identification date, so
      ' when both are bad they both equal the birth date. A null text converts to null without
      ' error, skipping the fallback.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_BOV" & Environment.NewLine &
"     @Race char(2)," & Environment.NewLine &
"     @RacMer char(2)," & Environment.NewLine &
"     @RacPer char(2)," & Environment.NewLine &
"     @TDNais varchar(10)," & Environment.NewLine &
"     @TDIdent varchar(10)," & Environment.NewLine &
"     @TDfour varchar(10)," & Environment.NewLine &
"     @CfourIden char(1)," & Environment.NewLine &
"     @Cfour1Int char(1)," & Environment.NewLine &
"     @CdocInt char(1)," & Environment.NewLine &
"     @Nom varchar(10)," & Environment.NewLine &
"     @CPNaisseur char(2)," & Environment.NewLine &
"     @Naisseur varchar(12)," & Environment.NewLine &
"     @CpCheptel char(2)," & Environment.NewLine &
"     @Cheptel varchar(12)," & Environment.NewLine &
"     @CpMere char(2)," & Environment.NewLine &
"     @NumMere varchar(12)," & Environment.NewLine &
"     @CpBovin char(2)," & Environment.NewLine &
"     @Bovin varchar(12)," & Environment.NewLine &
"     @NumTrav varchar(4)," & Environment.NewLine &
"     @NuTMer varchar(4)," & Environment.NewLine &
"     @NuTPer varchar(4)," & Environment.NewLine &
"     @Sexe char(1)," & Environment.NewLine &
"     @TypRacBov char(2)," & Environment.NewLine &
"     @TypRacMer char(2)," & Environment.NewLine &
"     @TypRacPer char(2)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
"     DECLARE @DtNais DateTime;" & Environment.NewLine &
"     DECLARE @DtIdent DateTime;" & Environment.NewLine &
"     DECLARE @DtFour DateTime;" & Environment.NewLine &
"" & Environment.NewLine &
"     -- Initialisation de la date de naissance" & Environment.NewLine &
"     SET @DtNais=CONVERT(datetime, @TDNais, 102);" & Environment.NewLine &
"" & Environment.NewLine &
"     -- Récupération de la date de 1ère identification" & Environment.NewLine &
"     BEGIN TRY" & Environment.NewLine &
"           SET @DtIdent=CONVERT(datetime, @TDIdent, 102)" & Environment.NewLine &
"     END TRY" & Environment.NewLine &
"     BEGIN CATCH" & Environment.NewLine &
"           SET @DtIdent=@DtNais" & Environment.NewLine &
"     END CATCH;" & Environment.NewLine &
"" & Environment.NewLine &
"     -- Recupération de la date de fourniture" & Environment.NewLine &
"     BEGIN TRY" & Environment.NewLine &
"           SET @DtFour=CONVERT(datetime, @TDfour, 102)" & Environment.NewLine &
"     END TRY" & Environment.NewLine &
"     BEGIN CATCH" & Environment.NewLine &
"           SET @DtFour=@DtIdent" & Environment.NewLine &
"     END CATCH;" & Environment.NewLine &
"" & Environment.NewLine &
"     -- Requête d'insertion" & Environment.NewLine &
"     INSERT INTO belterex.BOV" & Environment.NewLine &
"         (Race," & Environment.NewLine &
"          RaceMere," & Environment.NewLine &
"          RacePere," & Environment.NewLine &
"          DtNaissance," & Environment.NewLine &
"          DtIdentification," & Environment.NewLine &
"          DtFounitureNumNat," & Environment.NewLine &
"          CodeFournisseurIdent," & Environment.NewLine &
"          CodeFournisseurPremIdent," & Environment.NewLine &
"          CodeDocumentIntro," & Environment.NewLine &
"          Nom," & Environment.NewLine &
"          CpNaisseur," & Environment.NewLine &
"          NumNaisseur," & Environment.NewLine &
"          CpCheptDernDetenteur," & Environment.NewLine &
"          NumCheptDernDetenteur," & Environment.NewLine &
"          CpMere," & Environment.NewLine &
"          NumMere," & Environment.NewLine &
"          CpBovin," & Environment.NewLine &
"          NumBovin," & Environment.NewLine &
"          NumTravail," & Environment.NewLine &
"          NumTravailMere," & Environment.NewLine &
"          NumTravailPere," & Environment.NewLine &
"          Sexe," & Environment.NewLine &
"          TypeRacial," & Environment.NewLine &
"          TypeRacialMere," & Environment.NewLine &
"          TypeRacialPere" & Environment.NewLine &
"         )" & Environment.NewLine &
"     VALUES" & Environment.NewLine &
"         (@Race," & Environment.NewLine &
"          @RacMer," & Environment.NewLine &
"          @RacPer," & Environment.NewLine &
"          @DtNais," & Environment.NewLine &
"          @DtIdent," & Environment.NewLine &
"          @DtFour," & Environment.NewLine &
"          @CfourIden," & Environment.NewLine &
"          @Cfour1Int," & Environment.NewLine &
"          @CdocInt," & Environment.NewLine &
"          @Nom," & Environment.NewLine &
"          @CPNaisseur," & Environment.NewLine &
"          @Naisseur," & Environment.NewLine &
"          @CpCheptel," & Environment.NewLine &
"          @Cheptel," & Environment.NewLine &
"          @CpMere," & Environment.NewLine &
"          @NumMere," & Environment.NewLine &
"          @CpBovin," & Environment.NewLine &
"          @Bovin," & Environment.NewLine &
"          @NumTrav," & Environment.NewLine &
"          @NuTMer," & Environment.NewLine &
"          @NuTPer," & Environment.NewLine &
"          @Sexe," & Environment.NewLine &
"          @TypRacBov," & Environment.NewLine &
"          @TypRacMer," & Environment.NewLine &
"          @TypRacPer)" & Environment.NewLine &
"" & Environment.NewLine &
"END")
    End Sub

    ''' <summary>
    ''' Creates FG with three indexes, then its insert-only loading procedure.
    ''' </summary>
    Private Sub Maj_Fg()
      ' The table is created on the BELTEREX filegroup. Every column except CodeMultiple and
      ' RangVelage is NOT NULL, so the loading procedure fails for any row that lacks one of the
      ' others.
      MyBase.EnqueueWithInfo("CREATE TABLE [belterex].[FG] (" & Environment.NewLine &
"  [CpMere] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [NumMere] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [DtFinGestation] datetime NOT NULL," & Environment.NewLine &
"  [ConditionsFinGestation] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [NumCheptel] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [CodeMultiple] char(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CodeFinGestation] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [RangVelage] tinyint NULL" & Environment.NewLine &
")" & Environment.NewLine &
"ON [BELTEREX]")

      MyBase.EnqueueCreateIndex("belterex.FG", "FG_pk", "[CpMere], [NumMere], [DtFinGestation]", "BELTEREX")
      MyBase.EnqueueCreateIndex("belterex.FG", "FG_idx", "[CpCheptel], [NumCheptel]", "INDEX")
      MyBase.EnqueueCreateIndex("belterex.FG", "FG_idx2", "[CodeFinGestation]", "INDEX")

      ' Unlike the BOV loader, this procedure converts the date inline with style 102 and has no
      ' fallback. Unparseable text raises an error and no row is inserted, and a null text gives a
      ' null that the NOT NULL DtFinGestation column rejects. @RangVel is an int stored in a
      ' tinyint column, so values outside 0 to 255 fail with an overflow error. The parameters map
      ' to the columns in order, for example @PaysMer to CpMere and @TDafige to DtFinGestation.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_FG" & Environment.NewLine &
"     @PaysMer char(2)," & Environment.NewLine &
"     @NumMer varchar(12)," & Environment.NewLine &
"     @TDafige varchar(10)," & Environment.NewLine &
"     @CondFg char(1)," & Environment.NewLine &
"     @PaysCheptel char(2)," & Environment.NewLine &
"     @Cheptel varchar(12)," & Environment.NewLine &
"     @MultFg char(1)," & Environment.NewLine &
"     @CodeFg char(1)," & Environment.NewLine &
"     @RangVel int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
"     INSERT INTO belterex.FG" & Environment.NewLine &
"         (CpMere," & Environment.NewLine &
"          NumMere," & Environment.NewLine &
"          DtFinGestation," & Environment.NewLine &
"          ConditionsFinGestation," & Environment.NewLine &
"          CpCheptel," & Environment.NewLine &
"          NumCheptel," & Environment.NewLine &
"          CodeMultiple," & Environment.NewLine &
"          CodeFinGestation," & Environment.NewLine &
"          RangVelage" & Environment.NewLine &
"         )" & Environment.NewLine &
"     VALUES" & Environment.NewLine &
"         (@PaysMer," & Environment.NewLine &
"          @NumMer," & Environment.NewLine &
"          CONVERT(datetime, @TDafige, 102)," & Environment.NewLine &
"          @CondFg," & Environment.NewLine &
"          @PaysCheptel," & Environment.NewLine &
"          @Cheptel," & Environment.NewLine &
"          @MultFg," & Environment.NewLine &
"          @CodeFg," & Environment.NewLine &
"          @RangVel)" & Environment.NewLine &
"" & Environment.NewLine &
"END")
    End Sub

  End Class

End Namespace
