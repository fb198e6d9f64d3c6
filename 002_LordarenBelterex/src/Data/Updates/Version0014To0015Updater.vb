Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' Schema update from version 14 to 15: DoubleEch flag on CL_UL, Departement column and index on
  ''' ULTYCO, and TMP_ULTYCO moved to schema tmp.
  ''' </summary>
  Friend NotInheritable Class Version0014To0015Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' This mirrors Version0011To0012Updater: BaseSqlServerUpdater gets a worker from
    ''' BelterexDataWorker.NewInstance, a new BelterexDataChecker and the version pair 14 and 15.
    ''' </summary>
    Public Sub New()
      ' 14 and 15 are the source and target versions named by the class.
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 14, 15)
    End Sub

    Protected Overrides Sub FillSqlCommands()
      ' Ajout du champ DoubleEch sur la table des UL
      Enqueue("ALTER TABLE belterex.CL_UL ADD DoubleEch bit NULL;")
      ' Existing rows get 0 before the column becomes NOT NULL. The column is added as nullable
      ' because SQL Server cannot add a NOT NULL column without a default to a table that has
      ' rows. The next ALTER fails if any NULL is left.
      Enqueue("UPDATE belterex.CL_UL SET DoubleEch=0;")
      ' From here on every insert into CL_UL must give DoubleEch. sp_SPTBCH_V_CL_UL passes
      ' @DoubleEch straight through, so calling it with NULL makes the insert fail.
      Enqueue("ALTER TABLE belterex.CL_UL ALTER COLUMN DoubleEch bit NOT NULL;")
      ' Modifie la procédure de création des UL
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_UL" & Environment.NewLine &
                      "      @AdhCIA varchar(1)," & Environment.NewLine &
                      "      @AdhCL varchar(1)," & Environment.NewLine &
                      "      @AdhFil varchar(1)," & Environment.NewLine &
                      "      @AdhGDS varchar(1)," & Environment.NewLine &
                      "      @AdhUPRA1 varchar(2)," & Environment.NewLine &
                      "      @AdhUPRA2 varchar(2)," & Environment.NewLine &
                      "      @BorInf int," & Environment.NewLine &
                      "      @BorSup int," & Environment.NewLine &
                      "      @CodCLEF varchar(1)," & Environment.NewLine &
                      "      @CodLaiterie varchar(2)," & Environment.NewLine &
                      "      @CodNbTraiObSer char(1)," & Environment.NewLine &
                      "      @CodPreRobTrai char(1)," & Environment.NewLine &
                      "      @CodRespMesur char(1)," & Environment.NewLine &
                      "      @CodTypAdh varchar(1)," & Environment.NewLine &
                      "      @DoubleEch bit," & Environment.NewLine &
                      "      @Fax1 varchar(20)," & Environment.NewLine &
                      "      @Fax2 varchar(20)," & Environment.NewLine &
                      "      @GrouAli varchar(2)," & Environment.NewLine &
                      "      @GrouPro varchar(2)," & Environment.NewLine &
                      "      @HeuTraiMat varchar(4)," & Environment.NewLine &
                      "      @HeuTraiSoi varchar(4)," & Environment.NewLine &
                      "      @LibGrou varchar(35)," & Environment.NewLine &
                      "      @LibLaite varchar(35)," & Environment.NewLine &
                      "      @LibTypAdh varchar(35)," & Environment.NewLine &
                      "      @LibTypInstal varchar(35)," & Environment.NewLine &
                      "      @LibZone varchar(35)," & Environment.NewLine &
                      "      @NatureContrat varchar(1)," & Environment.NewLine &
                      "      @NbPass int," & Environment.NewLine &
                      "      @NbPostTrai int," & Environment.NewLine &
                      "      @SectCL varchar(3)," & Environment.NewLine &
                      "      @TDaCes varchar(10)," & Environment.NewLine &
                      "      @TDaCrea varchar(10)," & Environment.NewLine &
                      "      @TDaValCLEF varchar(10)," & Environment.NewLine &
                      "      @TypInstal varchar(2)," & Environment.NewLine &
                      "      @UL varchar(13)," & Environment.NewLine &
                      "      @ZoneCL varchar(2)," & Environment.NewLine &
                      "      @Departement varchar(2)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "     INSERT INTO belterex.CL_UL" & Environment.NewLine &
                      "           (AdhCIA," & Environment.NewLine &
                      "            AdhCL," & Environment.NewLine &
                      "            AdhFil," & Environment.NewLine &
                      "            AdhGDS," & Environment.NewLine &
                      "            AdhUPRA1," & Environment.NewLine &
                      "            AdhUPRA2," & Environment.NewLine &
                      "            BorInf," & Environment.NewLine &
                      "            BorSup," & Environment.NewLine &
                      "            CodCLEF," & Environment.NewLine &
                      "            CodLaiterie," & Environment.NewLine &
                      "            CodNbTraiObSer," & Environment.NewLine &
                      "            CodPreRobTrai," & Environment.NewLine &
                      "            CodRespMesur," & Environment.NewLine &
                      "            CodTypAdh," & Environment.NewLine &
                      "            DoubleEch," & Environment.NewLine &
                      "            Fax1," & Environment.NewLine &
                      "            Fax2," & Environment.NewLine &
                      "            GrouAli," & Environment.NewLine &
                      "            GrouPro," & Environment.NewLine &
                      "            HeuTraiMat," & Environment.NewLine &
                      "            HeuTraiSoi," & Environment.NewLine &
                      "            LibGrou," & Environment.NewLine &
                      "            LibLaite," & Environment.NewLine &
                      "            LibTypAdh," & Environment.NewLine &
                      "            LibTypInstal," & Environment.NewLine &
                      "            LibZone," & Environment.NewLine &
                      "            NatureContrat," & Environment.NewLine &
                      "            NbPass," & Environment.NewLine &
                      "            NbPostTrai," & Environment.NewLine &
                      "            SectCL ," & Environment.NewLine &
                      "            TDaCes," & Environment.NewLine &
                      "            TDaCrea," & Environment.NewLine &
                      "            TDaValCLEF," & Environment.NewLine &
                      "            TypInstal," & Environment.NewLine &
                      "            UL," & Environment.NewLine &
                      "            ZoneCL," & Environment.NewLine &
                      "            Departement," & Environment.NewLine &
                      "            Cheptel)" & Environment.NewLine &
                      "     VALUES" & Environment.NewLine &
                      "           (@AdhCIA," & Environment.NewLine &
                      "            @AdhCL," & Environment.NewLine &
                      "            @AdhFil," & Environment.NewLine &
                      "            @AdhGDS," & Environment.NewLine &
                      "            @AdhUPRA1," & Environment.NewLine &
                      "            @AdhUPRA2," & Environment.NewLine &
                      "            @BorInf," & Environment.NewLine &
                      "            @BorSup," & Environment.NewLine &
                      "            @CodCLEF," & Environment.NewLine &
                      "            @CodLaiterie," & Environment.NewLine &
                      "            @CodNbTraiObSer," & Environment.NewLine &
                      "            @CodPreRobTrai," & Environment.NewLine &
                      "            @CodRespMesur," & Environment.NewLine &
                      "            @CodTypAdh," & Environment.NewLine &
                      "            @DoubleEch," & Environment.NewLine &
                      "            @Fax1," & Environment.NewLine &
                      "            @Fax2," & Environment.NewLine &
                      "            @GrouAli," & Environment.NewLine &
                      "            @GrouPro," & Environment.NewLine &
                      "            @HeuTraiMat," & Environment.NewLine &
                      "            @HeuTraiSoi," & Environment.NewLine &
                      "            @LibGrou," & Environment.NewLine &
                      "            @LibLaite," & Environment.NewLine &
                      "            @LibTypAdh," & Environment.NewLine &
                      "            @LibTypInstal," & Environment.NewLine &
                      "            @LibZone," & Environment.NewLine &
                      "            @NatureContrat," & Environment.NewLine &
                      "            @NbPass," & Environment.NewLine &
                      "            @NbPostTrai," & Environment.NewLine &
                      "            @SectCL ," & Environment.NewLine &
                      "            CONVERT(datetime, @TDaCes, 102)," & Environment.NewLine &
                      "            CONVERT(datetime, @TDaCrea, 102)," & Environment.NewLine &
                      "            CONVERT(datetime, @TDaValCLEF, 102)," & Environment.NewLine &
                      "            @TypInstal," & Environment.NewLine &
                      "            @UL," & Environment.NewLine &
                      "            @ZoneCL," & Environment.NewLine &
                      "            @Departement," & Environment.NewLine &
                      "            LEFT(@UL, 8));" & Environment.NewLine &
                      Environment.NewLine &
                      "END")
      ' Ajoute le champ Departement sur la table ULTYCO
      Enqueue("ALTER TABLE belterex.ULTYCO ADD Departement varchar(2) NULL;")
      ' The backfill uses the first two characters of Cheptel, the same rule as Departement in
      ' V_MVT_ELEVEUR_BOVIN_ACTIF: a Cheptel of 35123456 gives 35. A row whose Cheptel is NULL
      ' would keep a NULL Departement and make the next step fail.
      Enqueue("UPDATE belterex.ULTYCO SET Departement=LEFT(Cheptel,2);")
      ' After this, every insert into ULTYCO must supply Departement.
      Enqueue("ALTER TABLE belterex.ULTYCO ALTER COLUMN Departement varchar(2) NOT NULL;")
      ' The index is built after the backfill and the NOT NULL change, so it covers the final
      ' values.
      EnqueueCreateIndex("belterex.ULTYCO", "ULTYCO_idx3", "Departement", "INDEX")
      ' Modifie la procédure de lecture par Cheptel et date
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_ULTYCO_CheptelDt" & Environment.NewLine &
                      "       @Cheptel char(8)," & Environment.NewLine &
                      "       @DtRech datetime" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT * FROM belterex.ULTYCO" & Environment.NewLine &
                      "  WHERE ((Cheptel=@Cheptel)" & Environment.NewLine &
                      "     AND (((DACOCL<=@DtRech) AND (DAFICL IS NULL))" & Environment.NewLine &
                      "       OR ((DACOCL<=@DtRech) AND (DAFICL>=@DtRech))))" & Environment.NewLine &
                      "END")
      ' Modifie la procédure de lecture par Cheptel (ordre chronologique)
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_ULTYCO" & Environment.NewLine &
                      "       @Cheptel char(8)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT * FROM belterex.ULTYCO" & Environment.NewLine &
                      "  WHERE (Cheptel=@Cheptel)" & Environment.NewLine &
                      "  ORDER BY DACOCL ASC" & Environment.NewLine &
                      "END")
      ' Déplace la table dans le schéma tmp
      EnqueueRenameTable("belterex.TMP_ULTYCO", "tmp.TMP_ULTYCO")
    End Sub

  End Class

End Namespace
