' Queues the next round of SQL Server schema changes. ENGDEM and ENGDEM_HISTO lose their primary
' keys and gain five indexes each. CL_UL.CodTypAdh becomes varchar(4), and the schema-bound view
' V_ELEVEURS_CL_ACTIFS and the CL_UL insert procedure are redefined. The statements run in queue
' order: the view and the index that reference CodTypAdh are removed before the ALTER COLUMN and
' rebuilt after it. The procedure declares @CodTypAdh as varchar(4) to match. It turns NULL
' AdhCIA, CodCLEF, NePasFacturer, Dagents and Balman into 0, and fills Departement and Cheptel
' from the first 2 and 8 characters of @UL.
Namespace Lordaren.Belterex.Data.Updates

    Friend NotInheritable Class Version0101To0102Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            ' Uses the same worker and checker arrangement as the preceding updater, here with the
            ' numbers 101 and 102.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 101, 102)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' The ENGDEM primary key is dropped and not recreated. The five indexes that follow
            ' are built on Mal, on the CpCheptel and Cheptel pair, on Dem, and on each of the two
            ' date columns.
            MyBase.EnqueueDropPrimaryKey("belterex.ENGDEM", "ENGDEM_pk", True)
            MyBase.EnqueueCreateIndex("belterex.ENGDEM", "ENGDEM_idx3", "Mal", "INDEX")
            MyBase.EnqueueCreateIndex("belterex.ENGDEM", "ENGDEM_idx4", "CpCheptel, Cheptel", "INDEX")
            MyBase.EnqueueCreateIndex("belterex.ENGDEM", "ENGDEM_idx5", "Dem", "INDEX")
            MyBase.EnqueueCreateIndex("belterex.ENGDEM", "ENGDEM_idx6", "TDDate", "INDEX")
            MyBase.EnqueueCreateIndex("belterex.ENGDEM", "ENGDEM_idx7", "TDDebut", "INDEX")

            ' ENGDEM_HISTO receives the identical set of changes under its own index names, so
            ' both tables end with matching index layouts.
            MyBase.EnqueueDropPrimaryKey("belterex.ENGDEM_HISTO", "ENGDEM_HISTO_pk", True)
            MyBase.EnqueueCreateIndex("belterex.ENGDEM_HISTO", "ENGDEM_HISTO_idx3", "Mal", "INDEX")
            MyBase.EnqueueCreateIndex("belterex.ENGDEM_HISTO", "ENGDEM_HISTO_idx4", "CpCheptel, Cheptel", "INDEX")
            MyBase.EnqueueCreateIndex("belterex.ENGDEM_HISTO", "ENGDEM_HISTO_idx5", "Dem", "INDEX")
            MyBase.EnqueueCreateIndex("belterex.ENGDEM_HISTO", "ENGDEM_HISTO_idx6", "TDDate", "INDEX")
            MyBase.EnqueueCreateIndex("belterex.ENGDEM_HISTO", "ENGDEM_HISTO_idx7", "TDDebut", "INDEX")

            ' SQL Server refuses to alter a column that a schema-bound view or an index depends
            ' on. The view and CL_UL_idx must therefore be dropped before the ALTER COLUMN;
            ' reversing this order makes the ALTER fail.
            MyBase.EnqueueDropView("belterex.V_ELEVEURS_CL_ACTIFS", True)
            MyBase.EnqueueDropIndex("belterex.CL_UL", "CL_UL_idx", True)
            ' Any existing CodTypAdh value longer than 4 characters would make this statement fail
            ' with a truncation error.
            MyBase.EnqueueWithInfo("ALTER TABLE belterex.CL_UL ALTER COLUMN CodTypAdh varchar(4)")
            ' The index is rebuilt on the changed column under its old name, which is free again
            ' after the drop above.
            MyBase.EnqueueCreateIndex("belterex.CL_UL", "CL_UL_idx", "CodTypAdh", "INDEX")


            ' Recreated only after the column change. SCHEMABINDING requires the two-part object
            ' names used here, and it is what blocks later changes to the columns the view
            ' references. CodeInseeReel takes POLE when it is present, else the commune's
            ' CodeInsee, so a commune whose POLE is '35238' reports that code. Inner joins drop
            ' units lacking an ADR, DET, CHS or INSEE commune row. Left joins keep units with no
            ' agent or reflet row, leaving SectCL, NomControleur, DaCtle and NbVp NULL. Only units
            ' whose TDaCes is NULL are returned.
            MyBase.EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_CL_ACTIFS
WITH SCHEMABINDING
AS
  SELECT ad.Departement,
  		 CASE WHEN (co.POLE IS NULL) then
              co.CodeInsee
         ELSE
              co.POLE
         END  AS CodeInseeReel,
  	     ad.CpCheptel,
         ad.Cheptel,
         ad.Civil,
         ad.Nom,
         ad.Adresse,
         ad.Adresse2,
         ad.CPostal,
         ad.Commune,
         ad.Tel1,
         ad.Tel2,
         d.Courriel,
         u.UL,
         u.TDaCrea,
         u.NatureContrat,
         u.CodRespMesur,
         u.CodNbTraiObSer,
         u.NbPass,
         u.CodPreRobTrai,
         u.TDaValRobot,
         u.CodCLEF,
         u.TDaValCLEF,
         u.CodTypAdh,
         u.LibTypAdh,
         u.BorInf,
         u.BorSup,
         u.TypInstal,
         u.LibTypInstal,
         u.NbPostTrai,
         u.HeuTraiMat,
         u.HeuTraiSoi,
         u.CodLaiterie,
         u.LibLaite,
         u.GrouAli,
         u.LibGrou,
         u.GrouPro,
         u.ZoneCL,
         u.LibZone,
         u.Region,
         u.LibRegion,
         u.LeucoFax1,
         u.LeucoFax2,
         u.LeucoMail1,
         u.LeucoMail2,
         u.LeucoSMS1,
         u.LeucoSMS2,
         u.Balman,
         u.Dagents,
         u.DoubleEch,
         u.EditionFIVL,
         ag.SectCL,
         LTRIM(ag.Civ + ' ' + ag.Nom) AS NomControleur,
         drfl.DaCtle,
         drfl.NbVp
  FROM belterex.CL_UL u
  INNER JOIN belterex.ADR ad ON u.Cheptel = ad.Cheptel
  INNER JOIN belterex.DET d ON u.Cheptel = d.Cheptel
  INNER JOIN belterex.CHS ch ON u.Cheptel = ch.Cheptel
  INNER JOIN ref.INSEE_COMMUNE co ON ch.CodeINSEE = co.CodeInsee
  LEFT JOIN belterex.CL_AGTS ag ON u.SectCL = ag.SectCL
  LEFT JOIN belterex.V_CL_DERNIER_REFLET drfl ON u.UL = drfl.UL
  WHERE u.TDaCes IS NULL;")

            'sp_SPTBCH_V_CL_UL
            MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_UL
      @AdhCIA varchar(1),
      @AdhCL varchar(1),
      @AdhFil varchar(1),
      @AdhGDS varchar(1),
      @BorInf int,
      @BorSup int,
      @CodCLEF varchar(1),
      @CodLaiterie varchar(2),
      @CodNbTraiObSer char(1),
      @CodPreRobTrai char(1),
      @CodRespMesur char(1),
      @CodTypAdh varchar(4),
      @DoubleEch bit,
      @GrouAli varchar(2),
      @GrouPro varchar(2),
      @HeuTraiMat varchar(4),
      @HeuTraiSoi varchar(4),
      @LibGrou varchar(35),
      @LibLaite varchar(35),
      @LibTypAdh varchar(35),
      @LibTypInstal varchar(35),
      @LibZone varchar(35),
      @NatureContrat varchar(1),
      @NbPass int,
      @NbPostTrai int,
      @SectCL varchar(3),
      @TDaCes varchar(10),
      @TDaCrea varchar(10),
      @TDaValCLEF varchar(10),
      @TypInstal varchar(2),
      @UL varchar(13),
      @ZoneCL varchar(2),
      @Region varchar(3),
      @LibRegion varchar(35),
      @EditionFIVL varchar(1),
      @LeucoFax1 varchar(20),
      @LeucoFax2 varchar(20),
      @LeucoMail1 varchar(100),
      @LeucoMail2 varchar(100),
      @LeucoSMS1 varchar(45),
      @LeucoSMS2 varchar(45),
      @TDaValRobot varchar(10),
      @NePasFacturer int,
      @NumClient varchar(15),
      @Dagents int,
      @Balman varchar(1)
AS
BEGIN

     IF (@AdhCIA IS NULL) SET @AdhCIA=0;
     IF (@CodCLEF IS NULL) SET @CodCLEF=0;
     IF (@NePasFacturer IS NULL) SET @NePasFacturer=0;
     IF (@Dagents IS NULL) SET @Dagents=0;
     IF (@Balman IS NULL) SET @Balman=0;

     INSERT INTO belterex.CL_UL
           (AdhCIA,
            AdhCL,
            AdhFil,
            AdhGDS,
            BorInf,
            BorSup,
            CodCLEF,
            CodLaiterie,
            CodNbTraiObSer,
            CodPreRobTrai,
            CodRespMesur,
            CodTypAdh,
            DoubleEch,
            GrouAli,
            GrouPro,
            HeuTraiMat,
            HeuTraiSoi,
            LibGrou,
            LibLaite,
            LibTypAdh,
            LibTypInstal,
            LibZone,
            NatureContrat,
            NbPass,
            NbPostTrai,
            SectCL ,
            TDaCes,
            TDaCrea,
            TDaValCLEF,
            TypInstal,
            UL,
            ZoneCL,
            Departement,
            Cheptel,
            Region,
            LibRegion,
            EditionFIVL,
            LeucoFax1,
            LeucoFax2,
            LeucoMail1,
            LeucoMail2,
            LeucoSMS1,
            LeucoSMS2,
            TDaValRobot,
            NePasFacturer,
            NumClient,
            Dagents,
            Balman)
     VALUES
           (@AdhCIA,
            @AdhCL,
            @AdhFil,
            @AdhGDS,
            @BorInf,
            @BorSup,
            @CodCLEF,
            @CodLaiterie,
            @CodNbTraiObSer,
            @CodPreRobTrai,
            @CodRespMesur,
            @CodTypAdh,
            @DoubleEch,
            @GrouAli,
            @GrouPro,
            @HeuTraiMat,
            @HeuTraiSoi,
            @LibGrou,
            @LibLaite,
            @LibTypAdh,
            @LibTypInstal,
            @LibZone,
            @NatureContrat,
            @NbPass,
            @NbPostTrai,
            @SectCL ,
            CONVERT(datetime, @TDaCes, 102),
            CONVERT(datetime, @TDaCrea, 102),
            CONVERT(datetime, @TDaValCLEF, 102),
            @TypInstal,
            @UL,
            @ZoneCL,
            LEFT(@UL, 2),
            LEFT(@UL, 8),
            @Region,
            @LibRegion,
            @EditionFIVL,
            @LeucoFax1,
            @LeucoFax2,
            @LeucoMail1,
            @LeucoMail2,
            @LeucoSMS1,
            @LeucoSMS2,
            CONVERT(datetime, @TDaValRobot, 102),
            @NePasFacturer,
            @NumClient,
            @Dagents,
            @Balman)

END")

        End Sub

    End Class

End Namespace
