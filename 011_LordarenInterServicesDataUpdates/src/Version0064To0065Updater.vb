Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Upgrade step that moves title data from FAC_FACTURE into FAC_MUSE_TITRE and adds the
    ''' follow-up and payment-origin structures. Apart from the read in RappatrierTitres, every
    ''' statement is queued in FillSqlCommands and runs later, in queue order.
    ''' </summary>
    Friend NotInheritable Class Version0064To0065Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        ''' <summary>
        ''' Hands the base updater a data worker, a checker and the version pair 64 and 65.
        ''' FillSqlCommands below only fills the statement queue.
        ''' </summary>
        Public Sub New()
            ' RappatrierTitres makes its own InterServicesDataWorker.NewInstance call for its
            ' immediate read, rather than using the worker passed here.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 64, 65)
        End Sub

#End Region

#Region "Overrides"

        ''' <summary>
        ''' The order of these calls matters. AddColumnsAndForeignKeys needs both title tables, and
        ''' it adds the CdMuseTitre column that RappatrierTitres fills. RappatrierTitres must run
        ''' before SupprimerChampsFacture drops the title columns it reads. MajTablePaiements marks
        ''' payments through CdMuseTitre, so it comes after the links are filled. CreateOtherSP
        ''' reads the rebuilt V_FAC_FACTURE.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The follow-up tables reference only REF_ORGANISME and each other, and no later
            ' statement here reads them. Their place at the head of the queue therefore does not
            ' depend on the title work.
            CreateSuiviTables()

            ' Besides the table, this queues the title procedures. The Compta and ComptaExercice
            ' listing procedures test TitreRecent only when @TestTitreRecent is 1, and then
            ' compare it with @AvecTitreRecent. So (1, 0) returns only titles marked not recent,
            ' and (0, any value) ignores the flag. Titles built by RappatrierTitres all start with
            ' TitreRecent 1.
            CreateTableTitres()
            ' FAC_MUSE_RESTE is created without its foreign keys. No statement queued between here
            ' and AddColumnsAndForeignKeys inserts into it, so those keys are added to an empty
            ' table.
            CreateTableRestes()

            ' The foreign keys it adds on FAC_FACTURE.CdMuseTitre are in place before the link
            ' UPDATEs of RappatrierTitres run. Each non-NULL link written there is therefore
            ' checked against FAC_MUSE_TITRE.
            AddColumnsAndForeignKeys()
            ' When no invoice has a title, only the title INSERT is queued here. Otherwise one
            ' link UPDATE per titled invoice follows, then the creation, run and drop of the check
            ' procedure.
            RappatrierTitres()

            ' Its Origine marking reads the links written just before. Its regenerated payments
            ' and status resets touch only 'P' invoices. No later call in this step modifies
            ' FAC_PAIEMENT rows.
            MajTablePaiements()

            ' From here on FAC_FACTURE has no DtTitre, NumTitre or AnneeTitre. Any statement added
            ' after this call must read title data through V_FAC_FACTURE or FAC_MUSE_TITRE.
            SupprimerChampsFacture()

            ' None of the statements queued before this one depends on these rows. Views and
            ' procedures created earlier read REF_DIVERS only when they are queried, not when they
            ' are created.
            MajTableReference()

            ' Queues one procedure that lists tiers with overdue unpaid invoices. It changes no
            ' data when created.
            CreateOtherSP()

            ' No statement queued in this step calls that procedure. The True flag is the same one
            ' passed to every other drop here.
            EnqueueDropProcedure("dbo.sp_getexists_FAC_BORDERAEU_ATM_DETAIL", True)

        End Sub

#End Region

#Region "Models functions"

        Private Sub CreateTableTitres()

            ' TotalHT and TotalTTC hold at most 999999.99, while ResteAPayer is wider.
            ' DiffMontantMuse holds at most 99.999.
            EnqueueWithInfo(
            "CREATE TABLE [dbo].[FAC_MUSE_TITRE] (
  [IdMuseTitre] int IDENTITY(1, 1) NOT NULL,
  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL,
  [TypeFacture] char(1) COLLATE French_CI_AS NOT NULL,
  [Exercice] char(4) COLLATE French_CI_AS NOT NULL,
  [NumTitre] int NOT NULL,
  [DtTitre] datetime NOT NULL,
  [TotalHT] decimal(8, 2) NOT NULL,
  [TotalTTC] decimal(8, 2) NOT NULL,
  [ResteAPayer] decimal(15, 2) NOT NULL,
  [NiveauRelance] varchar(2) COLLATE French_CI_AS NULL,
  [DtDerniereRelance] datetime NULL,
  [IndicateurSynchroMuse] tinyint NOT NULL,
  [DiffMontantMuse] decimal(5, 3) NULL,
  [TitreRecent] bit NOT NULL,
  [PaiementValideService] bit NOT NULL,
  [DtMaj] datetime NOT NULL,
  [COETAB] varchar(5) COLLATE French_CI_AS NULL,
  [COCOMP] varchar(2) COLLATE French_CI_AS NULL,
  [TYLIQU] varchar(2) COLLATE French_CI_AS NULL,
  [EXERCI] smallint NULL,
  [JOLIQU] varchar(2) COLLATE French_CI_AS NULL,
  [NULIQU] int NULL,
  [NUBORD] varchar(15) COLLATE French_CI_AS NULL,
  [DASAIS] datetime NULL,
  [NUPRMA] int NULL,
  [NUMAND] int NULL,
  [REMAND] int NULL,
  [COBILA] varchar(10) COLLATE French_CI_AS NULL,
  [NATIER] varchar(1) COLLATE French_CI_AS NULL,
  [COTIER] varchar(15) COLLATE French_CI_AS NULL,
  [ANREMA] smallint NULL,
  [TYMARC] varchar(1) COLLATE French_CI_AS NULL,
  [NUMARC] int NULL,
  [NUFACT] varchar(20) COLLATE French_CI_AS NULL,
  [DAFACT] datetime NULL,
  [MONTTC] decimal(15, 3) NULL,
  [CODEVI] varchar(3) COLLATE French_CI_AS NULL,
  [TACHAN] decimal(10, 6) NULL,
  [MOTTEU] decimal(14, 2) NULL,
  [DAECHE] datetime NULL,
  [ZOUTI1] varchar(20) COLLATE French_CI_AS NULL,
  [ZOUTI2] varchar(20) COLLATE French_CI_AS NULL,
  [ZOUTI3] varchar(20) COLLATE French_CI_AS NULL,
  [STLIQU] varchar(3) COLLATE French_CI_AS NULL,
  [AVANCE] varchar(1) COLLATE French_CI_AS NULL,
  [DENULI] smallint NULL,
  [NOLIGN] smallint NULL,
  [MOHTLI] decimal(15, 3) NULL,
  [MOTTLI] decimal(15, 3) NULL,
  [MORETE] decimal(15, 3) NULL,
  [ZOCOCH] varchar(1) COLLATE French_CI_AS NULL,
  [CLLIQU] varchar(13) COLLATE French_CI_AS NULL,
  [TYCOMM] varchar(2) COLLATE French_CI_AS NULL,
  [NUCOMM] int NULL,
  [REOPRE] varchar(15) COLLATE French_CI_AS NULL,
  [NUTIPA] smallint NULL,
  [TYTIRE] varchar(2) COLLATE French_CI_AS NULL,
  [ARFACT] datetime NULL,
  [COBUDG] varchar(15) COLLATE French_CI_AS NULL,
  [NUPIVE] int NULL,
  [COREPA] varchar(1) COLLATE French_CI_AS NULL,
  [DESTIN] varchar(40) COLLATE French_CI_AS NULL,
  [LIBEL1] varchar(80) COLLATE French_CI_AS NULL,
  [LIBEL2] varchar(80) COLLATE French_CI_AS NULL,
  [LIBEL3] varchar(80) COLLATE French_CI_AS NULL,
  [LIBEL4] varchar(80) COLLATE French_CI_AS NULL,
  [LIBEL5] varchar(80) COLLATE French_CI_AS NULL,
  [CHPAPR] tinyint NULL,
  [COCOEX] varchar(10) COLLATE French_CI_AS NULL,
  [PIREEX] tinyint NULL,
  [PODEST] tinyint NULL,
  [PRINTE] tinyint NULL,
  [DASEFA] datetime NULL,
  [OBSERV] varchar(80) COLLATE French_CI_AS NULL,
  [DELAI1] smallint NULL,
  [LIINMO] tinyint NULL,
  [NUMAIM] int NULL,
  [LIVIRE] varchar(40) COLLATE French_CI_AS NULL,
  [NUCHEP] varchar(8) COLLATE French_CI_AS NULL,
  CONSTRAINT [FAC_MUSE_TITRE_pk] PRIMARY KEY CLUSTERED ([IdMuseTitre]),
  CONSTRAINT [FAC_MUSE_TITRE_uq] UNIQUE ([CdComptabilite], [Exercice], [NumTitre])
)
ON [PRIMARY]")

            ' Its columns match three of the filters in sp_get_FAC_MUSE_TITRE_MuseElements.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_MUSE_TITRE_idx] ON [dbo].[FAC_MUSE_TITRE]
  ([CdComptabilite], [EXERCI], [NUMAND])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' Serves sp_getcol_FAC_MUSE_TITRE_IndicateurSynchroMuse.
            EnqueueCreateIndex("dbo.FAC_MUSE_TITRE", "FAC_MUSE_TITRE_idx2", "IndicateurSynchroMuse", "PRIMARY")

            ' With NO ACTION, a REF_COMPTABILITE row cannot be deleted or re-keyed while a title
            ' uses it.
            EnqueueCreateForeignKey("dbo.FAC_MUSE_TITRE", "FAC_MUSE_TITRE_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")

            ' ON CRÉE LA PROCÉDURE Action_FAC_MUSE_TITRE
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.Action_FAC_MUSE_TITRE
      @MODE char(1),
      @IdMuseTitre int OUTPUT,
      @CdComptabilite varchar(3),
  	  @TypeFacture char(1),
  	  @Exercice char(4),
      @NumTitre int,
      @DtTitre datetime,
      @TotalHT decimal(8, 2),
      @TotalTTC decimal(8, 2),
      @ResteAPayer decimal(15, 2),
      @NiveauRelance varchar(2),
      @DtDerniereRelance datetime ,
      @IndicateurSynchroMuse tinyint,
      @DiffMontantMuse decimal(5, 3),
      @TitreRecent bit,
      @PaiementValideService bit,
      @COETAB varchar(5),
      @COCOMP varchar(2),
      @TYLIQU varchar(2),
      @EXERCI smallint ,
      @JOLIQU varchar(2),
      @NULIQU int,
      @NUBORD varchar(15),
      @DASAIS datetime ,
      @NUPRMA int,
      @NUMAND int,
      @REMAND int,
      @COBILA varchar(10),
      @NATIER varchar(1),
      @COTIER varchar(15),
      @ANREMA smallint,
      @TYMARC varchar(1),
      @NUMARC int,
      @NUFACT varchar(20),
      @DAFACT datetime ,
      @MONTTC decimal(15, 3) ,
      @CODEVI varchar(3),
      @TACHAN decimal(10, 6) ,
      @MOTTEU decimal(14, 2) ,
      @DAECHE datetime,
      @ZOUTI1 varchar(20),
      @ZOUTI2 varchar(20),
      @ZOUTI3 varchar(20),
      @STLIQU varchar(3),
      @AVANCE varchar(1),
      @DENULI smallint,
      @NOLIGN smallint,
      @MOHTLI decimal(15, 3) ,
      @MOTTLI decimal(15, 3) ,
      @MORETE decimal(15, 3) ,
      @ZOCOCH varchar(1),
      @CLLIQU varchar(13),
      @TYCOMM varchar(2),
      @NUCOMM int,
      @REOPRE varchar(15),
      @NUTIPA smallint ,
      @TYTIRE varchar(2),
      @ARFACT datetime ,
      @COBUDG varchar(15),
      @NUPIVE int,
      @COREPA varchar(1),
      @DESTIN varchar(40),
      @LIBEL1 varchar(80),
      @LIBEL2 varchar(80),
      @LIBEL3 varchar(80),
      @LIBEL4 varchar(80),
      @LIBEL5 varchar(80),
      @CHPAPR tinyint,
      @COCOEX varchar(10),
      @PIREEX tinyint,
      @PODEST tinyint,
      @PRINTE tinyint,
      @DASEFA datetime,
      @OBSERV varchar(80),
      @DELAI1 smallint,
      @LIINMO tinyint,
      @NUMAIM int,
      @LIVIRE varchar(40),
      @NUCHEP varchar(8)
AS
BEGIN
     IF (@MODE='I')
            BEGIN
            INSERT INTO dbo.FAC_MUSE_TITRE
                   (CdComptabilite,
  	  				TypeFacture,
  	  				Exercice,
      				NumTitre,
     	 			DtTitre,
      				TotalHT,
      				TotalTTC,
      				ResteAPayer,
      				NiveauRelance,
      				DtDerniereRelance,
      				IndicateurSynchroMuse,
      				DiffMontantMuse,
      				TitreRecent,
      				PaiementValideService,
      				DtMaj,
      				COETAB,
      				COCOMP,
      				TYLIQU,
      				EXERCI,
      				JOLIQU,
      				NULIQU,
      				NUBORD,
      				DASAIS,
      				NUPRMA,
      				NUMAND,
      				REMAND,
      				COBILA,
      				NATIER,
      				COTIER,
      				ANREMA,
      				TYMARC,
      				NUMARC,
      				NUFACT,
      				DAFACT,
      				MONTTC,
      				CODEVI,
      				TACHAN,
      				MOTTEU,
      				DAECHE,
      				ZOUTI1,
      				ZOUTI2,
      				ZOUTI3,
      				STLIQU,
      				AVANCE,
      				DENULI,
      				NOLIGN,
      				MOHTLI,
      				MOTTLI,
      				MORETE,
      				ZOCOCH,
      				CLLIQU,
      				TYCOMM,
      				NUCOMM,
      				REOPRE,
      				NUTIPA,
      				TYTIRE,
      				ARFACT,
      				COBUDG,
      				NUPIVE,
      				COREPA,
      				DESTIN,
      				LIBEL1,
      				LIBEL2,
      				LIBEL3,
      				LIBEL4,
      				LIBEL5,
      				CHPAPR,
      				COCOEX,
      				PIREEX,
      				PODEST,
      				PRINTE,
      				DASEFA,
      				OBSERV,
      				DELAI1,
      				LIINMO,
      				NUMAIM,
      				LIVIRE,
      				NUCHEP)
            VALUES
                   (@CdComptabilite,
  	  				@TypeFacture,
  	  				@Exercice,
      				@NumTitre,
     	 			@DtTitre,
      				@TotalHT,
      				@TotalTTC,
      				@ResteAPayer,
      				@NiveauRelance,
      				@DtDerniereRelance,
      				@IndicateurSynchroMuse,
      				@DiffMontantMuse,
      				@TitreRecent,
      				@PaiementValideService,
      				GETDATE(),
      				@COETAB,
      				@COCOMP,
      				@TYLIQU,
      				@EXERCI,
      				@JOLIQU,
      				@NULIQU,
      				@NUBORD,
      				@DASAIS,
      				@NUPRMA,
      				@NUMAND,
      				@REMAND,
      				@COBILA,
      				@NATIER,
      				@COTIER,
      				@ANREMA,
      				@TYMARC,
      				@NUMARC,
      				@NUFACT,
      				@DAFACT,
      				@MONTTC,
      				@CODEVI,
      				@TACHAN,
      				@MOTTEU,
      				@DAECHE,
      				@ZOUTI1,
      				@ZOUTI2,
      				@ZOUTI3,
      				@STLIQU,
      				@AVANCE,
      				@DENULI,
      				@NOLIGN,
      				@MOHTLI,
      				@MOTTLI,
      				@MORETE,
      				@ZOCOCH,
      				@CLLIQU,
      				@TYCOMM,
      				@NUCOMM,
      				@REOPRE,
      				@NUTIPA,
      				@TYTIRE,
      				@ARFACT,
      				@COBUDG,
      				@NUPIVE,
      				@COREPA,
      				@DESTIN,
      				@LIBEL1,
      				@LIBEL2,
      				@LIBEL3,
      				@LIBEL4,
      				@LIBEL5,
      				@CHPAPR,
      				@COCOEX,
      				@PIREEX,
      				@PODEST,
      				@PRINTE,
      				@DASEFA,
      				@OBSERV,
      				@DELAI1,
      				@LIINMO,
      				@NUMAIM,
      				@LIVIRE,
      				@NUCHEP);
            SET @IdMuseTitre = SCOPE_IDENTITY();
            END

     IF (@MODE='U')
            UPDATE dbo.FAC_MUSE_TITRE
            SET CdComptabilite=@CdComptabilite,
                TypeFacture=@TypeFacture,
                Exercice=@Exercice,
      			NumTitre=@NumTitre,
     	 		DtTitre=@DtTitre,
      			TotalHT=@TotalHT,
      			TotalTTC=@TotalTTC,
      			ResteAPayer=@ResteAPayer,
      			NiveauRelance=@NiveauRelance,
      			DtDerniereRelance=@DtDerniereRelance,
      			IndicateurSynchroMuse=@IndicateurSynchroMuse,
      			DiffMontantMuse=@DiffMontantMuse,
      			TitreRecent=@TitreRecent,
      			PaiementValideService=@PaiementValideService,
      			DtMaj=GETDATE(),
      			COETAB=@COETAB,
      			COCOMP=@COCOMP,
      			TYLIQU=@TYLIQU,
      			EXERCI=@EXERCI,
      			JOLIQU=@JOLIQU,
      			NULIQU=@NULIQU,
      			NUBORD=@NUBORD,
      			DASAIS=@DASAIS,
      			NUPRMA=@NUPRMA,
      			NUMAND=@NUMAND,
      			REMAND=@REMAND,
      			COBILA=@COBILA,
      			NATIER=@NATIER,
      			COTIER=@COTIER,
      			ANREMA=@ANREMA,
      			TYMARC=@TYMARC,
      			NUMARC=@NUMARC,
      			NUFACT=@NUFACT,
      			DAFACT=@DAFACT,
      			MONTTC=@MONTTC,
      			CODEVI=@CODEVI,
      			TACHAN=@TACHAN,
      			MOTTEU=@MOTTEU,
      			DAECHE=@DAECHE,
      			ZOUTI1=@ZOUTI1,
      			ZOUTI2=@ZOUTI2,
      			ZOUTI3=@ZOUTI3,
      			STLIQU=@STLIQU,
      			AVANCE=@AVANCE,
      			DENULI=@DENULI,
      			NOLIGN=@NOLIGN,
      			MOHTLI=@MOHTLI,
      			MOTTLI=@MOTTLI,
      			MORETE=@MORETE,
      			ZOCOCH=@ZOCOCH,
      			CLLIQU=@CLLIQU,
      			TYCOMM=@TYCOMM,
      			NUCOMM=@NUCOMM,
      			REOPRE=@REOPRE,
      			NUTIPA=@NUTIPA,
      			TYTIRE=@TYTIRE,
      			ARFACT=@ARFACT,
      			COBUDG=@COBUDG,
      			NUPIVE=@NUPIVE,
      			COREPA=@COREPA,
      			DESTIN=@DESTIN,
      			LIBEL1=@LIBEL1,
      			LIBEL2=@LIBEL2,
      			LIBEL3=@LIBEL3,
      			LIBEL4=@LIBEL4,
      			LIBEL5=@LIBEL5,
      			CHPAPR=@CHPAPR,
      			COCOEX=@COCOEX,
      			PIREEX=@PIREEX,
      			PODEST=@PODEST,
      			PRINTE=@PRINTE,
      			DASEFA=@DASEFA,
      			OBSERV=@OBSERV,
      			DELAI1=@DELAI1,
      			LIINMO=@LIINMO,
      			NUMAIM=@NUMAIM,
      			LIVIRE=@LIVIRE,
      			NUCHEP=@NUCHEP
            WHERE IdMuseTitre=@IdMuseTitre;

     IF (@MODE='D')
            DELETE FROM dbo.FAC_MUSE_TITRE
            WHERE IdMuseTitre = @IdMuseTitre;

END")

            ' ON CRÉE LA PROCÉDURE sp_get_FAC_MUSE_TITRE_Id
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_get_FAC_MUSE_TITRE_Id
       @IdMuseTitre int
AS
BEGIN
     SELECT *
     FROM dbo.FAC_MUSE_TITRE
     WHERE IdMuseTitre=@IdMuseTitre
END")

            ' ON CRÉE LA PROCÉDURE sp_get_FAC_MUSE_TITRE_NumTitre
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_get_FAC_MUSE_TITRE_NumTitre
       @CdComptabilite varchar(3),
       @Exercice varchar(4),
       @NumTitre int
AS
BEGIN
     SELECT *
     FROM dbo.FAC_MUSE_TITRE
     WHERE ((CdComptabilite=@CdComptabilite) and (Exercice=@Exercice) and (NumTitre=@NumTitre))
END")

            ' ON CRÉE LA PROCÉDURE sp_get_FAC_MUSE_TITRE_MuseElements
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_get_FAC_MUSE_TITRE_MuseElements
       @CdComptabilite varchar(3),
       @TYLIQU varchar(2),
       @EXERCI smallint,
       @COCOMP varchar(2),
       @NUMAND int,
       @NATIER varchar(1),
       @COTIER varchar(15)
AS
BEGIN
     SELECT *
     FROM dbo.FAC_MUSE_TITRE
     WHERE ((CdComptabilite=@CdComptabilite)
        AND (TYLIQU=@TYLIQU)
        AND (EXERCI=@EXERCI)
        AND (COCOMP=@COCOMP)
        AND (NUMAND=@NUMAND)
        AND (NATIER=@NATIER)
        AND (COTIER=@COTIER));
END")

            ' On crée la procédure stockée sp_getcol_FAC_MUSE_TITRE_ComptaExercice
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getcol_FAC_MUSE_TITRE_ComptaExercice
       @CdComptabilite varchar(3),
       @Exercice varchar(4),
       @UniquementAvecRestes bit,
       @TestTitreRecent bit,
       @AvecTitreRecent bit
AS
BEGIN
     SELECT ti.*, rq.NbRestes
     FROM dbo.FAC_MUSE_TITRE ti
     INNER JOIN (SELECT tit.IdMuseTitre, count(re.IdMuseReste) AS NbRestes
			     FROM dbo.FAC_MUSE_TITRE tit
			     LEFT JOIN dbo.FAC_MUSE_RESTE re
			     ON (tit.IdMuseTitre=re.CdMuseTitre)
			     GROUP BY tit.IdMuseTitre) rq
     ON (ti.IdMuseTitre=rq.IdMuseTitre)
     WHERE ((ti.CdComptabilite=@CdComptabilite) AND (ti.Exercice=@Exercice)
       AND (((rq.NbRestes>0) AND (@UniquementAvecRestes=1)) OR (@UniquementAvecRestes=0))
       AND (((ti.TitreRecent=@AvecTitreRecent) AND (@TestTitreRecent=1)) OR (@TestTitreRecent=0)))
     ORDER BY Exercice ASC, NumTitre ASC;
END")

            ' On crée la procédure stockée sp_getcol_FAC_MUSE_TITRE_IndicateurSynchroMuse
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getcol_FAC_MUSE_TITRE_IndicateurSynchroMuse
       @IndicateurSynchroMuse tinyint
AS
BEGIN
     SELECT *
     FROM dbo.FAC_MUSE_TITRE
     WHERE (IndicateurSynchroMuse=@IndicateurSynchroMuse)
     ORDER BY NumTitre ASC
END")

            ' On crééla procédure stockée sp_getcol_FAC_MUSE_TITRE_Compta
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getcol_FAC_MUSE_TITRE_Compta
       @CdComptabilite varchar(3),
       @UniquementAvecRestes bit,
       @TestTitreRecent bit,
       @AvecTitreRecent bit
AS
BEGIN
     SELECT ti.*, rq.NbRestes
     FROM dbo.FAC_MUSE_TITRE ti
     INNER JOIN (SELECT tit.IdMuseTitre, count(re.IdMuseReste) AS NbRestes
			     FROM dbo.FAC_MUSE_TITRE tit
			     LEFT JOIN dbo.FAC_MUSE_RESTE re
			     ON (tit.IdMuseTitre=re.CdMuseTitre)
			     GROUP BY tit.IdMuseTitre) rq
     ON (ti.IdMuseTitre=rq.IdMuseTitre)
     WHERE ((ti.CdComptabilite=@CdComptabilite)
       AND (((rq.NbRestes>0) AND (@UniquementAvecRestes=1)) OR (@UniquementAvecRestes=0))
       AND (((ti.TitreRecent=@AvecTitreRecent) AND (@TestTitreRecent=1)) OR (@TestTitreRecent=0)))
     ORDER BY Exercice ASC, NumTitre ASC;
END")

            ' On crééla procédure stockée sp_getexists_FAC_MUSE_TITRE
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getexists_FAC_MUSE_TITRE
       @CdComptabilite varchar(3),
       @Exercice varchar(4),
       @NumTitre int,
       @IdMuseTitre int
AS
BEGIN
     SELECT COUNT(*)
     FROM dbo.FAC_MUSE_TITRE
     WHERE ((CdComptabilite=@CdComptabilite) AND (Exercice=@Exercice) AND (NumTitre=@NumTitre)
        AND (IdMuseTitre<>@IdMuseTitre))
END")

        End Sub

        Private Sub CreateTableRestes()

            ' Nearly every column is NOT NULL, so an insert must supply all journal fields,
            ' including both Debit and Credit even when one of them is zero. Only NiveauRelance,
            ' DtDerniereRelance, CommentaireRelance and Observations may stay NULL.
            EnqueueWithInfo(
            "CREATE TABLE [dbo].[FAC_MUSE_RESTE] (
  [IdMuseReste] int IDENTITY(1, 1) NOT NULL,
  [CdMuseTitre] int NOT NULL,
  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL,
  [Etablissement] varchar(5) COLLATE French_CI_AS NOT NULL,
  [Comptabilite] varchar(2) COLLATE French_CI_AS NOT NULL,
  [Exercice] varchar(4) COLLATE French_CI_AS NOT NULL,
  [CodeJournal] varchar(2) COLLATE French_CI_AS NOT NULL,
  [NumBrouillard] int NOT NULL,
  [MoisComptable] varchar(2) COLLATE French_CI_AS NOT NULL,
  [LibelleEcriture] varchar(50) COLLATE French_CI_AS NOT NULL,
  [CompteImpute] varchar(10) COLLATE French_CI_AS NOT NULL,
  [LibelleCompte] varchar(32) COLLATE French_CI_AS NOT NULL,
  [Lettrage] varchar(20) COLLATE French_CI_AS NOT NULL,
  [NatureTiers] varchar(1) COLLATE French_CI_AS NOT NULL,
  [CodeTiers] varchar(15) COLLATE French_CI_AS NOT NULL,
  [RaisonSociale] varchar(38) COLLATE French_CI_AS NOT NULL,
  [DtEcriture] datetime NOT NULL,
  [Debit] decimal(15, 2) NOT NULL,
  [Credit] decimal(15, 2) NOT NULL,
  [NiveauRelance] varchar(2) COLLATE French_CI_AS NULL,
  [DtDerniereRelance] datetime NULL,
  [CommentaireRelance] varchar(60) COLLATE French_CI_AS NULL,
  [Observations] varchar(30) COLLATE French_CI_AS NULL,
  CONSTRAINT [FAC_MUSE_RESTE_pk] PRIMARY KEY CLUSTERED ([IdMuseReste])
)
ON [PRIMARY]")

            ' Serves the per-title lookups and the NbRestes count, which both join on CdMuseTitre.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_MUSE_RESTE_idx] ON [dbo].[FAC_MUSE_RESTE]
  ([CdMuseTitre])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' Lets the check behind FAC_MUSE_RESTE_fk2 find restes by accounting code, without
            ' scanning the table, when a REF_COMPTABILITE row is deleted or its key is changed.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_MUSE_RESTE_idx2] ON [dbo].[FAC_MUSE_RESTE]
  ([CdComptabilite])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' On crée la procédure stockée Action_FAC_MUSE_RESTE
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.Action_FAC_MUSE_RESTE
       @MODE char(1),
       @IdMuseReste int OUTPUT,
       @CdMuseTitre int,
       @CdComptabilite varchar(3),
       @Etablissement varchar(5),
       @Comptabilite varchar(2),
       @Exercice varchar(4),
       @CodeJournal varchar(2),
       @NumBrouillard int,
       @MoisComptable varchar(2),
       @LibelleEcriture varchar(50),
       @CompteImpute varchar(10),
       @LibelleCompte varchar(32),
       @Lettrage varchar(20),
       @NatureTiers varchar(1),
       @CodeTiers varchar(15),
       @RaisonSociale varchar(38),
       @DtEcriture datetime,
       @Debit decimal(15, 2),
       @Credit decimal(15, 2),
       @NiveauRelance varchar(2),
       @DtDerniereRelance datetime,
       @CommentaireRelance varchar(60),
       @Observations varchar(30)
AS
BEGIN
     IF (@MODE='I')
            BEGIN
            INSERT INTO dbo.FAC_MUSE_RESTE
                   (CdMuseTitre,
       				CdComptabilite,
       				Etablissement,
       				Comptabilite,
       				Exercice,
       				CodeJournal,
       				NumBrouillard,
       				MoisComptable,
       				LibelleEcriture,
       				CompteImpute,
       				LibelleCompte,
       				Lettrage,
       				NatureTiers,
       				CodeTiers,
       				RaisonSociale,
       				DtEcriture,
       				Debit,
       				Credit,
       				NiveauRelance,
       				DtDerniereRelance,
       				CommentaireRelance,
       				Observations)
            VALUES
                   (@CdMuseTitre,
       				@CdComptabilite,
       				@Etablissement,
       				@Comptabilite,
       				@Exercice,
       				@CodeJournal,
       				@NumBrouillard,
       				@MoisComptable,
       				@LibelleEcriture,
       				@CompteImpute,
       				@LibelleCompte,
       				@Lettrage,
       				@NatureTiers,
       				@CodeTiers,
       				@RaisonSociale,
       				@DtEcriture,
       				@Debit,
       				@Credit,
       				@NiveauRelance,
       				@DtDerniereRelance,
       				@CommentaireRelance,
       				@Observations);
            SET @IdMuseReste = SCOPE_IDENTITY();
            END

     IF (@MODE='U')
            UPDATE dbo.FAC_MUSE_RESTE
            SET CdMuseTitre=@CdMuseTitre,
       			CdComptabilite=@CdComptabilite,
       			Etablissement=@Etablissement,
       			Comptabilite=@Comptabilite,
       			Exercice=@Exercice,
       			CodeJournal=@CodeJournal,
       			NumBrouillard=@NumBrouillard,
       			MoisComptable=@MoisComptable,
       			LibelleEcriture=@LibelleEcriture,
       			CompteImpute=@CompteImpute,
       			LibelleCompte=@LibelleCompte,
       			Lettrage=@Lettrage,
       			NatureTiers=@NatureTiers,
       			CodeTiers=@CodeTiers,
       			RaisonSociale=@RaisonSociale,
       			DtEcriture=@DtEcriture,
       			Debit=@Debit,
       			Credit=@Credit,
       			NiveauRelance=@NiveauRelance,
       			DtDerniereRelance=@DtDerniereRelance,
       			CommentaireRelance=@CommentaireRelance,
       			Observations=@Observations
            WHERE IdMuseReste=@IdMuseReste;

     IF (@MODE='D')
            DELETE FROM dbo.FAC_MUSE_RESTE
            WHERE IdMuseReste = @IdMuseReste;

END")

            ' On crée la procédure stockée sp_get_FAC_MUSE_RESTE
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_get_FAC_MUSE_RESTE
       @IdMuseReste int
AS
BEGIN
     SELECT *
     FROM dbo.FAC_MUSE_RESTE
     WHERE IdMuseReste=@IdMuseReste
END")

            ' On crée la procédure stockée sp_getcol_FAC_MUSE_RESTE_Titre
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getcol_FAC_MUSE_RESTE_Titre
       @CdMuseTitre int
AS
BEGIN
     SELECT *
     FROM dbo.FAC_MUSE_RESTE
     WHERE (CdMuseTitre=@CdMuseTitre)
     ORDER BY NumBrouillard ASC
END")

        End Sub

        Private Sub MajTablePaiements()

            ' The default 'SERV' is one of the two ORIGPA values inserted below.
            EnqueueCreateColumn("dbo", "FAC_PAIEMENT", "Origine", "varchar(4)", False, False, "'SERV'")

            ' Apart from the altered Action_FAC_PAIEMENT below, nothing queued in this step writes
            ' this column.
            EnqueueCreateColumn("dbo", "FAC_PAIEMENT", "DtConstatIncidentPaiement", "datetime", False)

            ' The ORIGPA values are the Origine codes written by the updates below.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ORIGPA','SERV','Service');")

            ' Second and last ORIGPA code inserted here. The updates below write only 'SERV' and
            ' 'MUSE' into Origine.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('ORIGPA','MUSE','Rapprochements MUSE');")

            ' Reads CdMuseTitre, so it relies on the link UPDATEs queued by RappatrierTitres
            ' having already run. With one FAC_FACTURE reference in the FROM clause, the target
            ' table binds to that reference. When no invoice is titled, the join finds nothing and
            ' no payment is marked 'MUSE'.
            Enqueue(
            "UPDATE dbo.FAC_PAIEMENT SET Origine='MUSE' FROM dbo.FAC_PAIEMENT pa INNER JOIN dbo.FAC_FACTURE fa ON (pa.CdFacture=fa.IdFacture) WHERE fa.CdMuseTitre IS NOT NULL;")

            ' Runs after the MUSE marking, so a validated payment on a titled invoice ends up as
            ' 'SERV'.
            Enqueue(
            "UPDATE dbo.FAC_PAIEMENT SET Origine='SERV' WHERE CdTypeValidation IS NOT NULL;")

            ' Old payments on 'P' invoices are removed first so the regenerated ones below are not
            ' doubled.
            Enqueue(
            "DELETE p FROM dbo.FAC_PAIEMENT p INNER JOIN dbo.FAC_FACTURE f ON p.CdFacture = f.IdFacture WHERE (f.TypeFacture='P');")

            ' The inner join skips 'P' invoices with no billing request. A NULL or future
            ' DtReglement fails the date test. Either way those invoices get no payment.
            Enqueue(
            "INSERT INTO dbo.FAC_PAIEMENT ( CdFacture, MontantPaye, CdTypePaiement, EstAutomatique, Origine, DtPaiement )
SELECT f.IdFacture AS CdFacture,
       f.NetTTC AS MontantPaye,
       'P' AS CdTypePaiement,
       1 AS EstAutomatique,
       'SERV' AS Origine,
       df.DtReglement AS DtPaiement
FROM dbo.FAC_FACTURE f
INNER JOIN dbo.FAC_DEMANDE_FACTURATION df
ON f.CdDemandeFact = df.IdDemFact
WHERE ((f.TypeFacture='P') AND (df.DtReglement<=GETDATE()));")

            ' Cancelled invoices are left alone by this update and the next one. Status 'MF' is
            ' used while DtMiseEnFact is NULL, 'PT' once it is set.
            Enqueue(
            "UPDATE dbo.FAC_FACTURE
SET TotalPaye = 0,
    ResteAPayer = NetTtc,
    Statut = 'MF'
WHERE ((TypeFacture='P') AND (Annule=0) AND (DtMiseEnFact IS NULL));")

            ' Uses the opposite DtMiseEnFact test to the 'MF' update. Each non-cancelled 'P'
            ' invoice therefore gets exactly one of the two statuses, with TotalPaye 0 and
            ' ResteAPayer equal to NetTtc, before the next update marks the paid ones.
            Enqueue(
            "UPDATE dbo.FAC_FACTURE
SET TotalPaye = 0,
    ResteAPayer = NetTtc,
    Statut = 'PT'
WHERE ((TypeFacture='P') AND (Annule=0) AND (DtMiseEnFact IS NOT NULL));")

            ' Runs after the two resets, so for invoices that hold a 'P' payment its values
            ' replace the reset just made. A payment generated above carries the invoice's NetTTC:
            ' an invoice of 120.00 ends with TotalPaye 120.00, ResteAPayer 0 and Statut 'PA'. This
            ' update has no Annule test, so it reaches every invoice that has such a payment.
            Enqueue(
            "UPDATE dbo.FAC_FACTURE
SET TotalPaye = pa.MontantPaye,
    ResteAPayer = 0,
    Statut = 'PA'
FROM dbo.FAC_PAIEMENT pa
INNER JOIN dbo.FAC_FACTURE f
ON pa.CdFacture = f.IdFacture
WHERE (pa.CdTypePaiement='P');")

            ' Created after the bulk Origine updates, so those updates run without having to
            ' maintain it. It serves later filters on Origine.
            EnqueueCreateIndex("dbo.FAC_PAIEMENT", "FAC_PAIEMENT_idx3", "Origine", "PRIMARY")

            ' On modifie la procédure stockée Action_FAC_PAIEMENT
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.Action_FAC_PAIEMENT
       @MODE char(1),
       @IdPaiement int OUTPUT,
       @CdFacture int,
       @DtPaiement datetime,
       @MontantPaye decimal(8,2),
       @CdTypePaiement char(1),
       @DtValidation datetime,
       @CdTypeValidation char(1),
       @CdBordereau int,
       @Detail varchar(50),
       @EstAutomatique bit,
       @Origine varchar(4),
       @DtConstatIncidentPaiement datetime
AS
BEGIN
     IF (@MODE='I')
            BEGIN
            INSERT INTO dbo.FAC_PAIEMENT
                   (CdFacture,
                    DtPaiement,
                    MontantPaye,
                    CdTypePaiement,
                    DtValidation,
                    CdTypeValidation,
                    CdBordereau,
                    Detail,
                    EstAutomatique,
                    Origine,
                    DtConstatIncidentPaiement)
            VALUES
                   (@CdFacture,
                    @DtPaiement,
                    @MontantPaye,
                    @CdTypePaiement,
                    @DtValidation,
                    @CdTypeValidation,
                    @CdBordereau,
                    @Detail,
                    @EstAutomatique,
                    @Origine,
                    @DtConstatIncidentPaiement);
            SET @IdPaiement = SCOPE_IDENTITY();
            END

     IF (@MODE='U')
            UPDATE dbo.FAC_PAIEMENT
            SET CdFacture=@CdFacture,
                DtPaiement=@DtPaiement,
                MontantPaye=@MontantPaye,
                CdTypePaiement=@CdTypePaiement,
                DtValidation=@DtValidation,
                CdTypeValidation=@CdTypeValidation,
                CdBordereau=@CdBordereau,
                Detail=@Detail,
                EstAutomatique=@EstAutomatique,
                Origine=@Origine,
                DtConstatIncidentPaiement=@DtConstatIncidentPaiement
            WHERE IdPaiement=@IdPaiement;

     IF (@MODE='D')
            DELETE FROM dbo.FAC_PAIEMENT
            WHERE IdPaiement = @IdPaiement;

END")

            ' On crée la procédure stockée sp_getCount_FAC_MUSE_TITRE_Paiements
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getCount_FAC_MUSE_TITRE_Paiements
	@IdMuseTitre int,
    @OriginePaiement varchar(4)
AS
BEGIN
  	SELECT COUNT(p.IdPaiement)
	FROM dbo.FAC_FACTURE f INNER JOIN dbo.FAC_PAIEMENT p ON f.IdFacture = p.CdFacture
	WHERE ((f.CdMuseTitre=@IdMuseTitre) AND (p.Origine like @OriginePaiement));
END")

        End Sub

        ''' <summary>
        ''' Links invoices and restes to titles. The CdMuseTitre column must exist before
        ''' RappatrierTitres fills it, and the FAC_MUSE_RESTE keys need the table made by
        ''' CreateTableRestes. sp_getUsed_FAC_MUSE_TITRE adds invoice and reste references together:
        ''' 3 invoices and 2 restes give NbUsed 5. Any non-zero count means the NO ACTION keys block
        ''' deleting that title.
        ''' </summary>
        Private Sub AddColumnsAndForeignKeys()

            ' Invoices without a title keep CdMuseTitre NULL. Both the LEFT JOIN in V_FAC_FACTURE
            ' and the checks in tmp_VERIF_TITRES test it for NULL.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "CdMuseTitre", "int", False)

            ' AjustementSuiteTitre holds at most 99.999.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "AjustementSuiteTitre", "decimal(5, 3)", False)

            ' Frees the name FAC_FACTURE_idx10 so the new index on CdMuseTitre can use it.
            EnqueueDropIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx10", True)

            ' Reuses the freed name for the new index. It serves sp_getcol_FAC_FACTURE_MuseTitre,
            ' the invoice count in sp_getUsed_FAC_MUSE_TITRE, and the check behind FAC_FACTURE_fk8
            ' when a title is deleted.
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx10", "CdMuseTitre", "PRIMARY")

            ' A foreign key does not check NULL values, so invoices without a title pass. A link
            ' UPDATE whose subquery finds no title also writes NULL here instead of failing. The
            ' first check in tmp_VERIF_TITRES is what catches that case.
            EnqueueCreateForeignKey("dbo.FAC_FACTURE", "FAC_FACTURE_fk8", "CdMuseTitre", "dbo.FAC_MUSE_TITRE", "IdMuseTitre", "NO ACTION", "NO ACTION")

            ' Added to the still-empty FAC_MUSE_RESTE, so it cannot fail on existing rows. Because
            ' CdMuseTitre is NOT NULL, every reste written through Action_FAC_MUSE_RESTE must name
            ' an existing title from then on.
            EnqueueCreateForeignKey("dbo.FAC_MUSE_RESTE", "FAC_MUSE_RESTE_fk", "CdMuseTitre", "dbo.FAC_MUSE_TITRE", "IdMuseTitre", "NO ACTION", "NO ACTION")

            ' Applies the same rule as FAC_MUSE_TITRE_fk: a reste's CdComptabilite must exist in
            ' REF_COMPTABILITE, and an accounting code that a reste uses cannot be deleted or
            ' re-keyed.
            EnqueueCreateForeignKey("dbo.FAC_MUSE_RESTE", "FAC_MUSE_RESTE_fk2", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")

            ' On crée la procédure stockée sp_getUsed_FAC_MUSE_TITRE
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getUsed_FAC_MUSE_TITRE
       @CdMuseTitre int
AS
BEGIN

  DECLARE @Nb AS int;

  SET @Nb=(SELECT COUNT(*)
           FROM dbo.FAC_FACTURE
           WHERE CdMuseTitre=@CdMuseTitre);

  SET @Nb= @Nb + (SELECT COUNT(*)
           FROM dbo.FAC_MUSE_RESTE
           WHERE CdMuseTitre=@CdMuseTitre);

  SELECT @Nb AS NbUsed;

END")

            ' On crée la procédure stockée sp_getcol_FAC_FACTURE_MuseTitre
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_MuseTitre
       @CdMuseTitre int
AS
BEGIN
     SELECT *
     FROM dbo.FAC_FACTURE
     WHERE (CdMuseTitre=@CdMuseTitre)
END")

        End Sub

        ''' <summary>
        ''' Builds the titles from the invoices' own title columns and links each invoice to its
        ''' title, all before SupprimerChampsFacture removes those columns. The INSERT reads
        ''' V_FAC_FACTURE, while the immediate read below uses FAC_FACTURE directly. An invoice that
        ''' the view leaves out gets no title, so its link stays NULL and the first check in
        ''' tmp_VERIF_TITRES raises. The read happens while the queue is being built, so the UPDATEs
        ''' cover the titled invoices present at that moment.
        ''' </summary>
        Private Sub RappatrierTitres()

            ' Builds one title per group of invoices that share accounting code, type, year, date
            ' and number. Totals are summed, and ResteAPayer starts equal to TotalTTC. Example:
            ' AnneeTitre '19' gives Exercice '2019', and two invoices of 40.00 and 60.00 NetTTC
            ' give TotalTTC 100.00. The unique key leaves out TypeFacture and DtTitre, so two
            ' groups that differ only there make the insert fail. A NULL AnneeTitre yields a NULL
            ' Exercice, which the NOT NULL column rejects. A summed total above 999999.99
            ' overflows TotalHT or TotalTTC. Each CodeComptabilite must exist in REF_COMPTABILITE
            ' because of FAC_MUSE_TITRE_fk.
            Enqueue(
            "INSERT INTO dbo.FAC_MUSE_TITRE (CdComptabilite, TypeFacture, Exercice, DtTitre, NumTitre, TotalHT, TotalTTC, ResteAPayer, IndicateurSynchroMuse, TitreRecent, PaiementValideService, DtMaj)
SELECT org.CodeComptabilite as CdComptabilite, f.TypeFacture, ('20' + f.AnneeTitre) as Exercice, f.DtTitre, f.NumTitre,
       Sum(f.NetHT) AS TotalHT, Sum(f.NetTTC) AS TotalTTC, Sum(f.NetTTC) AS ResteAPayer, 0 AS IndicateurSynchroMuse, 1 AS TitreRecent, 0 AS PaiementValideService, GETDATE() AS DtMaj
FROM dbo.V_FAC_FACTURE f INNER JOIN dbo.REF_ORGANISME org ON f.CdOrganisme = org.IdOrganisme
WHERE (f.DtTitre Is Not Null)
GROUP BY org.CodeComptabilite, f.TypeFacture, f.AnneeTitre, f.DtTitre, f.NumTitre;")

            ' This query runs at once, while everything else here is only being queued. So it
            ' reads FAC_FACTURE before any queued command has changed it, with DtTitre, NumTitre
            ' and AnneeTitre still present. Its filter is the same as the INSERT above, so each
            ' row it returns should find a title once the queue runs.
            Dim dt As DataTable = InterServicesDataWorker.NewInstance.GetDataTable("SELECT f.IdFacture, ('20' + f.AnneeTitre) AS Exercice, f.DtTitre, f.NumTitre, org.CodeComptabilite FROM dbo.FAC_FACTURE f INNER JOIN dbo.REF_ORGANISME org ON f.CdOrganisme=org.IdOrganisme WHERE f.DtTitre IS NOT NULL;")

            ' When no invoice has a title, the INSERT above adds nothing. There is then nothing to
            ' link or verify, and the check procedure is never created.
            If ((dt IsNot Nothing) AndAlso (dt.Rows.Count<>0)) Then

                ' The number of passes equals the number of titled invoices, so 1000 such invoices
                ' queue 1000 UPDATEs ahead of the check. The date is written in ISO 8601 form with
                ' a 'T', which SQL Server reads the same way under any language or date-format
                ' setting. Its three fraction digits keep the milliseconds of the stored datetime,
                ' so the equality on DtTitre can match.
                For Each dr As DataRow In dt.Rows

                    ' One UPDATE per titled invoice, run after the INSERT above. The subquery
                    ' matches on the three unique-key columns plus DtTitre, so it returns at most
                    ' one id. When it returns none, CdMuseTitre stays NULL and tmp_VERIF_TITRES
                    ' raises. Example: IdFacture 12 with Exercice '2019' and NumTitre 57 is linked
                    ' to the title holding that accounting code, year, number and date.
                    Enqueue("UPDATE dbo.FAC_FACTURE SET CdMuseTitre=(SELECT IdMuseTitre FROM dbo.FAC_MUSE_TITRE WHERE ((CdComptabilite='{1}') AND (Exercice='{2}') AND (DtTitre='{3}') AND (NumTitre={4}))) WHERE IdFacture={0};".ToFormatInvariant(dr("IdFacture"), dr("CodeComptabilite"), dr("Exercice"), CDate(dr("DtTitre")).ToString("yyyy-MM-dd'T'HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture), dr("NumTitre")))

                Next

                ' Vérification des totaux
                EnqueueWithInfo("CREATE PROCEDURE dbo.tmp_VERIF_TITRES
AS
BEGIN

  DECLARE @rCount int;

  SET @rCount = (SELECT count(*) FROM dbo.FAC_FACTURE WHERE ((CdMuseTitre IS NULL) and (DtTitre IS NOT NULL)));
  IF (@rCount>0) RAISERROR('Il subsiste des titres non liées dans la table FAC_FACTURE',18,1);

  SET @rCount = (SELECT count(*) FROM dbo.FAC_FACTURE f RIGHT JOIN dbo.FAC_MUSE_TITRE t ON f.CdMuseTitre = t.IdMuseTitre WHERE (f.IdFacture Is Null));
  IF (@rCount>0) RAISERROR('Il subsiste des titres non liées dans la table FAC_FACTURE',18,2);

  SET @rCount = (SELECT COUNT(*) FROM (SELECT CdMuseTitre, Sum(NetTTC) AS sumNetTTC FROM dbo.FAC_FACTURE WHERE ((CdMuseTitre Is Not Null)) GROUP BY CdMuseTitre) AS TOTFACT INNER JOIN dbo.FAC_MUSE_TITRE t ON TOTFACT.CdMuseTitre = t.IdMuseTitre WHERE (TOTFACT.sumNetTTC<>t.TotalTTC));
  IF (@rCount>0) RAISERROR('Les totaux entre FAC_FACTURE et FAC_MUSE_TITRE ne correspondent pas pour tous les éléments',18,2);

END")

                ' With severity 18, RAISERROR returns an error, so this EXEC fails in three cases:
                ' a titled invoice is left unlinked, a title has no invoice, or an invoice total
                ' differs from its title's TotalTTC. It must run before SupprimerChampsFacture
                ' drops the columns the links came from.
                Enqueue("EXEC dbo.tmp_VERIF_TITRES;")

                ' The check procedure exists only for this step and is dropped right after it
                ' runs.
                EnqueueDropProcedure("dbo.tmp_VERIF_TITRES", True)

            End If

        End Sub

        ''' <summary>
        ''' Removes the title columns from FAC_FACTURE and rebuilds what read them. The three views
        ''' are schema-bound, so they must be dropped before the columns and created again
        ''' afterwards. V_FAC_FACTURE now takes CdComptabilite, Exercice, DtTitre, NumTitre and the
        ''' relance fields from FAC_MUSE_TITRE through a LEFT JOIN. Untitled invoices therefore
        ''' still appear, with those columns NULL. Procedures that still read f.Exercice or
        ''' f.NumTitre go through the view for that reason. In Action_FAC_FACTURE, mode 'I' sets
        ''' NumOrdre to the organisme's current maximum plus one, starting at 1 when it has none: a
        ''' maximum of 41 gives 42. Mode 'U' never changes NumOrdre or DtCreation.
        ''' </summary>
        Private Sub SupprimerChampsFacture()

            ' Dropped before the column drops and not recreated in this step. The title table's
            ' own duplicate check is sp_getexists_FAC_MUSE_TITRE, created in CreateTableTitres.
            EnqueueDropProcedure("dbo.sp_getexists_FAC_FACTURE_NumTitre", True)

            ' V_FAC_FACTURE_COTISATION selects from V_FAC_FACTURE, so it is dropped first and
            ' created last.
            EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)

            ' Schema binding requires the recreated views to name every object with its schema, as
            ' in dbo.FAC_FACTURE, and forbids SELECT *. The rebuilt V_FAC_A_FACTURER keeps two
            ' branches. The second branch, for cotisation invoices, does not test DtMiseEnFact but
            ' requires CdMuseTitre to be NULL. So a cotisation invoice linked to a title is not
            ' listed, even when it has no billing request.
            EnqueueDropView("dbo.V_FAC_A_FACTURER", True)

            ' Can be dropped only after V_FAC_FACTURE_COTISATION, because a schema-bound view that
            ' selects from it blocks its removal. The rebuilt view INNER JOINs FAC_PRESTATIONS,
            ' REF_ORGANISME and four REF_DIVERS lists. An invoice therefore appears only with a
            ' prestation, an organisme, and a TypeFacture, OrigineCreation and Statut present in
            ' those lists. CdComptabilite comes from the title and CodeComptabilite from the
            ' organisme. For an invoice without a title, the first is NULL while the second is
            ' filled.
            EnqueueDropView("dbo.V_FAC_FACTURE", True)

            ' These drops must follow the view drops, because a schema-bound view blocks changes
            ' to the columns it references.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "DtTitre", True)
            ' Readers that tested f.NumTitre IS NOT NULL, such as
            ' sp_getcol_FAC_FACTURE_DisponibleATM, now get NumTitre from the view. The title's
            ' NumTitre is NOT NULL, so the view's NumTitre is non-NULL exactly when the invoice
            ' links to a title. sp_getcol_FAC_FACTURE_TitreEmis_All and
            ' sp_getcol_FAC_FACTURE_BordereauATM inner-join FAC_MUSE_TITRE instead, so they return
            ' only linked invoices, ordered by the title's Exercice and NumTitre.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "NumTitre", True)
            ' The year now lives in the title's four-character Exercice, built as '20' plus
            ' AnneeTitre. sp_getcol_FAC_FACTURE_TitreEmis compares @Exercice with LIKE, so '2019'
            ' selects one year, and '20%' selects every titled invoice while leaving out those
            ' with a NULL Exercice.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "AnneeTitre", True)
            ' No statement in this step copies this column's values elsewhere before the drop.
            ' sp_getcol_FAC_BORDEREAU_TitresCompletes, altered below, counts a payment in NbOK
            ' only when its invoice links to a title whose NUFACT is set.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "DtRejetPrelevement", True)
            ' The relance fields shown by V_FAC_FACTURE now come from FAC_MUSE_TITRE, and titles
            ' built by RappatrierTitres leave NiveauRelance and DtDerniereRelance NULL. In
            ' sp_cherche_edit_masse_cotisation, altered below, a 'P' invoice qualifies only when
            ' CdMuseTitre is set, and a @MaxTiers of 0 or NULL becomes 100000.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "DtDerniereRelanceCompta", True)
            ' Last of the column drops. Everything queued after it in this method creates views or
            ' alters procedures against the reduced table. In V_FAC_FACTURE_COTISATION,
            ' TauxNotifElectronique is electronic movements divided by paper plus electronic. The
            ' CASE returns 0 when both are 0 instead of dividing by zero, and 3 electronic with 1
            ' paper give 0.75.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "RangDerniereRelanceCompta", True)

            ' On crée la VUE V_FAC_A_FACTURER
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_A_FACTURER
WITH SCHEMABINDING
AS
  SELECT p.IdPrestation,
         p.CodePrestation,
         p.CdOrganisme,
         p.CdCategorie,
         p.LibPrestation,
         f.Annee,
         f.TypeFacture,
         f.IDFacture
  FROM dbo.FAC_PRESTATIONS p
  INNER JOIN dbo.FAC_FACTURE f ON p.IdPrestation = f.CdPrestation
  WHERE ((f.CdComplCotisation Is Null)
     AND (f.TypeFacture IN ('F','P'))
     AND (f.DtMiseEnFact Is Null)
     AND (f.CdDemandeFact Is Null)
     AND (f.Annule=0)
     AND (f.TotalPaye=0))
  OR ((f.CdComplCotisation Is Not Null)
     AND (f.TypeFacture IN ('F','P'))
     AND (f.CdDemandeFact Is Null)
     AND (f.CdMuseTitre Is Null)
     AND (f.Annule=0)
     AND (f.TotalPaye=0))")

            ' On crée la VUE V_FAC_FACTURE
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE
WITH SCHEMABINDING
AS
  SELECT f.IdFacture,
         f.TypeTiers,
         f.CpTiers,
         f.NumTiers,
         f.NumDetenteur,
         f.TypeFacture,
         f.Annee,
         f.NumOrdre,
         f.Civilite,
         f.Nom,
         f.Adresse,
         f.Adresse2,
         f.CodePostal,
         f.Ville,
         f.CdOrganisme,
         f.DtCreation,
         f.UserCreation,
         f.OrigineCreation,
         f.DtMiseEnFact,
         f.CdDemandeFact,
         f.DtLimitePaiement,
         f.Annule,
         f.DtValeur,
         f.Statut,
         f.DtAnnulation,
         f.MotifAnnulation,
         f.UserAnnulation,
         f.Observations,
         f.SectCL,
         f.MoisCL,
         f.DtRealisationPrestation,
         f.CdCommande,
         f.CdComplCotisation,
         f.CdPrestation,
         f.CdLotPaiements,
         f.OrdreLotPaiements,
         p.CodePrestation,
         p.CdCategorie AS CategoriePrestation,
         p.LibPrestation,
         RF_FATYFA.LibRef AS LibTypeFacture,
         RF_FAORIG.LibRef AS LibOrigineCreation,
         RF_FASTAL.LibRef AS LibStatutLong,
         RF_FASTAC.LibRef AS LibStatutCourt,
         o.CodeComptabilite,
         o.LibelleCourt AS LibOrganismeNomCourt,
         o.LibelleLong AS LibOrganismeNomLong,
         f.NbArticles,
         f.BrutHT,
         f.BrutTVA,
         f.BrutTTC,
         f.RemiseHT,
         f.RemiseTVA,
         f.RemiseTTC,
         f.NetHT,
         f.NetTVA,
         f.NetTTC,
         f.NbPaiements,
         f.DerniereDatePaiement,
         f.TotalPaye,
         f.ResteAPayer,
         f.CdBordereauATM,
         f.CdMuseTitre,
         f.AjustementSuiteTitre,
         tit.CdComptabilite,
         tit.Exercice,
         tit.DtTitre,
         tit.NumTitre,
         tit.ResteAPayer AS ResteAPayerTitre,
         tit.TotalTTC AS TotalTtcTitre,
         tit.DtDerniereRelance,
         tit.NiveauRelance
  FROM ((((((dbo.FAC_FACTURE f
  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)
  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)
  LEFT JOIN dbo.FAC_MUSE_TITRE tit ON f.CdMuseTitre = tit.IdMuseTitre)
  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)
  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)
  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)
  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

            ' On crée la VUE V_FAC_FACTURE_COTISATION
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION
WITH SCHEMABINDING
AS
  SELECT f.IdFacture,
         f.TypeTiers,
         f.CpTiers,
         f.NumTiers,
         f.NumDetenteur,
         f.TypeFacture,
         f.Annee,
         f.NumOrdre,
         f.Civilite,
         f.Nom,
         f.Adresse,
         f.Adresse2,
         f.CodePostal,
         f.Ville,
         f.CdOrganisme,
         f.DtCreation,
         f.UserCreation,
         f.OrigineCreation,
         f.DtMiseEnFact,
         f.CdDemandeFact,
         f.DtLimitePaiement,
         f.Annule,
         f.DtValeur,
         f.Statut,
         f.DtAnnulation,
         f.MotifAnnulation,
         f.UserAnnulation,
         f.Observations,
         f.SectCL,
         f.MoisCL,
         f.DtRealisationPrestation,
         f.CdCommande,
         f.CdComplCotisation,
         f.CdPrestation,
         f.CdLotPaiements,
         f.OrdreLotPaiements,
         f.CodePrestation,
         f.CategoriePrestation,
         f.LibPrestation,
         f.LibTypeFacture,
         f.LibOrigineCreation,
         f.LibStatutLong,
         f.LibStatutCourt,
         f.CodeComptabilite,
         f.LibOrganismeNomCourt,
         f.LibOrganismeNomLong,
         f.NbArticles,
         f.BrutHT,
         f.BrutTVA,
         f.BrutTTC,
         f.RemiseHT,
         f.RemiseTVA,
         f.RemiseTTC,
         f.NetHT,
         f.NetTVA,
         f.NetTTC,
         f.NbPaiements,
         f.DerniereDatePaiement,
         f.TotalPaye,
         f.ResteAPayer,
         f.CdBordereauATM,
         f.CdMuseTitre,
         f.AjustementSuiteTitre,
         f.CdComptabilite,
         f.Exercice,
         f.DtTitre,
         f.NumTitre,
         f.TotalTtcTitre,
         f.ResteAPayerTitre,
         f.DtDerniereRelance,
         f.NiveauRelance,
         c.CdTypeCotisation,
         c.Commentaire,
         c.Categorie,
         c.AdhNotifElectronique,
         c.DtEditLivreBovin,
         c.NbBovins,
         c.NbPagesLivreBovin,
         c.NbMvtPapier,
         c.NbMvtElectronique,
         c.NbMvtIgnore,
         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal,
         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))
          WHEN 0
          THEN 0
          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))
          END) AS TauxNotifElectronique,
         c.AvecRemise,
         c.QuantiteRemise,
         c.AvecRemiseNotifElectronique,
         c.AvecPartASDA,
         c.AvecPartGDS,
         c.AvecPartFDSEA,
         c.AvecPartEDE,
         c.AvecPartCaisseSolidarite,
         c.AvecRemboursementN98,
         c.NbTotalN98,
         c.NbRemboursementN98,
         c.AvecCvoBovins,
         c.UbeVache,
         c.UbeAutreBovins,
         c.AvecForfaitBovins,
         c.AvecNbBovins,
         c.AvecForfaitOC,
         c.AvecForfaitCvoOC,
         c.AvecCvoOvins,
         c.AvecCvoCaprins,
         c.AnneeRecensementOC,
         c.OvinsLaitReproducteurs,
         c.OvinsViandeReproducteurs,
         c.CaprinsLaitReproducteurs,
         c.CaprinsViandeReproducteurs,
         c.OvinsEngraissesAnneePassee,
         c.CaprinsEngraissesAnneePassee,
         c.ModeNbBovins,
         c.AvecAboNotifElec,
         c.EstAboEstElevageBovin,
         c.EstAboEstElevageOvin,
         c.EstAboSiteNeutreBovin,
         c.EstAboSiteNeutreOvin,
         c.EstAboFTP,
         c.AvecAboCPB,
         c.AvecDocCircOC,
         c.NbDocCircOC,
         c.CdTransfertDetteAtm,
         c.AvecForfaitElevageBovin,
         c.AvecForfaitElevageBovinGDS,
         c.AvecForfaitElevageVolaille,
         c.AvecCvoVolaille,
         ISNULL(vol.NbElements, 0) AS NbElementsVolaille
  FROM dbo.V_FAC_FACTURE f
  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation
  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements
             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES
             GROUP BY CdComplCotisation) vol
  ON vol.CdComplCotisation = c.IdComplCotisation;")

            ' On modifie la procédure stockée Action_FAC_FACTURE
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.Action_FAC_FACTURE
       @MODE char(1),
       @IdFacture int OUTPUT,
       @TypeTiers int,
       @CpTiers char(2),
       @NumTiers char(8),
       @Annee char(2),
       @Civilite varchar(4),
       @Nom varchar(30),
       @Adresse varchar(30),
       @Adresse2 varchar(30),
       @CodePostal char(5),
       @Ville varchar(30),
       @CdOrganisme char(5),
       @UserCreation varchar(10),
       @OrigineCreation char(1),
       @DtMiseEnFact datetime,
       @CdDemandeFact int,
       @DtLimitePaiement datetime,
       @Annule bit,
       @DtAnnulation datetime,
       @MotifAnnulation varchar(50),
       @UserAnnulation varchar(10),
       @SectCL varchar(3),
       @CdComplCotisation int,
       @TypeFacture char(1),
       @CdCommande int,
       @CdPrestation int,
       @CdLotPaiements int,
       @OrdreLotPaiements smallint,
       @MoisCL varchar(6),
       @Observations varchar(255),
       @DtValeur datetime,
       @Statut varchar(2),
       @BrutHT decimal(8,2),
       @BrutTVA decimal(8,2),
       @BrutTTC decimal(8,2),
       @RemiseHT decimal(8,2),
       @RemiseTVA decimal(8,2),
       @RemiseTTC decimal(8,2),
       @NetHT decimal(8,2),
       @NetTVA decimal(8,2),
       @NetTTC decimal(8,2),
       @TotalPaye decimal(8,2),
       @ResteAPayer decimal(8,2),
       @NbArticles int,
       @NbPaiements int,
       @DerniereDatePaiement datetime,
       @DtRealisationPrestation datetime,
       @NumDetenteur varchar(12),
       @CdBordereauATM int,
       @CdMuseTitre int,
       @AjustementSuiteTitre decimal(5,3)
AS
BEGIN
     IF (@MODE='I')
            BEGIN

     		DECLARE @NextNum smallint;
     		SELECT @NextNum =(SELECT Max(NumOrdre)
     	        	   		  FROM dbo.FAC_FACTURE
     				   		  WHERE CdOrganisme=@CdOrganisme
               	             )
            IF (@NextNum IS NULL) SELECT @NextNum=0;

            INSERT INTO dbo.FAC_FACTURE
                   (TypeTiers,
                    CpTiers,
                    NumTiers,
                    Annee,
                    NumOrdre,
                    Civilite,
                    Nom,
                    Adresse,
                    Adresse2,
                    CodePostal,
                    Ville,
                    CdOrganisme,
                    DtCreation,
                    UserCreation,
                    OrigineCreation,
                    DtMiseEnFact,
                    CdDemandeFact,
                    DtLimitePaiement,
                    Annule,
                    DtAnnulation,
                    MotifAnnulation,
                    UserAnnulation,
                    SectCL,
                    CdComplCotisation,
                    TypeFacture,
                    CdCommande,
                    CdPrestation,
                    CdLotPaiements,
                    OrdreLotPaiements,
                    MoisCL,
                    Observations,
                    DtValeur,
                    Statut,
                    BrutHT,
                    BrutTVA,
                    BrutTTC,
                    RemiseHT,
                    RemiseTVA,
                    RemiseTTC,
                    NetHT,
                    NetTVA,
                    NetTTC,
                    TotalPaye,
                    ResteAPayer,
                    NbArticles,
                    NbPaiements,
                    DerniereDatePaiement,
                    DtRealisationPrestation,
                    NumDetenteur,
                    CdBordereauATM,
                    CdMuseTitre,
                    AjustementSuiteTitre)
            VALUES
                   (@TypeTiers,
                    @CpTiers,
                    @NumTiers,
                    @Annee,
                    @NextNum + 1,
                    @Civilite,
                    @Nom,
                    @Adresse,
                    @Adresse2,
                    @CodePostal,
                    @Ville,
                    @CdOrganisme,
                    GETDATE(),
                    @UserCreation,
                    @OrigineCreation,
                    @DtMiseEnFact,
                    @CdDemandeFact,
                    @DtLimitePaiement,
                    @Annule,
                    @DtAnnulation,
                    @MotifAnnulation,
                    @UserAnnulation,
                    @SectCL,
                    @CdComplCotisation,
                    @TypeFacture,
                    @CdCommande,
                    @CdPrestation,
                    @CdLotPaiements,
                    @OrdreLotPaiements,
                    @MoisCL,
                    @Observations,
                    @DtValeur,
                    @Statut,
                    @BrutHT,
                    @BrutTVA,
                    @BrutTTC,
                    @RemiseHT,
                    @RemiseTVA,
                    @RemiseTTC,
                    @NetHT,
                    @NetTVA,
                    @NetTTC,
                    @TotalPaye,
                    @ResteAPayer,
                    @NbArticles,
                    @NbPaiements,
                    @DerniereDatePaiement,
                    @DtRealisationPrestation,
                    @NumDetenteur,
                    @CdBordereauATM,
                    @CdMuseTitre,
                    @AjustementSuiteTitre);
            SET @IdFacture = SCOPE_IDENTITY();
            END

     IF (@MODE='U')
            UPDATE dbo.FAC_FACTURE
            SET TypeTiers=@TypeTiers,
                CpTiers=@CpTiers,
                NumTiers=@NumTiers,
                Annee=@Annee,
                Civilite=@Civilite,
                Nom=@Nom,
                Adresse=@Adresse,
                Adresse2=@Adresse2,
                CodePostal=@CodePostal,
                Ville=@Ville,
                CdOrganisme=@CdOrganisme,
                DtMiseEnFact=@DtMiseEnFact,
                CdDemandeFact=@CdDemandeFact,
                DtLimitePaiement=@DtLimitePaiement,
                Annule=@Annule,
                DtAnnulation=@DtAnnulation,
                MotifAnnulation=@MotifAnnulation,
                UserAnnulation=@UserAnnulation,
                SectCL=@SectCL,
                CdComplCotisation=@CdComplCotisation,
                TypeFacture=@TypeFacture,
                CdCommande=@CdCommande,
                CdPrestation=@CdPrestation,
                CdLotPaiements=@CdLotPaiements,
                OrdreLotPaiements=@OrdreLotPaiements,
                MoisCL=@MoisCL,
                Observations=@Observations,
                DtValeur=@DtValeur,
                Statut=@Statut,
                BrutHT=@BrutHT,
                BrutTVA=@BrutTVA,
                BrutTTC=@BrutTTC,
                RemiseHT=@RemiseHT,
                RemiseTVA=@RemiseTVA,
                RemiseTTC=@RemiseTTC,
                NetHT=@NetHT,
                NetTVA=@NetTVA,
                NetTTC=@NetTTC,
                TotalPaye=@TotalPaye,
                ResteAPayer=@ResteAPayer,
                NbArticles=@NbArticles,
                NbPaiements=@NbPaiements,
                DerniereDatePaiement=@DerniereDatePaiement,
                DtRealisationPrestation=@DtRealisationPrestation,
                NumDetenteur=@NumDetenteur,
                CdBordereauATM=@CdBordereauATM,
                CdMuseTitre=@CdMuseTitre,
                AjustementSuiteTitre=@AjustementSuiteTitre
            WHERE IdFacture=@IdFacture;

     IF (@MODE='D')
            DELETE FROM dbo.FAC_FACTURE
            WHERE IdFacture = @IdFacture;

END")

            ' On modifie la procédure stockée sp_cherche_edit_masse_cotisation
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.sp_cherche_edit_masse_cotisation
       @idEdit int,
       @CdAnnee Char(2),
       @Departement varchar(3),
       @AdhCPL bit,
       @AdhCPV bit,
       @AdhHCP bit,
       @AdhCPLV bit,
       @CdTypeCotisation int,
       @MaxTiers int,
       @TypeFacture varchar(1)
AS
BEGIN

     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;

     WITH
     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */
     AS (
         SELECT f.IdFacture,
                f.NumTiers,
                c.IdComplCotisation,
                t.CategorieCheptelBovin
         FROM dbo.FAC_FACTURE f
         INNER JOIN dbo.V_TIERS_DernierePeriode t
         ON ((f.TypeTiers = t.TypeTiers) AND (f.CpTiers = t.PaysTiers) AND (f.NumTiers = t.NumTiers))
         INNER JOIN dbo.FAC_COMPL_COTISATION c
         ON f.CdComplCotisation = c.IdComplCotisation
         WHERE (
                (c.CdTypeCotisation=@CdTypeCotisation)
                 AND
                (f.Annee=@CdAnnee)
                 AND
                (f.DtMiseEnFact Is Not Null)
                 AND
                (f.Annule=0)
                 AND
                (f.TypeFacture LIKE @TypeFacture)
                 AND
                (
                 ((f.TypeFacture='F') AND (f.NbPaiements=0)) -- Une facture doit n'avoir aucun paiement
                  OR
                 ((f.TypeFacture='P') AND (f.CdMuseTitre IS NOT NULL)) -- Un prélèvement doit avoir un n° de titre
                )
               )
        ),
     tmp_Editions /* Création de la table temporaire contenant les éditions de masse relatives à un type d'édition*/
     AS (
         SELECT *
         FROM tmp_Facture
              LEFT JOIN
                   (SELECT IdEditHisto,
                           ExtLinkID
                    FROM dbo.FAC_EDI_HISTO
                    WHERE ((TypeEdition=1)
                          AND
                          (CdEdition=@idEDit)
                          AND
                          (ExtLinkType=1)
                          AND
                          (CdAnnee = @CdAnnee))
                   ) AS edit
         ON tmp_Facture.IdFacture = edit.ExtLinkID
         WHERE edit.IdEditHisto Is Null
        ),
     tmp_FiltreCategorie /* Filtrage des catégories */
     AS (
         SELECT *
         FROM tmp_Editions
         WHERE (
                ((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))
                OR
                ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))
                OR
                (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))
                OR
                ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1))
               )
               AND (NumTiers LIKE @Departement)
        )

     /* Renvoi des données */
     SELECT TOP (@MaxTiers)
            c.*
     FROM tmp_FiltreCategorie
     INNER JOIN dbo.FAC_COMPL_COTISATION c
     ON c.IdComplCotisation = tmp_FiltreCategorie.IdComplCotisation
     ORDER BY CpTiers, NumTiers;

END")

            ' On modifie la procédure stockée sp_getcol_FAC_FACTURE_TitreEmis
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_TitreEmis
       @Exercice varchar(4),
       @CdOrganisme varchar(5),
       @TestPaye bit,
       @EstPaye bit
AS
BEGIN

     WITH
     tmpListeTitres /* Recherche des factures non annulées avec titre selon les critères définis */
     AS (
         SELECT f.IdFacture,
                f.Statut,
                f.ResteAPayer,
                f.NumTitre
         FROM dbo.V_FAC_FACTURE f
         WHERE (
                (f.Exercice like @Exercice)
                AND
                (f.Annule=0)
                AND
                (f.CdOrganisme like @CdOrganisme)
               )
        ),
     tmpFiltrePaye /* Recherche des factures si filtre sur paiement */
     AS (
         SELECT *
         FROM tmpListeTitres
         WHERE (
                (@TestPaye=1)
                AND
                (
                 ((@EstPaye=1) AND ((tmpListeTitres.ResteAPayer=0) OR (tmpListeTitres.Statut='PA')))
                 OR
                 ((@EstPaye=0) AND (tmpListeTitres.ResteAPayer>0) AND (tmpListeTitres.Statut<>'PA'))
                )
               )
               OR
               (@TestPaye=0)
        )

     /* Renvoi des résultats selon les critères */
     SELECT fa.*
     FROM dbo.FAC_FACTURE fa
     INNER JOIN tmpFiltrePaye
     ON (tmpFiltrePaye.IdFacture = fa.IdFacture)
     ORDER BY tmpFiltrePaye.NumTitre ASC;

END")

            ' On modifie la procédure stockée sp_getcol_FAC_FACTURE_TitreEmis_All
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_TitreEmis_All
       @CdComptabilite varchar(3),
       @TestPaye bit,
       @EstPaye bit
AS
BEGIN

   SELECT f.*
   FROM dbo.FAC_FACTURE f
   INNER JOIN dbo.FAC_MUSE_TITRE tit ON f.CdMuseTitre=tit.IdMuseTitre
   WHERE f.Annule=0
     AND tit.CdComptabilite=@CdComptabilite
     AND (((@TestPaye=1)
           AND
           (
            ((@EstPaye=1) AND ((f.ResteAPayer=0) OR (f.Statut='PA')))
              OR
            ((@EstPaye=0) AND (f.ResteAPayer>0) AND (f.Statut<>'PA'))
           )
          ) OR (@TestPaye=0))
   ORDER BY tit.Exercice, tit.NumTitre;

END")

            ' On modifie la procédure sp_getcol_FAC_FACTURE_BordereauATM
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_BordereauATM
       @CdBordereauATM int
AS
BEGIN
     SELECT f.*
     FROM dbo.FAC_FACTURE f
     INNER JOIN dbo.FAC_MUSE_TITRE tit ON f.CdMuseTitre=tit.IdMuseTitre
     WHERE (f.CdBordereauATM=@CdBordereauATM) ORDER BY tit.Exercice ASC, tit.NumTitre ASC
END")

            ' On modifie la procédure sp_getcol_FAC_FACTURE_AFacturerPrestationAnnee
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_AFacturerPrestationAnnee
       @IdPrestation int,
       @Annee char(2),
       @TypeFacture varchar(1)
AS
BEGIN

  SELECT f.*
  FROM dbo.FAC_FACTURE f
  INNER JOIN dbo.V_FAC_A_FACTURER vf
        ON f.IdFacture = vf.IdFacture
  WHERE ((vf.IdPrestation=@IdPrestation)
     AND (vf.Annee=@Annee)
     AND (vf.TypeFacture=@TypeFacture));

END")

            ' On modifie la procédure stockée sp_getcol_FAC_FACTURE_DisponibleATM
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_DisponibleATM
       @CdOrganisme char(5),
       @Exercice varchar(4),
       @TypeSpecial varchar(6),
       @FilterCdDemFact int /* Le filtre est actif si la valeur est supérieure à 0 */
AS
BEGIN

     SELECT fa.*
     FROM (SELECT f.IdFacture, f.Exercice, f.NumTitre
           FROM (((dbo.V_FAC_FACTURE f
           INNER JOIN dbo.FAC_ARTICLE a ON f.IdFacture = a.CdFacture)
           INNER JOIN dbo.FAC_TARIF_ARTICLE t ON a.CdTarifArticle = t.IdTarifArticle)
           INNER JOIN dbo.FAC_REFERENCE_ARTICLES r ON (t.CdReference = r.IdReference) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdCategorie = r.CdCategorie))
           WHERE ((r.TypeSpecial LIKE @TypeSpecial) AND (f.NumTitre IS NOT NULL) AND (f.ResteAPayer=0) AND (f.CdBordereauATM IS NULL) AND (f.Annule=0))
           GROUP BY f.IdFacture, f.Exercice, f.NumTitre) AS FactDispo
     INNER JOIN dbo.FAC_FACTURE fa ON FactDispo.IdFacture = fa.IdFacture
     LEFT JOIN dbo.V_FAC_PAIEMENT_BORDEREAU pa ON pa.CdFacture = fa.IdFacture AND pa.CdBordereauATM IS NOT NULL
     WHERE ((FactDispo.Exercice=@Exercice)
        AND (fa.CdOrganisme=@CdOrganisme)
        AND (pa.CdBordereauATM IS NULL)
        AND ((@FilterCdDemFact<=0) OR ((@FilterCdDemFact>0) AND (fa.CdDemandeFact=@FilterCdDemFact))))
     ORDER BY FactDispo.NumTitre;

END")

            ' On modifie la procédure stockée sp_getcol_V_FAC_BILAN_CVO_Facture_BordereauATM
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_BordereauATM
       @CdBordereauATM int
AS
BEGIN

     SELECT bil.*
     FROM dbo.V_FAC_FACTURE fa
     INNER JOIN dbo.V_FAC_BILAN_CVO_Facture bil
     ON fa.IdFacture = bil.CdFacture
     WHERE (CdBordereauATM=@CdBordereauATM)
     ORDER BY fa.Exercice ASC, fa.NumTitre ASC

END")

            ' On modifie la procédure stockée sp_getcol_FAC_BORDEREAU_TitresCompletes
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_TitresCompletes
       @CdComptabilite char(3),
       @AnneeCompta char(2),
       @AvecNumFactRenseigne bit
AS
BEGIN

     IF (@AvecNumFactRenseigne IS NULL) SET @AvecNumFactRenseigne=0;

     SELECT b.*, nuFact.NbOK
     FROM dbo.FAC_BORDEREAU b
     INNER JOIN dbo.REF_ORGANISME org ON b.CdOrganisme=org.IdOrganisme
     INNER JOIN (SELECT p.CdBordereau, COUNT(f.IdFacture) AS NbOK
     			 FROM dbo.FAC_PAIEMENT p
	 			 INNER JOIN dbo.FAC_FACTURE f ON p.CdFacture=f.IdFacture
     			 INNER JOIN dbo.FAC_MUSE_TITRE tit ON ((tit.IdMuseTitre=f.CdMuseTitre) AND (tit.NUFACT IS NOT NULL) AND (p.CdBordereau IS NOT NULL))
     			 GROUP BY p.CdBordereau) nuFact
     ON ((nuFact.CdBordereau=b.IdBordereau) AND
         (((b.NbTitresRenseignes=nuFact.NbOK) AND (@AvecNumFactRenseigne=1)) OR (@AvecNumFactRenseigne=0)))
     WHERE ((org.CodeComptabilite=@CdComptabilite) AND (b.AnneeCompta=@AnneeCompta) AND (b.TitresCompletes=1))
     ORDER BY b.NumOrdre DESC;

END")

        End Sub

        ''' <summary>
        ''' Adds reference rows to REF_DIVERS and replaces the 'PR' status labels. The inserts have
        ''' no existence test, so they expect none of these CodeRef and ValRef pairs to be present
        ''' yet. The exception is 'PR' under the FASTA lists, which the DELETE clears first. The
        ''' LIKE 'FASTA%' pattern covers both FASTAC and FASTAL in one statement.
        ''' </summary>
        Private Sub MajTableReference()

            ' These NIRECO values fit the varchar(2) NiveauRelance columns of titles and restes.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('NIRECO','1','Relance',1);")
            ' Ordre matches the numeric ValRef, so sorting by either gives levels 1, 2 and 3 in
            ' the same sequence.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('NIRECO','2','Lettre recommandée',2);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('NIRECO','3','Mise en demeure',3);")

            ' The months use two-digit codes '01' to '12' with Ordre 1 to 12. Digits sort before
            ' letters, so ordering the 19 MOISCL rows by ValRef as text gives the same sequence as
            ' ordering by Ordre.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','01','Janvier',1);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','02','Février',2);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','03','Mars',3);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','04','Avril',4);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','05','Mai',5);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','06','Juin',6);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','07','Juillet',7);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','08','Août',8);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','09','Septembre',9);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','10','Octobre',10);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','11','Novembre',11);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','12','Décembre',12);")

            ' An Ordre of 20 to 26 sorts the bimonthly B values after the twelve months.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','B0','Hors période - Contrôle non officiel',20);")
            ' B1 to B6 each cover two consecutive months, and their Ordre of 21 to 26 follows the
            ' digit in the code.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','B1','Janvier-Février',21);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','B2','Mars-Avril',22);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','B3','Mai-Juin',23);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','B4','Juillet-Août',24);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','B5','Septembre-Octobre',25);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MOISCL','B6','Novembre-Décembre',26);")

            ' Both the FASTAC and FASTAL 'PR' rows are removed, so the reinserted 'PR' rows below
            ' do not duplicate them. V_FAC_FACTURE inner-joins FASTAC and FASTAL on Statut, so a
            ' status missing from either list drops its invoices from the view. PX, CX and PR are
            ' therefore added to both lists.
            Enqueue("DELETE FROM dbo.REF_DIVERS WHERE ((CodeRef like 'FASTA%') AND (ValRef='PR'));")
            ' Each new status gets a short label under FASTAC and a long one under FASTAL with the
            ' same ValRef. These are the two lookups that fill LibStatutCourt and LibStatutLong in
            ' V_FAC_FACTURE.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','PX','Prél. rej. et relancé');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','PX','Prélèvement rejeté et relancé');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','CX','Chèq. rej. et relancé');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','CX','Chèque rejeté et relancé');")
            ' 'PR' comes back here with its new labels. If the old FASTAC row were still present,
            ' V_FAC_FACTURE would join each 'PR' invoice to two FASTAC rows and list it twice.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','PR','Prél. relancé');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','PR','Prélèvement relancé');")

        End Sub

        ''' <summary>
        ''' Creates the unpaid-invoice follow-up tables. FAC_IMP_SUIVI comes first because the
        ''' detail and page tables reference it. With NO ACTION keys, details and pages must be
        ''' deleted before their suivi. Pages are unique per suivi and NumPage, and as a tinyint
        ''' NumPage allows 0 to 255.
        ''' </summary>
        Private Sub CreateSuiviTables()

            ' The foreign key to REF_ORGANISME is declared inside CREATE TABLE, so REF_ORGANISME
            ' must already exist when this runs. MontantTotal is decimal(8, 2), at most 999999.99,
            ' the same range as the @NetTTC parameter of Action_FAC_FACTURE. The three tiers
            ' columns and UserCreation are required.
            EnqueueWithInfo(
            "CREATE TABLE [dbo].[FAC_IMP_SUIVI] (
  [IdSuiviImpaye] int IDENTITY(1, 1) NOT NULL,
  [CdOrganisme] char(5) COLLATE French_CI_AS NOT NULL,
  [TypeTiers] int NOT NULL,
  [PaysTiers] char(2) COLLATE French_CI_AS NOT NULL,
  [NumTiers] varchar(8) COLLATE French_CI_AS NOT NULL,
  [DtCreation] datetime NOT NULL,
  [NbFactures] int NOT NULL,
  [MontantTotal] decimal(8, 2) NOT NULL,
  [UserCreation] varchar(50) COLLATE French_CI_AS NOT NULL,
  [DepartementCL] varchar(2) COLLATE French_CI_AS NULL,
  [SecteurCL] varchar(3) COLLATE French_CI_AS NULL,
  [DtReponse] datetime NULL,
  [UserReponse] varchar(50) COLLATE French_CI_AS NULL,
  [TypeReponse] varchar(4) COLLATE French_CI_AS NULL,
  [DtPaiementPrevu] datetime NULL,
  [Observations] varchar(250) COLLATE French_CI_AS NULL,
  CONSTRAINT [FAC_IMP_SUIVI_pk] PRIMARY KEY CLUSTERED ([IdSuiviImpaye]),
  CONSTRAINT [FAC_IMP_SUIVI_fk] FOREIGN KEY ([CdOrganisme])
  REFERENCES [dbo].[REF_ORGANISME] ([IdOrganisme])
  ON UPDATE NO ACTION
  ON DELETE NO ACTION
)
ON [PRIMARY]")

            ' Serves lookups of follow-ups for one tiers by all three columns. TypeTiers leads the
            ' index, so a search on NumTiers alone cannot seek through it.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_IMP_SUIVI_idx] ON [dbo].[FAC_IMP_SUIVI]
  ([TypeTiers], [PaysTiers], [NumTiers])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' Serves searches and sorts of follow-ups by creation date.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_IMP_SUIVI_idx2] ON [dbo].[FAC_IMP_SUIVI]
  ([DtCreation])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' DtReponse is nullable, and rows without it are indexed under NULL, so both a date
            ' range and an IS NULL test can use this index.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_IMP_SUIVI_idx3] ON [dbo].[FAC_IMP_SUIVI]
  ([DtReponse])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' Lets the check behind FAC_IMP_SUIVI_fk find follow-ups by organisme, without
            ' scanning the table, when a REF_ORGANISME row is deleted or re-keyed.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_IMP_SUIVI_idx4] ON [dbo].[FAC_IMP_SUIVI]
  ([CdOrganisme])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' Each detail row ties one follow-up to one invoice through CdFacture. DtTitre and
            ' NumTitre here are plain columns with no key to FAC_MUSE_TITRE, so whatever writes a
            ' detail row must supply them itself.
            EnqueueWithInfo(
            "CREATE TABLE [dbo].[FAC_IMP_SUIVI_DETAIL] (
  [IdSuiviDetail] int IDENTITY(1, 1) NOT NULL,
  [CdSuivi] int NOT NULL,
  [CdFacture] int NOT NULL,
  [DtTitre] datetime NULL,
  [NumTitre] int NULL,
  [DtDernRelance] datetime NULL,
  [LibelleDernRelance] varchar(30) COLLATE French_CI_AS NULL,
  [DtReponse] datetime NULL,
  [TypeReponse] varchar(4) COLLATE French_CI_AS NULL,
  [DtPaiementPrevu] datetime NULL,
  CONSTRAINT [FAC_IMP_SUIVI_DETAIL_pk] PRIMARY KEY CLUSTERED ([IdSuiviDetail]),
  CONSTRAINT [FAC_IMP_SUIVI_DETAIL_fk] FOREIGN KEY ([CdSuivi])
  REFERENCES [dbo].[FAC_IMP_SUIVI] ([IdSuiviImpaye])
  ON UPDATE NO ACTION
  ON DELETE NO ACTION
)
ON [PRIMARY]")

            ' Serves the FAC_IMP_SUIVI_DETAIL_fk check when a follow-up is deleted, as well as
            ' listing the details of one follow-up.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_IMP_SUIVI_DETAIL_idx] ON [dbo].[FAC_IMP_SUIVI_DETAIL]
  ([CdSuivi])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' Serves finding the follow-up details that mention a given invoice.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_IMP_SUIVI_DETAIL_idx2] ON [dbo].[FAC_IMP_SUIVI_DETAIL]
  ([CdFacture])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' Same role as FAC_IMP_SUIVI_idx3, on the detail rows.
            EnqueueWithInfo(
            "CREATE NONCLUSTERED INDEX [FAC_IMP_SUIVI_DETAIL_idx3] ON [dbo].[FAC_IMP_SUIVI_DETAIL]
  ([DtReponse])
WITH (
  PAD_INDEX = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' Data is varbinary(max), which holds up to 2 GB per page, and Taille is a bigint.
            ' TypeMime is required on every page.
            EnqueueWithInfo(
            "CREATE TABLE [dbo].[FAC_IMP_SUIVI_PAGES] (
  [IdSuiviPage] int IDENTITY(1, 1) NOT NULL,
  [CdSuivi] int NOT NULL,
  [NumPage] tinyint NOT NULL,
  [Taille] bigint NOT NULL,
  [TypeMime] varchar(30) COLLATE French_CI_AS NOT NULL,
  [Data] varbinary(max) NOT NULL,
  CONSTRAINT [FAC_IMP_SUIVI_PAGES_pk] PRIMARY KEY CLUSTERED ([IdSuiviPage]),
  CONSTRAINT [FAC_IMP_SUIVI_PAGES_fk] FOREIGN KEY ([CdSuivi])
  REFERENCES [dbo].[FAC_IMP_SUIVI] ([IdSuiviImpaye])
  ON UPDATE NO ACTION
  ON DELETE NO ACTION
)
ON [PRIMARY]")

            ' With IGNORE_DUP_KEY OFF, an insert that repeats a (CdSuivi, NumPage) pair fails the
            ' whole statement instead of skipping that row. For example, a second page 1 for
            ' follow-up 7 is rejected. CdSuivi leads the index, so it also serves the
            ' FAC_IMP_SUIVI_PAGES_fk check.
            EnqueueWithInfo(
            "CREATE UNIQUE NONCLUSTERED INDEX [FAC_IMP_SUIVI_PAGES_uq] ON [dbo].[FAC_IMP_SUIVI_PAGES]
  ([CdSuivi], [NumPage])
WITH (
  PAD_INDEX = OFF,
  IGNORE_DUP_KEY = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

        End Sub

        Private Sub CreateOtherSP()

            ' On crée la procédure stockée sp_cherche_tiers_avec_impaye
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_cherche_tiers_avec_impaye
       @CdOrganisme varchar(5), -- Organisme pour filtrage
       @DtLimite datetime, -- Date en-dessous de laquelle la facture est considérée impayée
       @AdhCPL bit,
       @AdhCPV bit,
       @AdhHCP bit,
       @AdhCPLV bit
AS
BEGIN

     WITH
     tmp_Impayes /* Table avec les factures hors délai par organisme et par tiers */
     AS (
         SELECT fa.CdOrganisme,
         fa.TypeTiers, fa.CpTiers, fa.NumTiers,
         COUNT(fa.IdFacture) AS NbFactures,
         SUM(fa.ResteAPayer) AS TotalAPayer
		 FROM dbo.V_FAC_FACTURE fa
		 WHERE ((fa.CdOrganisme LIKE @CdOrganisme) AND (fa.Annule=0) AND (fa.ResteAPayer>0) AND (fa.DtMiseEnFact<@DtLimite))
		 GROUP BY fa.CdOrganisme, fa.TypeTiers, fa.CpTiers, fa.NumTiers
        ),
     tmp_FiltreCategorie /* Filtrage des catégories */
     AS (
         SELECT ti.*
         FROM tmp_Impayes imp
         INNER JOIN dbo.V_TIERS_DernierePeriode ti
         ON ((imp.TypeTiers=ti.TypeTiers) AND (imp.CpTiers=ti.PaysTiers) AND (imp.NumTiers=ti.NumTiers))
         WHERE (((ti.CategorieCheptelBovin='CPL') AND (@AdhCPL=1))
               OR
               ((ti.CategorieCheptelBovin='CPV') AND (@AdhCPV=1))
               OR
               (((ti.CategorieCheptelBovin='HCP') OR (ti.CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))
               OR
               ((ti.CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))
        )

     /* Renvoi des données */
     SELECT DISTINCT *
     FROM tmp_FiltreCategorie
     ORDER BY TypeTiers, PaysTiers, NumTiers;

END")

        End Sub

#End Region

    End Class
End Namespace
