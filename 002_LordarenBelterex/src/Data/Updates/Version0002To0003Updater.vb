' Upgrades the belterex schema from version 2 to 3. FillSqlCommands queues four groups of
' statements. They rewrite the ANRG and FG import procedures so that a re-sent record is skipped
' instead of inserted twice, and they reshape BOV: old columns are dropped, first-calving and
' latest-genetic-reference columns are added, Sexe becomes NOT NULL and the BOV import procedure
' is altered. They also create two batch procedures that fill the new BOV columns, one from ANRG
' and one from FG plus calf births. The new columns must exist before any procedure that reads or
' writes them is created, and that fixes the order of the helpers.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Moves the schema from version 2 to version 3. The class holds no state of its own and only
    ''' queues statements.
    ''' </summary>
    Friend NotInheritable Class Version0002To0003Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' The version numbers 2 and 3 given to the base updater bound this step, and a new
            ' checker instance is created for each updater.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 2, 3)
        End Sub

        ''' <summary>
        ''' Maj_BOV must run before Maj_Global_BOV_FG, because the procedure created there updates
        ''' BOV.DatePremVelage. SQL Server rejects a procedure that names a missing column of an
        ''' existing table at creation time.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Maj_ANRG()
            Maj_BOV()
            Maj_FG()
            Maj_Global_BOV_FG()
        End Sub

        ''' <summary>
        ''' Rewrites the genetic-analysis import so that it inserts only when no ANRG row already
        ''' has the same CpBovin, Bovin and NuRefGen; re-importing the same record leaves the table
        ''' unchanged. A record with the same three keys but different other values is dropped, not
        ''' updated.
        ''' </summary>
        Private Sub Maj_ANRG()
            ' ALTER PROCEDURE needs the procedure to exist already and keeps the permissions
            ' already granted on it.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_ANRG" & Environment.NewLine _
                            & "       @CpBovin char(2)," & Environment.NewLine _
                            & "       @Bovin varchar(12)," & Environment.NewLine _
                            & "       @TypRefG char(1)," & Environment.NewLine _
                            & "       @DatPreRG datetime," & Environment.NewLine _
                            & "       @CodLabo char(4)," & Environment.NewLine _
                            & "       @TypPrel char(1)," & Environment.NewLine _
                            & "       @NatPrel varchar(1)," & Environment.NewLine _
                            & "       @CodIDPr varchar(5)," & Environment.NewLine _
                            & "       @CpChsPR varchar(2)," & Environment.NewLine _
                            & "       @NumChsPr varchar(8)," & Environment.NewLine _
                            & "       @NuRefGen varchar(12)," & Environment.NewLine _
                            & "       @DatRecDemAn datetime" & Environment.NewLine _
                            & "AS" & Environment.NewLine _
                            & "BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     IF NOT EXISTS(SELECT * FROM belterex.ANRG" & Environment.NewLine _
                            & "                   WHERE CpBovin=@CpBovin" & Environment.NewLine _
                            & "                     AND Bovin=@Bovin" & Environment.NewLine _
                            & "                     AND NuRefGen=@NuRefGen)" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "       INSERT INTO belterex.ANRG" & Environment.NewLine _
                            & "           (CpBovin," & Environment.NewLine _
                            & "            Bovin," & Environment.NewLine _
                            & "            TypRefG," & Environment.NewLine _
                            & "            DatPreRG," & Environment.NewLine _
                            & "            CodLabo," & Environment.NewLine _
                            & "            TypPrel," & Environment.NewLine _
                            & "            NatPrel," & Environment.NewLine _
                            & "            CodIDPr," & Environment.NewLine _
                            & "            CpChsPR," & Environment.NewLine _
                            & "            NumChsPr," & Environment.NewLine _
                            & "            NuRefGen," & Environment.NewLine _
                            & "            DatRecDemAn)" & Environment.NewLine _
                            & "       VALUES" & Environment.NewLine _
                            & "           (@CpBovin," & Environment.NewLine _
                            & "            @Bovin," & Environment.NewLine _
                            & "            @TypRefG," & Environment.NewLine _
                            & "            @DatPreRG," & Environment.NewLine _
                            & "            @CodLabo," & Environment.NewLine _
                            & "            @TypPrel," & Environment.NewLine _
                            & "            @NatPrel," & Environment.NewLine _
                            & "            @CodIDPr," & Environment.NewLine _
                            & "            @CpChsPR," & Environment.NewLine _
                            & "            @NumChsPr," & Environment.NewLine _
                            & "            @NuRefGen," & Environment.NewLine _
                            & "            @DatRecDemAn);" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     END" & Environment.NewLine _
                            & Environment.NewLine _
                            & "END")
        End Sub

        ''' <summary>
        ''' Reshapes BOV. It drops columns that are no longer imported, adds the three columns that
        ''' the batch procedures fill and makes Sexe NOT NULL with its index rebuilt. It then alters
        ''' the import procedure and creates the procedure that copies the latest genetic reference
        ''' onto BOV.
        ''' </summary>
        Private Sub Maj_BOV()
            ' SQL Server refuses DROP COLUMN on an indexed column, so this index is removed before
            ' the column drops that follow.
            EnqueueDropIndex("belterex.BOV", "BOV_idx3", True)
            ' These eleven drops remove columns that the import procedure altered below no longer
            ' writes. Any query that still names one of them fails after this step.
            EnqueueDropColumn("belterex", "BOV", "RaceMere", True)
            EnqueueDropColumn("belterex", "BOV", "RacePere", True)
            EnqueueDropColumn("belterex", "BOV", "CodeFournisseurIdent", True)
            EnqueueDropColumn("belterex", "BOV", "CodeFournisseurPremIdent", True)
            EnqueueDropColumn("belterex", "BOV", "CodeDocumentIntro", True)
            EnqueueDropColumn("belterex", "BOV", "CpCheptDernDetenteur", True)
            EnqueueDropColumn("belterex", "BOV", "NumCheptDernDetenteur", True)
            EnqueueDropColumn("belterex", "BOV", "NumTravailMere", True)
            EnqueueDropColumn("belterex", "BOV", "NumTravailPere", True)
            EnqueueDropColumn("belterex", "BOV", "DtIdentification", True)
            EnqueueDropColumn("belterex", "BOV", "DtFounitureNumNat", True)

            ' Added as nullable with no default, so existing rows start with NULL until
            ' sp_SPGLAF_BOV_FG_DtPremVelage fills DatePremVelage.
            Enqueue("ALTER TABLE [belterex].[BOV] ADD [DatePremVelage] datetime NULL;")
            ' DernRefGen and DernDateRefGen also start as NULL and are filled by
            ' sp_SPTBAF_BOV_ANRG, created below. The varchar(12) size matches the @NuRefGen
            ' varchar(12) parameter of the ANRG import.
            Enqueue("ALTER TABLE [belterex].[BOV] ADD [DernRefGen] varchar(12) NULL;")
            Enqueue("ALTER TABLE [belterex].[BOV] ADD [DernDateRefGen] datetime NULL;")

            ' The Sexe index is dropped first because SQL Server will not alter a char column that
            ' an index uses. The index is rebuilt after the ALTER.
            EnqueueDropIndex("belterex.BOV", "BOV_idx5", True)
            ' Existing NULLs become '?', the same value the import procedure now writes for a NULL
            ' @Sexe, so the NOT NULL change below succeeds.
            Enqueue("UPDATE belterex.BOV SET Sexe='?' WHERE Sexe IS NULL;")
            ' From here on, every BOV insert needs a Sexe value; the import procedure guarantees
            ' one by substituting '?'.
            Enqueue("ALTER TABLE [belterex].[BOV] ALTER COLUMN [Sexe] char(1) NOT NULL;")
            ' Rebuilds an index on Sexe under the name given here. The first-calving procedure
            ' selects BOV rows by Sexe='F'.
            EnqueueCreateIndex("belterex.BOV", "ABO_idx5", "[Sexe]", "INDEX")

            EnqueueCreateIndex("belterex.BOV", "ABO_idx3", "[DatePremVelage]", "INDEX")
            ' DernRefGen and DernDateRefGen share one composite index. A search on DernRefGen
            ' alone can seek on it, but a search on DernDateRefGen alone cannot, because it is not
            ' the leading column.
            EnqueueCreateIndex("belterex.BOV", "ABO_idx7", "[DernRefGen], [DernDateRefGen]", "INDEX")

            ' Normalises Sexe before inserting: NULL becomes '?', '1' becomes 'M', '2' becomes
            ' 'F', and any other value is stored unchanged. The insert happens only when no BOV
            ' row has the same CpBovin and NumBovin, so a re-sent animal is skipped and its stored
            ' data is not refreshed. @TDNais is read with CONVERT style 102. DatePremVelage,
            ' DernRefGen and DernDateRefGen are left NULL here and are filled by the batch
            ' procedures.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_BOV" & Environment.NewLine _
                            & "     @Race char(2)," & Environment.NewLine _
                            & "     @TDNais varchar(10)," & Environment.NewLine _
                            & "     @Nom varchar(10)," & Environment.NewLine _
                            & "     @CPNaisseur char(2)," & Environment.NewLine _
                            & "     @Naisseur varchar(12)," & Environment.NewLine _
                            & "     @CpMere char(2)," & Environment.NewLine _
                            & "     @NumMere varchar(12)," & Environment.NewLine _
                            & "     @CpBovin char(2)," & Environment.NewLine _
                            & "     @Bovin varchar(12)," & Environment.NewLine _
                            & "     @NumTrav varchar(4)," & Environment.NewLine _
                            & "     @Sexe char(1)," & Environment.NewLine _
                            & "     @TypRacBov char(2)," & Environment.NewLine _
                            & "     @TypRacMer char(2)," & Environment.NewLine _
                            & "     @TypRacPer char(2)" & Environment.NewLine _
                            & "AS" & Environment.NewLine _
                            & "BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     -- Initialisation et formatage des données" & Environment.NewLine _
                            & "     IF (@Sexe IS NULL) SET @Sexe='?';" & Environment.NewLine _
                            & "     IF (@Sexe='1') SET @Sexe='M';" & Environment.NewLine _
                            & "     IF (@Sexe='2') SET @Sexe='F';" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     IF NOT EXISTS(SELECT * FROM belterex.BOV" & Environment.NewLine _
                            & "                   WHERE NumBovin=@Bovin AND CpBovin=@CpBovin)" & Environment.NewLine _
                            & "     BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "       -- Requête d'insertion" & Environment.NewLine _
                            & "       INSERT INTO belterex.BOV" & Environment.NewLine _
                            & "         (Race," & Environment.NewLine _
                            & "          DtNaissance," & Environment.NewLine _
                            & "          Nom," & Environment.NewLine _
                            & "          CpNaisseur," & Environment.NewLine _
                            & "          NumNaisseur," & Environment.NewLine _
                            & "          CpMere," & Environment.NewLine _
                            & "          NumMere," & Environment.NewLine _
                            & "          CpBovin," & Environment.NewLine _
                            & "          NumBovin," & Environment.NewLine _
                            & "          NumTravail," & Environment.NewLine _
                            & "          Sexe," & Environment.NewLine _
                            & "          TypeRacial," & Environment.NewLine _
                            & "          TypeRacialMere," & Environment.NewLine _
                            & "          TypeRacialPere" & Environment.NewLine _
                            & "         )" & Environment.NewLine _
                            & "       VALUES" & Environment.NewLine _
                            & "         (@Race," & Environment.NewLine _
                            & "          CONVERT(datetime, @TDNais, 102)," & Environment.NewLine _
                            & "          @Nom," & Environment.NewLine _
                            & "          @CPNaisseur," & Environment.NewLine _
                            & "          @Naisseur," & Environment.NewLine _
                            & "          @CpMere," & Environment.NewLine _
                            & "          @NumMere," & Environment.NewLine _
                            & "          @CpBovin," & Environment.NewLine _
                            & "          @Bovin," & Environment.NewLine _
                            & "          @NumTrav," & Environment.NewLine _
                            & "          @Sexe," & Environment.NewLine _
                            & "          @TypRacBov," & Environment.NewLine _
                            & "          @TypRacMer," & Environment.NewLine _
                            & "          @TypRacPer);" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     END" & Environment.NewLine _
                            & Environment.NewLine _
                            & "END")
            ' Recalculates the latest genetic reference for every BOV row. All DernRefGen and
            ' DernDateRefGen values are cleared first, so animals whose ANRG rows are gone end up
            ' NULL rather than stale. MaxANRG then takes each animal's latest DatRecDemAn; HAVING
            ' drops animals whose dates are all NULL, since Max ignores NULLs. Joining back on
            ' that date selects the matching ANRG row. For example, ANRG rows with reference A
            ' received earlier and reference B received later give DernRefGen B and B's date. If
            ' two rows share the latest date, which one gets copied is not determined.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_BOV_ANRG" & Environment.NewLine _
                            & "AS" & Environment.NewLine _
                            & "BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "  UPDATE belterex.BOV" & Environment.NewLine _
                            & "  SET belterex.BOV.DernRefGen=NULL," & Environment.NewLine _
                            & "      belterex.BOV.DernDateRefGen=NULL;" & Environment.NewLine _
                            & Environment.NewLine _
                            & "  -- Rempli la dernière référence génétique sur BOV si connue" & Environment.NewLine _
                            & "  UPDATE belterex.BOV" & Environment.NewLine _
                            & "  SET belterex.BOV.DernRefGen = belterex.ANRG.NuRefGen," & Environment.NewLine _
                            & "      belterex.BOV.DernDateRefGen = belterex.ANRG.DatRecDemAn" & Environment.NewLine _
                            & "  FROM  ((SELECT belterex.ANRG.CpBovin," & Environment.NewLine _
                            & "                 belterex.ANRG.Bovin," & Environment.NewLine _
                            & "                 Max(belterex.ANRG.DatRecDemAn) AS MaxDeDatRecDemAn" & Environment.NewLine _
                            & "          FROM belterex.ANRG" & Environment.NewLine _
                            & "          GROUP BY belterex.ANRG.CpBovin, belterex.ANRG.Bovin" & Environment.NewLine _
                            & "          HAVING Max(belterex.ANRG.DatRecDemAn) Is Not Null" & Environment.NewLine _
                            & "         ) AS MaxANRG" & Environment.NewLine _
                            & "  INNER JOIN belterex.ANRG ON (MaxANRG.CpBovin = belterex.ANRG.CpBovin) AND (MaxANRG.Bovin = belterex.ANRG.Bovin) AND (MaxANRG.MaxDeDatRecDemAn = belterex.ANRG.DatRecDemAn))" & Environment.NewLine _
                            & "  INNER JOIN belterex.BOV ON (MaxANRG.Bovin = belterex.BOV.NumBovin) AND (MaxANRG.CpBovin = belterex.BOV.CpBovin);" & Environment.NewLine _
                            & Environment.NewLine _
                            & "END")
        End Sub

        Private Sub Maj_FG()
            ' A NULL @TDafige gives a NULL @DtFinGestation, and the equality test then matches no
            ' row, so the insert is attempted every time for such input.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_FG" & Environment.NewLine _
                            & "     @PaysMer char(2)," & Environment.NewLine _
                            & "     @NumMer varchar(12)," & Environment.NewLine _
                            & "     @TDafige varchar(10)," & Environment.NewLine _
                            & "     @CondFg char(1)," & Environment.NewLine _
                            & "     @PaysCheptel char(2)," & Environment.NewLine _
                            & "     @Cheptel varchar(12)," & Environment.NewLine _
                            & "     @MultFg char(1)," & Environment.NewLine _
                            & "     @CodeFg char(1)," & Environment.NewLine _
                            & "     @RangVel int" & Environment.NewLine _
                            & "AS" & Environment.NewLine _
                            & "BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     DECLARE @DtFinGestation AS datetime;" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     SET @DtFinGestation = CONVERT(datetime, @TDafige, 102);" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     IF NOT EXISTS(SELECT * FROM belterex.FG" & Environment.NewLine _
                            & "                   WHERE NumMere=@NumMer" & Environment.NewLine _
                            & "                     AND CpMere=@PaysMer" & Environment.NewLine _
                            & "                     AND DtFinGestation=@DtFinGestation)" & Environment.NewLine _
                            & "     BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "       INSERT INTO belterex.FG" & Environment.NewLine _
                            & "         (CpMere," & Environment.NewLine _
                            & "          NumMere," & Environment.NewLine _
                            & "          DtFinGestation," & Environment.NewLine _
                            & "          ConditionsFinGestation," & Environment.NewLine _
                            & "          CpCheptel," & Environment.NewLine _
                            & "          NumCheptel," & Environment.NewLine _
                            & "          CodeMultiple," & Environment.NewLine _
                            & "          CodeFinGestation," & Environment.NewLine _
                            & "          RangVelage" & Environment.NewLine _
                            & "         )" & Environment.NewLine _
                            & "       VALUES" & Environment.NewLine _
                            & "         (@PaysMer," & Environment.NewLine _
                            & "          @NumMer," & Environment.NewLine _
                            & "          @DtFinGestation," & Environment.NewLine _
                            & "          @CondFg," & Environment.NewLine _
                            & "          @PaysCheptel," & Environment.NewLine _
                            & "          @Cheptel," & Environment.NewLine _
                            & "          @MultFg," & Environment.NewLine _
                            & "          @CodeFg," & Environment.NewLine _
                            & "          @RangVel);" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     END" & Environment.NewLine _
                            & Environment.NewLine _
                            & "END")
        End Sub

        ''' <summary>
        ''' Creates the batch procedure that fills BOV.DatePremVelage. It builds #DtPremVel with one
        ''' row per BOV row whose Sexe is 'F'. Each row holds the earliest birth date among calves
        ''' whose CpMere and NumMere point at her, and her earliest DtFinGestation in FG. The RIGHT
        ''' and LEFT joins keep females with no FG rows or no calves, and the extra rows produced by
        ''' joining both tables do not change the minimums.
        ''' </summary>
        Private Sub Maj_Global_BOV_FG()
            ' The four UPDATEs pick the earlier of the two minimums, or the only one present.
            ' DATEDIFF(minute, Min_DAFIGE, Min_DANAIS) >= 0 means the gestation end is no later
            ' than the first birth, so the gestation end is used. For example, a gestation end
            ' three days before the first recorded calf birth gives the gestation date, and with
            ' no FG row the birth date is used. Rows with neither date are deleted, so those
            ' females keep whatever DatePremVelage they already had. NOCOUNT is switched off
            ' before the final UPDATE so that only its row count is reported.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPGLAF_BOV_FG_DtPremVelage" & Environment.NewLine _
                   & "AS" & Environment.NewLine _
                   & "BEGIN" & Environment.NewLine _
                   & Environment.NewLine _
                   & "  SET NOCOUNT ON;" & Environment.NewLine _
                   & Environment.NewLine _
                   & "  /* Création d'une table temporaire des premiers vêlages */" & Environment.NewLine _
                   & "  SELECT MERE.CpBovin," & Environment.NewLine _
                   & "         MERE.NumBovin," & Environment.NewLine _
                   & "         Min(VEAU.DtNaissance) AS Min_DANAIS," & Environment.NewLine _
                   & "         Min(belterex.FG.DtFinGestation) AS Min_DAFIGE," & Environment.NewLine _
                   & "         CONVERT(datetime, NULL) AS DatePremVelage" & Environment.NewLine _
                   & "  INTO #DtPremVel" & Environment.NewLine _
                   & "  FROM belterex.FG" & Environment.NewLine _
                   & "  RIGHT JOIN (belterex.BOV AS MERE" & Environment.NewLine _
                   & "  LEFT JOIN BELTEREX.BOV AS VEAU" & Environment.NewLine _
                   & "  ON ((MERE.NumBovin = VEAU.NumMere) AND (MERE.CpBovin = VEAU.CpMere)))" & Environment.NewLine _
                   & "  ON ((belterex.FG.NumMere = MERE.NumBovin) AND (belterex.FG.CpMere = MERE.CpBovin))" & Environment.NewLine _
                   & "  WHERE ((MERE.Sexe='F'))" & Environment.NewLine _
                   & "  GROUP BY MERE.NumBovin, MERE.CpBovin;" & Environment.NewLine _
                   & Environment.NewLine _
                   & "  /* Recherche et stockage de la date minimum de vêlage */" & Environment.NewLine _
                   & "  UPDATE #DtPremVel" & Environment.NewLine _
                   & "  SET DatePremVelage = min_DAFIGE" & Environment.NewLine _
                   & "  WHERE (DATEDIFF(minute,min_DAFIGE,min_DANAIS)>=0 AND (min_DANAIS is not NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine _
                   & Environment.NewLine _
                   & "  UPDATE #DtPremVel" & Environment.NewLine _
                   & "  SET DatePremVelage = min_DANAIS" & Environment.NewLine _
                   & "  WHERE (DATEDIFF(minute,min_DAFIGE,min_DANAIS)<0 AND (min_DANAIS is not NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine _
                   & Environment.NewLine _
                   & "  UPDATE #DtPremVel" & Environment.NewLine _
                   & "  SET DatePremVelage = min_DANAIS" & Environment.NewLine _
                   & "  WHERE ((min_DANAIS is not NULL) AND (min_DAFIGE is NULL));" & Environment.NewLine _
                   & Environment.NewLine _
                   & "  UPDATE #DtPremVel" & Environment.NewLine _
                   & "  SET DatePremVelage = min_DAFIGE" & Environment.NewLine _
                   & "  WHERE ((min_DANAIS is NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine _
                   & Environment.NewLine _
                   & Environment.NewLine _
                   & "  /* Suppression des lignes sans date minimum de vêlage */" & Environment.NewLine _
                   & "  DELETE FROM #DtPremVel" & Environment.NewLine _
                   & "  WHERE (DatePremVelage is null);" & Environment.NewLine _
                   & Environment.NewLine _
                   & "  SET NOCOUNT OFF;" & Environment.NewLine _
                   & Environment.NewLine _
                   & "  /* Mise à jour de BOV.DatePremVelage */" & Environment.NewLine _
                   & "  UPDATE belterex.BOV" & Environment.NewLine _
                   & "  SET belterex.BOV.DatePremVelage = #DtPremVel.DatePremVelage" & Environment.NewLine _
                   & "  FROM belterex.BOV" & Environment.NewLine _
                   & "  INNER JOIN #DtPremVel" & Environment.NewLine _
                   & "  ON ((belterex.BOV.NumBovin = #DtPremVel.NumBovin) AND (belterex.BOV.CpBovin = #DtPremVel.CpBovin));" & Environment.NewLine _
                   & Environment.NewLine _
                   & Environment.NewLine _
                   & "END")
        End Sub

    End Class
End Namespace
