' Queues SQL Server statements that rebuild the ede.MANELV_BOVINS and ede.MANELV_SECTION tables
' with their indexes, foreign keys and stored procedures, then reloads two lists of values in
' ref.REF_DIVERS. FillSqlCommands overrides the base class hook and runs three private steps in a
' fixed order. Each step only adds statements to the queue inherited from
' SqlServer.BaseSqlServerUpdater, so nothing here touches the database directly. Both tables are
' dropped and recreated rather than altered, so any rows they held before are lost. The foreign
' key MANELV_BOVINS_fk2 links the two tables, which is why both steps drop and recreate it.
Imports GallaTor.Data

Namespace Lordaren.Elevage.Data.Updates
  ''' <summary>
  ''' NotInheritable and Friend: the only entry points are the constructor and the FillSqlCommands
  ''' override, both used through the base updater type.
  ''' </summary>
  Friend NotInheritable Class Version0039To0040Updater
    Inherits SqlServer.BaseSqlServerUpdater

    ' CONVERTED TO SQL SERVER


    Public Sub New()
      ' The worker and checker are new instances for each updater. The literals 39 and 40 are the
      ' only version figures in the class and match the numbers in the class name, so keep them
      ' together if the steps change.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 39, 40)
    End Sub

    ''' <summary>
    ''' The order of these three calls matters. The bovine step creates MANELV_BOVINS_fk2 against
    ''' the existing section table. The section step then drops that key, rebuilds the section table
    ''' and recreates the key. Swapping the first two calls would still drop the key before the
    ''' section table is dropped. However, the bovine table would then be dropped and recreated
    ''' after the section step, which changes the order the keys are built in.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      Maj_MANELV_BOVINS()
      Maj_MANELV_SECTION()
      Divers()
    End Sub


    ''' <summary>
    ''' Rebuilds the bovine table from scratch and then recreates every procedure that reads or
    ''' writes it. The procedures use SELECT *, so their result columns follow whatever this CREATE
    ''' TABLE defines.
    ''' </summary>
    Private Sub Maj_MANELV_BOVINS()
      ' Both outgoing constraints are removed ahead of the table drop. The same names,
      ' MANELV_BOVINS_fk and MANELV_BOVINS_fk2, are created again further down against the new
      ' table.
      Me.EnqueueDropForeignKey("ede.MANELV_BOVINS", "MANELV_BOVINS_fk")
      Me.EnqueueDropForeignKey("ede.MANELV_BOVINS", "MANELV_BOVINS_fk2")
      ' DROP TABLE discards all existing rows. Because the table is recreated with IDENTITY(1, 1),
      ' the first row inserted afterwards gets IdBovin 1 again.
      Me.EnqueueDropTable("ede.MANELV_BOVINS", False)

      ' The table is placed on the EDE filegroup, and every text column uses French_CI_AS.
      ' Comparisons are therefore case-insensitive but accent-sensitive, so 'fr' matches 'FR' in
      ' lookups. The columns declared NOT NULL are CdEvenement, CpBovin, Bovin, AgeMois,
      ' Categorie, Sexe, NumTravail, DtNaiss and RaceSujet, and an insert fails if any of them is
      ' NULL. CdSection is nullable, so a bovine row can exist without a section.
      Me.EnqueueWithInfo("CREATE TABLE [ede].[MANELV_BOVINS] (" & Environment.NewLine &
                        "  [IdBovin] int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                        "  [CdEvenement] int NOT NULL," & Environment.NewLine &
                        "  [CdSection] int NULL," & Environment.NewLine &
                        "  [NumOrdre] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [CpBovin] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Bovin] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [AgeMois] int NOT NULL," & Environment.NewLine &
                        "  [Categorie] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [NumLactEnCours] smallint NULL," & Environment.NewLine &
                        "  [Sexe] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [NumTravail] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [DtNaiss] datetime NOT NULL," & Environment.NewLine &
                        "  [Nom] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [RaceSujet] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [CpMere] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NumMere] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NomMere] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [RaceMere] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [CpPere] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NumPere] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NomPere] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [RacePere] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NomGrandPereMaternel] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [DtDerniereIA] datetime NULL," & Environment.NewLine &
                        "  [DtDernierVelage] datetime NULL," & Environment.NewLine &
                        "  [DtPremierVelage] datetime NULL," & Environment.NewLine &
                        "  [CpChepDet] char(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NumChepDet] char(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NomChepDet] varchar(60) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Adr1ChepDet] varchar(60) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Adr2ChepDet] varchar(60) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [CPostChepDet] char(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [VilleChepDet] varchar(60) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [TypePerfLait] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [PerfLaitNumLact] smallint NULL," & Environment.NewLine &
                        "  [PerfLaitDureeLact] smallint NULL," & Environment.NewLine &
                        "  [PerfLaitProd305j] int NULL," & Environment.NewLine &
                        "  [PerfLaitTB305j] smallint NULL," & Environment.NewLine &
                        "  [PerfLaitTA305j] smallint NULL," & Environment.NewLine &
                        "  [PerfLaitDtControle] datetime NULL," & Environment.NewLine &
                        "  CONSTRAINT [MANELV_BOVINS_pk] PRIMARY KEY CLUSTERED ([IdBovin])" & Environment.NewLine &
                        "    WITH (" & Environment.NewLine &
                        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [EDE]")

      ' The last argument matches the EDE filegroup that the table itself is placed on. The first
      ' two indexes cover the two foreign-key columns filtered by the sp_getcol procedures below.
      Me.EnqueueCreateIndex("ede.MANELV_BOVINS", "MANELV_BOVINS_idx", "CdEvenement", "EDE")
      Me.EnqueueCreateIndex("ede.MANELV_BOVINS", "MANELV_BOVINS_idx2", "CdSection", "EDE")
      ' This composite index follows the same column order as the lookup in
      ' sp_get_MANELV_BOVINS_NumBovinEvent and the ORDER BY in sp_getcol_MANELV_BOVINS_Event.
      Me.EnqueueCreateIndex("ede.MANELV_BOVINS", "MANELV_BOVINS_idx3", "CpBovin, Bovin", "EDE")

      ' This key requires ede.MANELV_EVENTS with column IdEvenement to exist when the statement
      ' runs. With NO ACTION on delete and update, an event that still has bovine rows cannot be
      ' deleted or have its id changed.
      Me.EnqueueCreateForeignKey("ede.MANELV_BOVINS", "MANELV_BOVINS_fk", "CdEvenement", "ede.MANELV_EVENTS", "IdEvenement", "NO ACTION", "NO ACTION")
      ' At this point in the queue, ede.MANELV_SECTION is still the table from before this update.
      ' The key is dropped again in Maj_MANELV_SECTION so that table can be rebuilt. Rows with a
      ' NULL CdSection are not checked against the key.
      Me.EnqueueCreateForeignKey("ede.MANELV_BOVINS", "MANELV_BOVINS_fk2", "CdSection", "ede.MANELV_SECTION", "IdSection", "NO ACTION", "NO ACTION")

      ' Each procedure is dropped before CREATE PROCEDURE because CREATE fails if the name already
      ' exists. The same pattern is repeated for every procedure in this class.
      Me.EnqueueDropProcedure("ede.Action_MANELV_BOVINS", False)
      ' Single entry point for writes, chosen by @MODE. With 'I', the passed @IdBovin is ignored
      ' and set to SCOPE_IDENTITY() of the new row; on the freshly rebuilt table the first insert
      ' returns 1. With 'U', every column is overwritten from the parameters for the row with that
      ' IdBovin, and an unknown id changes zero rows without error. With 'D', the row is deleted.
      ' Any other mode does nothing. No parameter has a default, so callers pass all of them even
      ' to delete.
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.Action_MANELV_BOVINS" & Environment.NewLine &
                        "      @MODE char(1)," & Environment.NewLine &
                        "      @IdBovin int OUTPUT," & Environment.NewLine &
                        "      @CdEvenement int," & Environment.NewLine &
                        "      @CdSection int," & Environment.NewLine &
                        "      @NumOrdre varchar(4)," & Environment.NewLine &
                        "      @CpBovin char(2)," & Environment.NewLine &
                        "      @Bovin varchar(12)," & Environment.NewLine &
                        "      @AgeMois int," & Environment.NewLine &
                        "      @Categorie char(2)," & Environment.NewLine &
                        "      @NumLactEnCours smallint," & Environment.NewLine &
                        "      @Sexe char(1)," & Environment.NewLine &
                        "      @NumTravail varchar(4)," & Environment.NewLine &
                        "      @DtNaiss datetime," & Environment.NewLine &
                        "      @Nom varchar(20)," & Environment.NewLine &
                        "      @RaceSujet char(2)," & Environment.NewLine &
                        "      @CpMere char(2)," & Environment.NewLine &
                        "      @NumMere varchar(12)," & Environment.NewLine &
                        "      @NomMere varchar(20)," & Environment.NewLine &
                        "      @RaceMere char(2)," & Environment.NewLine &
                        "      @CpPere char(2)," & Environment.NewLine &
                        "      @NumPere varchar(12)," & Environment.NewLine &
                        "      @NomPere varchar(20)," & Environment.NewLine &
                        "      @RacePere char(2)," & Environment.NewLine &
                        "      @NomGrandPereMaternel varchar(20)," & Environment.NewLine &
                        "      @DtDerniereIA datetime," & Environment.NewLine &
                        "      @DtDernierVelage datetime," & Environment.NewLine &
                        "      @DtPremierVelage datetime," & Environment.NewLine &
                        "      @CpChepDet char(2)," & Environment.NewLine &
                        "      @NumChepDet char(8)," & Environment.NewLine &
                        "      @NomChepDet varchar(60)," & Environment.NewLine &
                        "      @Adr1ChepDet varchar(60)," & Environment.NewLine &
                        "      @Adr2ChepDet varchar(60)," & Environment.NewLine &
                        "      @CPostChepDet char(5)," & Environment.NewLine &
                        "      @VilleChepDet varchar(60)," & Environment.NewLine &
                        "      @TypePerfLait varchar(4)," & Environment.NewLine &
                        "      @PerfLaitNumLact smallint," & Environment.NewLine &
                        "      @PerfLaitDureeLact smallint," & Environment.NewLine &
                        "      @PerfLaitProd305j int," & Environment.NewLine &
                        "      @PerfLaitTB305j smallint," & Environment.NewLine &
                        "      @PerfLaitTA305j smallint," & Environment.NewLine &
                        "      @PerfLaitDtControle datetime" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "    IF (@MODE='I')" & Environment.NewLine &
                        "    BEGIN" & Environment.NewLine &
                        "           INSERT INTO ede.MANELV_BOVINS" & Environment.NewLine &
                        "                  (CdEvenement," & Environment.NewLine &
                        "                   CdSection," & Environment.NewLine &
                        "                   NumOrdre," & Environment.NewLine &
                        "                   CpBovin," & Environment.NewLine &
                        "                   Bovin," & Environment.NewLine &
                        "                   AgeMois," & Environment.NewLine &
                        "                   Categorie," & Environment.NewLine &
                        "                   NumLactEnCours," & Environment.NewLine &
                        "                   Sexe," & Environment.NewLine &
                        "                   NumTravail," & Environment.NewLine &
                        "                   DtNaiss," & Environment.NewLine &
                        "                   Nom," & Environment.NewLine &
                        "                   RaceSujet," & Environment.NewLine &
                        "                   CpMere," & Environment.NewLine &
                        "                   NumMere," & Environment.NewLine &
                        "                   NomMere," & Environment.NewLine &
                        "                   RaceMere," & Environment.NewLine &
                        "                   CpPere," & Environment.NewLine &
                        "                   NumPere," & Environment.NewLine &
                        "                   NomPere," & Environment.NewLine &
                        "                   RacePere," & Environment.NewLine &
                        "                   NomGrandPereMaternel," & Environment.NewLine &
                        "                   DtDerniereIA," & Environment.NewLine &
                        "                   DtDernierVelage," & Environment.NewLine &
                        "                   DtPremierVelage," & Environment.NewLine &
                        "                   CpChepDet," & Environment.NewLine &
                        "                   NumChepDet," & Environment.NewLine &
                        "                   NomChepDet," & Environment.NewLine &
                        "                   Adr1ChepDet," & Environment.NewLine &
                        "                   Adr2ChepDet," & Environment.NewLine &
                        "                   CPostChepDet," & Environment.NewLine &
                        "                   VilleChepDet," & Environment.NewLine &
                        "                   TypePerfLait," & Environment.NewLine &
                        "                   PerfLaitNumLact," & Environment.NewLine &
                        "                   PerfLaitDureeLact," & Environment.NewLine &
                        "                   PerfLaitProd305j," & Environment.NewLine &
                        "                   PerfLaitTB305j," & Environment.NewLine &
                        "                   PerfLaitTA305j," & Environment.NewLine &
                        "                   PerfLaitDtControle)" & Environment.NewLine &
                        "           VALUES" & Environment.NewLine &
                        "                  (@CdEvenement," & Environment.NewLine &
                        "                   @CdSection," & Environment.NewLine &
                        "                   @NumOrdre," & Environment.NewLine &
                        "                   @CpBovin," & Environment.NewLine &
                        "                   @Bovin," & Environment.NewLine &
                        "                   @AgeMois," & Environment.NewLine &
                        "                   @Categorie," & Environment.NewLine &
                        "                   @NumLactEnCours," & Environment.NewLine &
                        "                   @Sexe," & Environment.NewLine &
                        "                   @NumTravail," & Environment.NewLine &
                        "                   @DtNaiss," & Environment.NewLine &
                        "                   @Nom," & Environment.NewLine &
                        "                   @RaceSujet," & Environment.NewLine &
                        "                   @CpMere," & Environment.NewLine &
                        "                   @NumMere," & Environment.NewLine &
                        "                   @NomMere," & Environment.NewLine &
                        "                   @RaceMere," & Environment.NewLine &
                        "                   @CpPere," & Environment.NewLine &
                        "                   @NumPere," & Environment.NewLine &
                        "                   @NomPere," & Environment.NewLine &
                        "                   @RacePere," & Environment.NewLine &
                        "                   @NomGrandPereMaternel," & Environment.NewLine &
                        "                   @DtDerniereIA," & Environment.NewLine &
                        "                   @DtDernierVelage," & Environment.NewLine &
                        "                   @DtPremierVelage," & Environment.NewLine &
                        "                   @CpChepDet," & Environment.NewLine &
                        "                   @NumChepDet," & Environment.NewLine &
                        "                   @NomChepDet," & Environment.NewLine &
                        "                   @Adr1ChepDet," & Environment.NewLine &
                        "                   @Adr2ChepDet," & Environment.NewLine &
                        "                   @CPostChepDet," & Environment.NewLine &
                        "                   @VilleChepDet," & Environment.NewLine &
                        "                   @TypePerfLait," & Environment.NewLine &
                        "                   @PerfLaitNumLact," & Environment.NewLine &
                        "                   @PerfLaitDureeLact," & Environment.NewLine &
                        "                   @PerfLaitProd305j," & Environment.NewLine &
                        "                   @PerfLaitTB305j," & Environment.NewLine &
                        "                   @PerfLaitTA305j," & Environment.NewLine &
                        "                   @PerfLaitDtControle)" & Environment.NewLine &
                        "           SET @IdBovin = SCOPE_IDENTITY();" & Environment.NewLine &
                        "    END" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "    IF (@MODE='U')" & Environment.NewLine &
                        "           UPDATE ede.MANELV_BOVINS" & Environment.NewLine &
                        "           SET CdEvenement=@CdEvenement," & Environment.NewLine &
                        "               CdSection=@CdSection," & Environment.NewLine &
                        "               NumOrdre=@NumOrdre," & Environment.NewLine &
                        "               CpBovin=@CpBovin," & Environment.NewLine &
                        "               Bovin=@Bovin," & Environment.NewLine &
                        "               AgeMois=@AgeMois," & Environment.NewLine &
                        "               Categorie=@Categorie," & Environment.NewLine &
                        "               NumLactEnCours=@NumLactEnCours," & Environment.NewLine &
                        "               Sexe=@Sexe," & Environment.NewLine &
                        "               NumTravail=@NumTravail," & Environment.NewLine &
                        "               DtNaiss=@DtNaiss," & Environment.NewLine &
                        "               Nom=@Nom," & Environment.NewLine &
                        "               RaceSujet=@RaceSujet," & Environment.NewLine &
                        "               CpMere=@CpMere," & Environment.NewLine &
                        "               NumMere=@NumMere," & Environment.NewLine &
                        "               NomMere=@NomMere," & Environment.NewLine &
                        "               RaceMere=@RaceMere," & Environment.NewLine &
                        "               CpPere=@CpPere," & Environment.NewLine &
                        "               NumPere=@NumPere," & Environment.NewLine &
                        "               NomPere=@NomPere," & Environment.NewLine &
                        "               RacePere=@RacePere," & Environment.NewLine &
                        "               NomGrandPereMaternel=@NomGrandPereMaternel," & Environment.NewLine &
                        "               DtDerniereIA=@DtDerniereIA," & Environment.NewLine &
                        "               DtDernierVelage=@DtDernierVelage," & Environment.NewLine &
                        "               DtPremierVelage=@DtPremierVelage," & Environment.NewLine &
                        "               CpChepDet=@CpChepDet," & Environment.NewLine &
                        "               NumChepDet=@NumChepDet," & Environment.NewLine &
                        "               NomChepDet=@NomChepDet," & Environment.NewLine &
                        "               Adr1ChepDet=@Adr1ChepDet," & Environment.NewLine &
                        "               Adr2ChepDet=@Adr2ChepDet," & Environment.NewLine &
                        "               CPostChepDet=@CPostChepDet," & Environment.NewLine &
                        "               VilleChepDet=@VilleChepDet," & Environment.NewLine &
                        "               TypePerfLait=@TypePerfLait," & Environment.NewLine &
                        "               PerfLaitNumLact=@PerfLaitNumLact," & Environment.NewLine &
                        "               PerfLaitDureeLact=@PerfLaitDureeLact," & Environment.NewLine &
                        "               PerfLaitProd305j=@PerfLaitProd305j," & Environment.NewLine &
                        "               PerfLaitTB305j=@PerfLaitTB305j," & Environment.NewLine &
                        "               PerfLaitTA305j=@PerfLaitTA305j," & Environment.NewLine &
                        "               PerfLaitDtControle=@PerfLaitDtControle" & Environment.NewLine &
                        "           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "    IF (@MODE='D')" & Environment.NewLine &
                        "           DELETE FROM ede.MANELV_BOVINS" & Environment.NewLine &
                        "           WHERE IdBovin = @IdBovin;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")

      ' Returns zero or one row, since IdBovin is the primary key.
      Me.EnqueueDropProcedure("ede.sp_get_MANELV_BOVINS_Id", False)
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_MANELV_BOVINS_Id" & Environment.NewLine &
                        "       @IdBovin int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT *" & Environment.NewLine &
                        "     FROM ede.MANELV_BOVINS" & Environment.NewLine &
                        "     WHERE IdBovin=@IdBovin" & Environment.NewLine &
                        "END")

      ' Finds a bovine within one event by its two-part number. Nothing in the table makes that
      ' triple unique, so the result can hold more than one row.
      Me.EnqueueDropProcedure("ede.sp_get_MANELV_BOVINS_NumBovinEvent", False)
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_MANELV_BOVINS_NumBovinEvent" & Environment.NewLine &
                        "       @CpBovin char(2)," & Environment.NewLine &
                        "       @Bovin varchar(12)," & Environment.NewLine &
                        "       @CdEvenement int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT *" & Environment.NewLine &
                        "     FROM ede.MANELV_BOVINS" & Environment.NewLine &
                        "     WHERE ((CpBovin=@CpBovin) AND (Bovin=@Bovin) AND (CdEvenement=@CdEvenement))" & Environment.NewLine &
                        "END")

      ' Lists all bovines of an event, sorted by CpBovin and then Bovin. This matches the column
      ' order of MANELV_BOVINS_idx3.
      Me.EnqueueDropProcedure("ede.sp_getcol_MANELV_BOVINS_Event", False)
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_MANELV_BOVINS_Event" & Environment.NewLine &
                        "       @CdEvenement int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT *" & Environment.NewLine &
                        "     FROM ede.MANELV_BOVINS" & Environment.NewLine &
                        "     WHERE CdEvenement=@CdEvenement" & Environment.NewLine &
                        "     ORDER BY CpBovin ASC, Bovin ASC" & Environment.NewLine &
                        "END")

      ' NumOrdre is varchar(4) in this table, so the sort is by text: '10' comes before '9' unless
      ' the stored values are padded to the same length. Rows with a NULL NumOrdre come first in
      ' ascending order.
      Me.EnqueueDropProcedure("ede.sp_getcol_MANELV_BOVINS_Section", False)
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_MANELV_BOVINS_Section" & Environment.NewLine &
                        "       @CdSection int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT *" & Environment.NewLine &
                        "     FROM ede.MANELV_BOVINS" & Environment.NewLine &
                        "     WHERE CdSection=@CdSection" & Environment.NewLine &
                        "     ORDER BY NumOrdre ASC" & Environment.NewLine &
                        "END")

      ' Each filter is switched on by its bit flag. With @FilterRace = 0, @RaceSujet is ignored.
      ' For example, @FilterRace = 1, @RaceSujet = 'AB' and @FilterSection = 0 return every bovine
      ' of the event with race 'AB' from any section. If a flag is NULL, both sides of its OR are
      ' unknown, so no rows are returned. With @FilterSection = 1 and a NULL @CdSection, no rows
      ' are returned either, because CdSection = NULL is never true under default null handling.
      Me.EnqueueDropProcedure("ede.sp_getcol_MANELV_BOVINS_EventGroupeSection", False)
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_MANELV_BOVINS_EventGroupeSection" & Environment.NewLine &
                        "       @CdEvenement int," & Environment.NewLine &
                        "       @FilterRace bit, @RaceSujet char(2)," & Environment.NewLine &
                        "       @FilterSection bit, @CdSection int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT *" & Environment.NewLine &
                        "     FROM ede.MANELV_BOVINS" & Environment.NewLine &
                        "     WHERE ((CdEvenement=@CdEvenement)" & Environment.NewLine &
                        "        AND (((@FilterRace=1) AND (RaceSujet=@RaceSujet)) OR (@FilterRace=0))" & Environment.NewLine &
                        "        AND (((@FilterSection=1) AND (CdSection=@CdSection)) OR (@FilterSection=0))" & Environment.NewLine &
                        "            )" & Environment.NewLine &
                        "     ORDER BY RaceSujet ASC, NumOrdre ASC;" & Environment.NewLine &
                        "END")

    End Sub

    ''' <summary>
    ''' Rebuilds the section table and its procedures. The bovine table's key to it is taken down
    ''' first and put back afterwards.
    ''' </summary>
    Private Sub Maj_MANELV_SECTION()
      ' This drops the section table's own outgoing key to the group table. The key is recreated
      ' under the same name once the table exists again.
      Me.EnqueueDropForeignKey("ede.MANELV_SECTION", "MANELV_SECTION_fk")
      ' SQL Server refuses to drop a table that another table's foreign key references. This
      ' incoming key from MANELV_BOVINS must therefore be gone before the drop on the next line.
      Me.EnqueueDropForeignKey("ede.MANELV_BOVINS", "MANELV_BOVINS_fk2")
      ' All existing section rows are discarded here. Any bovine rows that still hold a CdSection
      ' must point to an IdSection in the new table when MANELV_BOVINS_fk2 is recreated, or that
      ' statement fails. The identity restarts at 1, so old section ids are not kept.
      Me.EnqueueDropTable("ede.MANELV_SECTION", False)

      ' Every column is NOT NULL apart from the identity, which is generated. NumOrdre is an int
      ' here, unlike the varchar NumOrdre in the bovine table, so sections sort numerically. The
      ' table defines no check between NumLactationMin and NumLactationMax, so any rule relating
      ' them must be kept by callers.
      Me.EnqueueWithInfo("CREATE TABLE [ede].[MANELV_SECTION] (" & Environment.NewLine &
                        "  [IdSection] int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                        "  [CdGroupe] int NOT NULL," & Environment.NewLine &
                        "  [NumOrdre] int NOT NULL," & Environment.NewLine &
                        "  [Description] varchar(60) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Categorie] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Sexe] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [NumLactationMin] smallint NOT NULL," & Environment.NewLine &
                        "  [NumLactationMax] smallint NOT NULL," & Environment.NewLine &
                        "  CONSTRAINT [MANELV_SECTION_pk] PRIMARY KEY CLUSTERED ([IdSection])" & Environment.NewLine &
                        "    WITH (" & Environment.NewLine &
                        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [EDE]")

      ' This index covers CdGroupe, the column filtered by sp_getcol_MANELV_SECTION_Groupe and
      ' used by the foreign key below.
      Me.EnqueueCreateIndex("ede.MANELV_SECTION", "MANELV_SECTION_idx", "CdGroupe", "EDE")

      ' The key requires ede.MANELV_GROUPE with column IdGroupe to exist when the statement runs.
      ' With NO ACTION, a group that still has sections cannot be deleted.
      Me.EnqueueCreateForeignKey("ede.MANELV_SECTION", "MANELV_SECTION_fk", "CdGroupe", "ede.MANELV_GROUPE", "IdGroupe", "NO ACTION", "NO ACTION")
      ' Restores the link from bovines to sections, now against the rebuilt section table. It must
      ' come after the CREATE TABLE above, because the referenced IdSection primary key has to
      ' exist.
      Me.EnqueueCreateForeignKey("ede.MANELV_BOVINS", "MANELV_BOVINS_fk2", "CdSection", "ede.MANELV_SECTION", "IdSection", "NO ACTION", "NO ACTION")

      ' The earlier procedure is removed before it is recreated, because CREATE PROCEDURE fails
      ' when the name already exists.
      Me.EnqueueDropProcedure("ede.Action_MANELV_SECTION", False)
      ' Works the same way as ede.Action_MANELV_BOVINS. 'I' inserts and returns the new IdSection
      ' through the OUTPUT parameter. 'U' rewrites every column by id. 'D' deletes by id. Any
      ' other mode does nothing. A 'D' on a section still referenced by bovine rows fails because
      ' of MANELV_BOVINS_fk2 with NO ACTION.
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.Action_MANELV_SECTION" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IdSection int OUTPUT," & Environment.NewLine &
                        "       @CdGroupe int," & Environment.NewLine &
                        "       @NumOrdre int," & Environment.NewLine &
                        "       @Description varchar(60)," & Environment.NewLine &
                        "       @Categorie char(2)," & Environment.NewLine &
                        "       @Sexe char(1)," & Environment.NewLine &
                        "       @NumLactationMin smallint," & Environment.NewLine &
                        "       @NumLactationMax smallint" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     IF (@MODE='I')" & Environment.NewLine &
                        "     BEGIN" & Environment.NewLine &
                        "       INSERT INTO ede.MANELV_SECTION" & Environment.NewLine &
                        "       " & vbTab & " (CdGroupe," & Environment.NewLine &
                        "          NumOrdre," & Environment.NewLine &
                        "          Description," & Environment.NewLine &
                        "          Categorie," & Environment.NewLine &
                        "          Sexe," & Environment.NewLine &
                        "          NumLactationMin," & Environment.NewLine &
                        "          NumLactationMax)" & Environment.NewLine &
                        "       VALUES" & Environment.NewLine &
                        "         (@CdGroupe," & Environment.NewLine &
                        "          @NumOrdre," & Environment.NewLine &
                        "          @Description," & Environment.NewLine &
                        "          @Categorie," & Environment.NewLine &
                        "          @Sexe," & Environment.NewLine &
                        "          @NumLactationMin," & Environment.NewLine &
                        "          @NumLactationMax);" & Environment.NewLine &
                        "       SET @IdSection = SCOPE_IDENTITY();" & Environment.NewLine &
                        "     END" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     IF (@MODE='U')" & Environment.NewLine &
                        "       UPDATE ede.MANELV_SECTION" & Environment.NewLine &
                        "       SET CdGroupe=@CdGroupe," & Environment.NewLine &
                        "           NumOrdre=@NumOrdre," & Environment.NewLine &
                        "           Description=@Description," & Environment.NewLine &
                        "           Categorie=@Categorie," & Environment.NewLine &
                        "           Sexe=@Sexe," & Environment.NewLine &
                        "           NumLactationMin=@NumLactationMin," & Environment.NewLine &
                        "           NumLactationMax=@NumLactationMax" & Environment.NewLine &
                        "       WHERE IdSection=@IdSection;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "       DELETE FROM ede.MANELV_SECTION" & Environment.NewLine &
                        "       WHERE IdSection=@IdSection;" & Environment.NewLine &
                        "" & Environment.NewLine &
                        "END")

      ' Returns zero or one row, since IdSection is the primary key.
      Me.EnqueueDropProcedure("ede.sp_get_MANELV_SECTION_Id", False)
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_MANELV_SECTION_Id" & Environment.NewLine &
                        "       @IdSection int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "  SELECT *" & Environment.NewLine &
                        "  FROM ede.MANELV_SECTION" & Environment.NewLine &
                        "  WHERE IdSection=@IdSection;" & Environment.NewLine &
                        "END")

      ' Lists the sections of one group in numeric NumOrdre order. For example, ranks 2, 10 and 1
      ' come back as 1, 2, 10.
      Me.EnqueueDropProcedure("ede.sp_getcol_MANELV_SECTION_Groupe", False)
      Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_MANELV_SECTION_Groupe" & Environment.NewLine &
                        "       @CdGroupe int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "  SELECT *" & Environment.NewLine &
                        "  FROM ede.MANELV_SECTION" & Environment.NewLine &
                        "  WHERE CdGroupe=@CdGroupe" & Environment.NewLine &
                        "  ORDER BY NumOrdre ASC;" & Environment.NewLine &
                        "END")


    End Sub


    ''' <summary>
    ''' Reloads two lists of reference values in ref.REF_DIVERS. Each list is fully deleted by its
    ''' CodeRef before being reinserted, so running these statements twice leaves the same rows,
    ''' with no duplicates.
    ''' </summary>
    Private Sub Divers()
      ' This removes every MAELCA row, including any added outside this class. The list is then
      ' rebuilt with exactly the eight values below.
      Me.Enqueue("DELETE FROM ref.REF_DIVERS WHERE CodeRef='MAELCA';")
      ' Ordre runs from 0 to 7 across the eight MAELCA rows. Every ValRef is two letters, which
      ' fits the char(2) Categorie columns of both tables.
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','IN','Indéterminé', 0);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','GL','Génisse laitière', 1);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VL','Vache laitière', 2);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','GA','Génisse allaitante', 3);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VA','Vache allaitante', 4);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','BP','Bovin en présentation', 5);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','MA','Mâle', 6);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VX','Veau', 7);")

      ' Same pattern for the MAETPL list: delete all its rows, then insert six rows with Ordre
      ' from 0 to 5.
      Me.Enqueue("DELETE FROM ref.REF_DIVERS WHERE CodeRef='MAETPL';")
      ' The MAETPL values are two or three letters long, so they fit the varchar(4) TypePerfLait
      ' column of MANELV_BOVINS. They would not fit a char(2) column.
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAETPL','XX','[Pas de perf. laitières]', 0);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAETPL','FV','Fraîche vêlée', 1);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAETPL','MC','Meilleur contrôle', 2);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAETPL','MLM','Meilleure lactation de la mère', 3);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAETPL','ML','Meilleure lactation', 4);")
      Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAETPL','MCM','Meilleur contrôle de la mère', 5);")
    End Sub

  End Class
End Namespace
