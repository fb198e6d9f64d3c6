Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
  ''' <summary>
  ''' Upgrades the database from schema version 49 to 50. It adds father columns to BOV and
  ''' birth-weight fields to GEN, and updates the import and bull-statistics procedures that use
  ''' them.
  ''' </summary>
  Friend NotInheritable Class Version0049To0050Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' The constructor takes no arguments, so the worker, the checker and the version pair are all
    ''' fixed here and a caller cannot point this step at another version range. The worker comes
    ''' from BelterexDataWorker.NewInstance, and the checker is a new BelterexDataChecker built on
    ''' each construction. Both go to BaseSqlServerUpdater together with the numbers, so any change
    ''' to the step's range belongs in this call and in the neighbouring updaters that start at 50
    ''' or end at 49.
    ''' </summary>
    Sub New()
      ' The last two arguments are the source and target versions. This updater ends at 50, which
      ' is where Version0050To0051Updater starts.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 49, 50)
    End Sub

    ''' <summary>
    ''' The base class calls this override to collect the work for the 49 to 50 step. Each helper
    ''' only adds entries through the Enqueue methods it inherits, and nothing here reads the queue
    ''' back. Adding a new step therefore means adding one call in the right position, with no other
    ''' wiring.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Commands are only queued here, so the call order is the execution order. Maj_BOV must run
      ' before MajProcTaureaux, because the rebuilt statistics procedure joins on the BOV.CpPere
      ' and BOV.NumPere columns that Maj_BOV creates. SQL Server rejects an ALTER PROCEDURE that
      ' names a column missing from an existing table.
      Maj_BOV()
      ' Maj_GEN has no ordering tie to the other two steps. The rebuilt statistics procedure reads
      ' only GEN's Bovin, CPBovin, IndicateurTypeFiliation, IndEcbCert, CPNumPere and NumPere, and
      ' this updater creates none of those. Moving this call before Maj_BOV or after
      ' MajProcTaureaux would still leave every ALTER PROCEDURE with the columns it names.
      Maj_GEN()
      ' Only the definition of stats.sp_Reload_TAUREAUX_POTENTIELS is replaced here. The procedure
      ' is not run, so stats.TAUREAUX_POTENTIELS keeps its old contents and NbDescendantsIPG stays
      ' as it was until the next call truncates and rebuilds the table. The ALTER form also needs
      ' the procedure to exist already when this step runs.
      MajProcTaureaux()
    End Sub

    ''' <summary>
    ''' Adds the first-calving date and the father identity to BOV, indexes them, and extends the
    ''' BOV import procedure to take them as its last four parameters. The columns are created
    ''' nullable, so rows already present get NULL.
    ''' </summary>
    Private Sub Maj_BOV()
      ' Ajout des champs
      MyBase.EnqueueCreateColumn("belterex", "BOV", "DatePremVelageBdni", "datetime", True)
      ' TemoinPere is a one-character column that the import procedure stores exactly as received,
      ' with none of the mapping applied to Sexe. It also sits outside the rule that clears CpPere
      ' when NumPere is NULL, so a row can hold a TemoinPere value with no father identity. The
      ' DatePremVelageBdni column above it is filled through CONVERT style 102, so a NULL date
      ' text stores NULL, while text in another layout makes the conversion, and with it the
      ' insert, fail.
      MyBase.EnqueueCreateColumn("belterex", "BOV", "TemoinPere", "varchar(1)", True)
      ' CpPere and NumPere identify the father the same way CpBovin and NumBovin identify the
      ' animal itself. The bull reload matches them against a bull's own pair.
      MyBase.EnqueueCreateColumn("belterex", "BOV", "CpPere", "varchar(2)", True)
      ' NumPere uses the same width as the @Bovin parameter that fills NumBovin, so a bull's
      ' number and a calf's father number are compared as values of the same size in the
      ' NbDescendantsIPG join. Worked case: an animal imported with CpPere set and NumPere NULL is
      ' stored with both columns NULL. An equality join never matches NULL, so that animal adds
      ' nothing to any bull's NbDescendantsIPG.
      MyBase.EnqueueCreateColumn("belterex", "BOV", "NumPere", "varchar(12)", True)
      ' EnqueueCreateIndex takes the schema-qualified table as one string, whereas
      ' EnqueueCreateColumn takes the schema and the table separately. Its column list is plain
      ' text, which is why BOV_idx9 passes a comma-separated pair. SQL Server requires index names
      ' to be unique within a table, so the creation succeeds only if BOV has no index named
      ' BOV_idx8 or BOV_idx9 at this point.
      MyBase.EnqueueCreateIndex("belterex.BOV", "BOV_idx8", "TemoinPere", "INDEX")
      ' Same column order as the CpPere/NumPere join behind the NbDescendantsIPG count in
      ' stats.sp_Reload_TAUREAUX_POTENTIELS.
      MyBase.EnqueueCreateIndex("belterex.BOV", "BOV_idx9", "CpPere, NumPere", "INDEX")
      ' The procedure only inserts. An animal already in BOV with the same CpBovin and NumBovin is
      ' left as it is, so existing animals keep NULL in the new columns. Sex code 1 becomes M, 2
      ' becomes F and NULL becomes ?, while any other code is stored unchanged. Both date texts
      ' are read with CONVERT style 102, the yyyy.mm.dd form. CpPere is cleared whenever NumPere
      ' is NULL, so a prefix is never stored without a number.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_BOV" & Environment.NewLine &
                             "     @Race char(2)," & Environment.NewLine &
                             "     @TDNais varchar(10)," & Environment.NewLine &
                             "     @Nom varchar(10)," & Environment.NewLine &
                             "     @CPNaisseur char(2)," & Environment.NewLine &
                             "     @Naisseur varchar(12)," & Environment.NewLine &
                             "     @CpMere char(2)," & Environment.NewLine &
                             "     @NumMere varchar(12)," & Environment.NewLine &
                             "     @CpBovin char(2)," & Environment.NewLine &
                             "     @Bovin varchar(12)," & Environment.NewLine &
                             "     @NumTrav varchar(4)," & Environment.NewLine &
                             "     @Sexe char(1)," & Environment.NewLine &
                             "     @TypRacBov char(2)," & Environment.NewLine &
                             "     @TypRacMer char(2)," & Environment.NewLine &
                             "     @TypRacPer char(2)," & Environment.NewLine &
                             "     @TDPremVel varchar(10)," & Environment.NewLine &
                             "     @TemoinPere varchar(1)," & Environment.NewLine &
                             "     @CpPere varchar(2)," & Environment.NewLine &
                             "     @NumPere varchar(22)" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "     -- Initialisation et formatage des données" & Environment.NewLine &
                             "     IF (@Sexe IS NULL) SET @Sexe='?';" & Environment.NewLine &
                             "     IF (@Sexe='1') SET @Sexe='M';" & Environment.NewLine &
                             "     IF (@Sexe='2') SET @Sexe='F';" & Environment.NewLine &
                             "     IF (@NumPere IS NULL) SET @CpPere=NULL;" & Environment.NewLine &
                             Environment.NewLine &
                             "     IF NOT EXISTS(SELECT * FROM belterex.BOV" & Environment.NewLine &
                             "                   WHERE NumBovin=@Bovin AND CpBovin=@CpBovin)" & Environment.NewLine &
                             "     BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "       -- Requête d'insertion" & Environment.NewLine &
                             "       INSERT INTO belterex.BOV" & Environment.NewLine &
                             "         (Race," & Environment.NewLine &
                             "          DtNaissance," & Environment.NewLine &
                             "          Nom," & Environment.NewLine &
                             "          CpNaisseur," & Environment.NewLine &
                             "          NumNaisseur," & Environment.NewLine &
                             "          CpMere," & Environment.NewLine &
                             "          NumMere," & Environment.NewLine &
                             "          CpBovin," & Environment.NewLine &
                             "          NumBovin," & Environment.NewLine &
                             "          NumTravail," & Environment.NewLine &
                             "          Sexe," & Environment.NewLine &
                             "          TypeRacial," & Environment.NewLine &
                             "          TypeRacialMere," & Environment.NewLine &
                             "          TypeRacialPere," & Environment.NewLine &
                             "          DatePremVelageBdni," & Environment.NewLine &
                             "          TemoinPere," & Environment.NewLine &
                             "          CpPere," & Environment.NewLine &
                             "          NumPere" & Environment.NewLine &
                             "         )" & Environment.NewLine &
                             "       VALUES" & Environment.NewLine &
                             "         (@Race," & Environment.NewLine &
                             "          CONVERT(datetime, @TDNais, 102)," & Environment.NewLine &
                             "          @Nom," & Environment.NewLine &
                             "          @CPNaisseur," & Environment.NewLine &
                             "          @Naisseur," & Environment.NewLine &
                             "          @CpMere," & Environment.NewLine &
                             "          @NumMere," & Environment.NewLine &
                             "          @CpBovin," & Environment.NewLine &
                             "          @Bovin," & Environment.NewLine &
                             "          @NumTrav," & Environment.NewLine &
                             "          @Sexe," & Environment.NewLine &
                             "          @TypRacBov," & Environment.NewLine &
                             "          @TypRacMer," & Environment.NewLine &
                             "          @TypRacPer," & Environment.NewLine &
                             "          CONVERT(datetime, @TDPremVel, 102)," & Environment.NewLine &
                             "          @TemoinPere," & Environment.NewLine &
                             "          @CpPere," & Environment.NewLine &
                             "          @NumPere);" & Environment.NewLine &
                             Environment.NewLine &
                             "     END" & Environment.NewLine &
                             Environment.NewLine &
                             "END")
    End Sub

    ''' <summary>
    ''' Adds the birth-weight indicator and the chest girth to GEN, and extends the GEN import
    ''' procedure to take them as its last two parameters. Both columns are nullable, so existing
    ''' rows get NULL.
    ''' </summary>
    Private Sub Maj_GEN()
      ' Creation de champs
      MyBase.EnqueueCreateColumn("belterex", "GEN", "IndPoidsNais", "varchar(1)", True)
      ' TourPoitrine is a smallint, the same type as the @TourPoitrine parameter, so the procedure
      ' stores the value without conversion or defaulting. Values are limited to the smallint
      ' range of -32768 to 32767, and a NULL argument leaves the column NULL. IndPoidsNais,
      ' created just above, is a single character, matching the one-letter P or E the procedure
      ' writes when it receives 1 or 0.
      MyBase.EnqueueCreateColumn("belterex", "GEN", "TourPoitrine", "smallint", True)

      ' Creation d'index
      MyBase.EnqueueCreateIndex("belterex.GEN", "GEN_idx2", "IndEcbCert", "INDEX")
      ' IndEcbCert is the value the bull reload copies into IndicateurGenCertifie. The GEN
      ' procedure differs from the BOV one: each call inserts a new row with no existence check.
      ' NULL transplant, abortion and twin flags become 0. IndPoidsNais 1 becomes P and 0 becomes
      ' E, and any other value, NULL included, passes through. Only Bovin has its trailing spaces
      ' trimmed.
      MyBase.EnqueueCreateIndex("belterex.GEN", "GEN_idx3", "IndPoidsNais", "INDEX")

      ' Procédure stockée
      MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_GEN" & Environment.NewLine &
                             "       @CTranspl char(1)," & Environment.NewLine &
                             "       @TDNaiss varchar(10)," & Environment.NewLine &
                             "       @CAvort char(1)," & Environment.NewLine &
                             "       @CondVel char(1)," & Environment.NewLine &
                             "       @CJume char(1)," & Environment.NewLine &
                             "       @PoidNais smallint," & Environment.NewLine &
                             "       @CodRacInit1 char(2)," & Environment.NewLine &
                             "       @PdsRacInit1 smallint," & Environment.NewLine &
                             "       @CodRacInit2 char(2)," & Environment.NewLine &
                             "       @PdsRacInit2 smallint," & Environment.NewLine &
                             "       @NomMerePor varchar(10)," & Environment.NewLine &
                             "       @NomMere varchar(10)," & Environment.NewLine &
                             "       @NomPere varchar(10)," & Environment.NewLine &
                             "       @CPNumMerePor varchar(2)," & Environment.NewLine &
                             "       @NumMerePor varchar(12)," & Environment.NewLine &
                             "       @CPNumMere varchar(2)," & Environment.NewLine &
                             "       @NumMere varchar(12)," & Environment.NewLine &
                             "       @CPNumPere varchar(2)," & Environment.NewLine &
                             "       @NumPere varchar(12)," & Environment.NewLine &
                             "       @CPBovin char(2)," & Environment.NewLine &
                             "       @Bovin varchar(12)," & Environment.NewLine &
                             "       @RacMerePor varchar(2)," & Environment.NewLine &
                             "       @RacPere varchar(2)," & Environment.NewLine &
                             "       @RgVel smallint," & Environment.NewLine &
                             "       @Race char(2)," & Environment.NewLine &
                             "       @Sexe char(1)," & Environment.NewLine &
                             "       @CPNaisseur varchar(2)," & Environment.NewLine &
                             "       @Naisseur varchar(12)," & Environment.NewLine &
                             "       @IndEcbCert varchar(1)," & Environment.NewLine &
                             "       @CodOrga char(4)," & Environment.NewLine &
                             "       @CPGPM varchar(2)," & Environment.NewLine &
                             "       @NumGPM varchar(12)," & Environment.NewLine &
                             "       @NomGPM varchar(10)," & Environment.NewLine &
                             "       @Nom varchar(10)," & Environment.NewLine &
                             "       @IndPoidsNais varchar(1)," & Environment.NewLine &
                             "       @TourPoitrine smallint" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "     IF (@CTranspl is null) SET @CTranspl='0';" & Environment.NewLine &
                             "     IF (@CAvort is null) SET @CAvort='0';" & Environment.NewLine &
                             "     IF (@CJume is null) SET @CJume='0';" & Environment.NewLine &
                             "     IF (@IndPoidsNais='1') SET @IndPoidsNais='P';" & Environment.NewLine &
                             "     IF (@IndPoidsNais='0') SET @IndPoidsNais='E';" & Environment.NewLine &
                             Environment.NewLine &
                             "     INSERT INTO belterex.GEN" & Environment.NewLine &
                             "           (CTranspl," & Environment.NewLine &
                             "            TDNaiss," & Environment.NewLine &
                             "            CAvort," & Environment.NewLine &
                             "            CondVel," & Environment.NewLine &
                             "            CJume," & Environment.NewLine &
                             "            PoidNais," & Environment.NewLine &
                             "            CodRacInit1," & Environment.NewLine &
                             "            PdsRacInit1," & Environment.NewLine &
                             "            CodRacInit2," & Environment.NewLine &
                             "            PdsRacInit2," & Environment.NewLine &
                             "            NomMerePor," & Environment.NewLine &
                             "            NomMere," & Environment.NewLine &
                             "            NomPere," & Environment.NewLine &
                             "            CPNumMerePor," & Environment.NewLine &
                             "            NumMerePor," & Environment.NewLine &
                             "            CPNumMere," & Environment.NewLine &
                             "            NumMere," & Environment.NewLine &
                             "            CPNumPere," & Environment.NewLine &
                             "            NumPere," & Environment.NewLine &
                             "            CPBovin," & Environment.NewLine &
                             "            Bovin," & Environment.NewLine &
                             "            RacMerePor," & Environment.NewLine &
                             "            RacPere," & Environment.NewLine &
                             "            RgVel," & Environment.NewLine &
                             "            Race," & Environment.NewLine &
                             "            Sexe," & Environment.NewLine &
                             "            CPNaisseur," & Environment.NewLine &
                             "            Naisseur," & Environment.NewLine &
                             "            IndEcbCert," & Environment.NewLine &
                             "            CodOrga," & Environment.NewLine &
                             "            CPGPM," & Environment.NewLine &
                             "            NumGPM," & Environment.NewLine &
                             "            NomGPM," & Environment.NewLine &
                             "            Nom," & Environment.NewLine &
                             "            IndPoidsNais," & Environment.NewLine &
                             "            TourPoitrine)" & Environment.NewLine &
                             "     VALUES" & Environment.NewLine &
                             "           (@CTranspl," & Environment.NewLine &
                             "            CONVERT(datetime, @TDNaiss, 102)," & Environment.NewLine &
                             "            @CAvort," & Environment.NewLine &
                             "            @CondVel," & Environment.NewLine &
                             "            @CJume," & Environment.NewLine &
                             "            @PoidNais," & Environment.NewLine &
                             "            @CodRacInit1," & Environment.NewLine &
                             "            @PdsRacInit1," & Environment.NewLine &
                             "            @CodRacInit2," & Environment.NewLine &
                             "            @PdsRacInit2," & Environment.NewLine &
                             "            @NomMerePor," & Environment.NewLine &
                             "            @NomMere," & Environment.NewLine &
                             "            @NomPere," & Environment.NewLine &
                             "            @CPNumMerePor," & Environment.NewLine &
                             "            @NumMerePor," & Environment.NewLine &
                             "            @CPNumMere," & Environment.NewLine &
                             "            @NumMere," & Environment.NewLine &
                             "            @CPNumPere," & Environment.NewLine &
                             "            @NumPere," & Environment.NewLine &
                             "            @CPBovin," & Environment.NewLine &
                             "            RTRIM(@Bovin)," & Environment.NewLine &
                             "            @RacMerePor," & Environment.NewLine &
                             "            @RacPere," & Environment.NewLine &
                             "            @RgVel," & Environment.NewLine &
                             "            @Race," & Environment.NewLine &
                             "            @Sexe," & Environment.NewLine &
                             "            @CPNaisseur," & Environment.NewLine &
                             "            @Naisseur," & Environment.NewLine &
                             "            @IndEcbCert," & Environment.NewLine &
                             "            @CodOrga," & Environment.NewLine &
                             "            @CPGPM," & Environment.NewLine &
                             "            @NumGPM," & Environment.NewLine &
                             "            @NomGPM," & Environment.NewLine &
                             "            @Nom," & Environment.NewLine &
                             "            @IndPoidsNais," & Environment.NewLine &
                             "            @TourPoitrine);" & Environment.NewLine &
                             Environment.NewLine &
                             "END")
    End Sub

    ''' <summary>
    ''' Rebuilds stats.TAUREAUX_POTENTIELS from scratch on every run. The table is truncated first,
    ''' so any value not recomputed by this procedure is lost.
    ''' </summary>
    Private Sub MajProcTaureaux()
      ' Step order matters, because the three UPDATEs only touch rows written by the first INSERT.
      ' A candidate is an MVT row with no exit date and sex code 1, which is MVT's raw code and
      ' not BOV's M, joined to its BOV record. GROUP BY collapses repeated movement rows for the
      ' same animal and herd. An animal with open movements in two herds keeps one row per herd.
      ' NbDescendantsCPB counts GEN rows naming the bull through CPNumPere and NumPere.
      ' NbDescendantsIPG counts BOV rows naming it through the new CpPere and NumPere. A bull with
      ' no matching GEN row or offspring is skipped by the corresponding UPDATE.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "  /* Effacement de la table */" & Environment.NewLine &
                             "  TRUNCATE TABLE stats.TAUREAUX_POTENTIELS;" & Environment.NewLine &
                             Environment.NewLine &
                             "  /* Chargement des mâles : - Présent dans un cheptel */" & Environment.NewLine &
                             "  INSERT INTO stats.TAUREAUX_POTENTIELS" & Environment.NewLine &
                             "        (CpBovin," & Environment.NewLine &
                             "         NumBovin," & Environment.NewLine &
                             "         CpCheptelPresence," & Environment.NewLine &
                             "         NumCheptelPresence," & Environment.NewLine &
                             "         TyRaPere," & Environment.NewLine &
                             "         TyRaMere," & Environment.NewLine &
                             "         TyRaSujet," & Environment.NewLine &
                             "         DtNaissance," & Environment.NewLine &
                             "         Nom," & Environment.NewLine &
                             "         DernRefGen," & Environment.NewLine &
                             "         DernDateRefGen)" & Environment.NewLine &
                             "  SELECT mou.CpBovin," & Environment.NewLine &
                             "         mou.Bovin," & Environment.NewLine &
                             "         mou.CpCheptel," & Environment.NewLine &
                             "         mou.Cheptel," & Environment.NewLine &
                             "         bo.TypeRacialPere," & Environment.NewLine &
                             "         bo.TypeRacialMere," & Environment.NewLine &
                             "         bo.TypeRacial," & Environment.NewLine &
                             "         bo.DtNaissance," & Environment.NewLine &
                             "         bo.Nom," & Environment.NewLine &
                             "         bo.DernRefGen," & Environment.NewLine &
                             "         bo.DernDateRefGen" & Environment.NewLine &
                             "  FROM belterex.MVT mou" & Environment.NewLine &
                             "  INNER JOIN belterex.BOV bo ON (mou.CpBovin = bo.CpBovin) AND (mou.Bovin = bo.NumBovin)" & Environment.NewLine &
                             "  WHERE ((mou.TDsortie Is Null) AND (mou.Sexe='1'))" & Environment.NewLine &
                             "  GROUP BY mou.CpBovin," & Environment.NewLine &
                             "           mou.Bovin," & Environment.NewLine &
                             "           mou.CpCheptel," & Environment.NewLine &
                             "           mou.Cheptel," & Environment.NewLine &
                             "           bo.TypeRacialPere," & Environment.NewLine &
                             "           bo.TypeRacialMere," & Environment.NewLine &
                             "           bo.TypeRacial," & Environment.NewLine &
                             "           bo.DtNaissance," & Environment.NewLine &
                             "           bo.Nom," & Environment.NewLine &
                             "           bo.DernRefGen," & Environment.NewLine &
                             "           bo.DernDateRefGen;" & Environment.NewLine &
                             Environment.NewLine &
                             "  /* Mise à jour des champs : - TypeGenealogie" & Environment.NewLine &
                             "                              - IndicateurGenCertifie  */" & Environment.NewLine &
                             "  UPDATE tx" & Environment.NewLine &
                             "  SET tx.TypeGenealogie = g.IndicateurTypeFiliation," & Environment.NewLine &
                             "      tx.IndicateurGenCertifie = g.IndEcbCert" & Environment.NewLine &
                             "  FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
                             "  INNER JOIN belterex.GEN g ON (tx.NumBovin = g.Bovin) AND (tx.CpBovin = g.CPBovin);" & Environment.NewLine &
                             Environment.NewLine &
                             "  /* Mise à jour des champs : - NbDescendantsCPB  */" & Environment.NewLine &
                             "  UPDATE tx" & Environment.NewLine &
                             "  SET tx.NbDescendantsCPB=vx.NbVeaux" & Environment.NewLine &
                             "  FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
                             "  INNER JOIN" & Environment.NewLine &
                             "    (SELECT t.CpBovin," & Environment.NewLine &
                             "            t.NumBovin," & Environment.NewLine &
                             "            COUNT(g.Bovin) AS NbVeaux" & Environment.NewLine &
                             "     FROM (SELECT DISTINCT CpBovin, NumBovin FROM stats.TAUREAUX_POTENTIELS) t" & Environment.NewLine &
                             "     INNER JOIN belterex.GEN g ON (t.NumBovin = g.NumPere) AND (t.CpBovin = g.CPNumPere)" & Environment.NewLine &
                             "     GROUP BY t.CpBovin, t.NumBovin) vx" & Environment.NewLine &
                             "  ON (tx.CpBovin=vx.CpBovin) AND (tx.NumBovin=vx.NumBovin);" & Environment.NewLine &
                             Environment.NewLine &
                             "  /* Mise à jour des champs : - NbDescendantsIPG  */" & Environment.NewLine &
                             "  UPDATE tx" & Environment.NewLine &
                             "  SET tx.NbDescendantsIPG=vx.NbVeaux" & Environment.NewLine &
                             "  FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
                             "  INNER JOIN" & Environment.NewLine &
                             "    (SELECT t.CpBovin," & Environment.NewLine &
                             "            t.NumBovin," & Environment.NewLine &
                             "            COUNT(b.NumBovin) AS NbVeaux" & Environment.NewLine &
                             "     FROM (SELECT DISTINCT CpBovin, NumBovin FROM stats.TAUREAUX_POTENTIELS) t" & Environment.NewLine &
                             "     INNER JOIN belterex.BOV b ON (t.CpBovin = b.CpPere) AND (t.NumBovin = b.NumPere)" & Environment.NewLine &
                             "     GROUP BY t.CpBovin, t.NumBovin) vx" & Environment.NewLine &
                             "  ON (tx.CpBovin=vx.CpBovin) AND (tx.NumBovin=vx.NumBovin);" & Environment.NewLine &
                             Environment.NewLine &
                             "END")
    End Sub

  End Class
End Namespace
