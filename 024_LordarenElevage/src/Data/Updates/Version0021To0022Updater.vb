Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Upgrade step from schema version 21 to 22. All of its work is SQL text queued in
    ''' FillSqlCommands, and the class holds no state of its own.
    ''' </summary>
    Friend NotInheritable Class Version0021To0022Updater
        Inherits BaseSqlServerUpdater

#Region "Constructors"

        ''' <summary>
        ''' Takes no arguments. The data worker, the checker and the version pair are fixed here.
        ''' </summary>
        Public Sub New()
            ' 21 and 22 match the version pair in the class name. If the class is copied for
            ' another step, change both numbers together with the name.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 21, 22)
        End Sub

#End Region

        ''' <summary>
        ''' The statements are queued, and several steps depend on their order. The CIRC indexes
        ''' need the table created just before them. The V_CL_REFLETS view must be gone before the
        ''' CL_REFLET columns are altered, and it may only be recreated after the last of those
        ''' changes.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' update esql dans ede.sp_extract_cheptel_for_abonnement_EstElevage
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_abonnement_EstElevage" & Environment.NewLine _
                     & "       @CdAnnee Char(2)," & Environment.NewLine _
                     & "       @CdPrestation int," & Environment.NewLine _
                     & "       @Departement varchar(3)," & Environment.NewLine _
                     & "       @MaxElev int," & Environment.NewLine _
                     & "       @DtActif datetime" & Environment.NewLine _
                     & "AS" & Environment.NewLine _
                     & "BEGIN" & Environment.NewLine _
                     & Environment.NewLine _
                     & "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine _
                     & Environment.NewLine _
                     & "     WITH" & Environment.NewLine _
                     & "     tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine _
                     & "     AS (" & Environment.NewLine _
                     & "         SELECT a.*," & Environment.NewLine _
                     & "                m.NbBovin" & Environment.NewLine _
                     & "         FROM belterex.V_ABO a" & Environment.NewLine _
                     & "         LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & Environment.NewLine _
                     & "         ON a.Cheptel = m.Cheptel" & Environment.NewLine _
                     & "         WHERE ((a.DtDebWEBIPG<=@DtActif) AND ((a.DtFinWEBIPG IS NULL) OR (a.DtFinWEBIPG>@DtActif)))" & Environment.NewLine _
                     & "        )," & Environment.NewLine _
                     & "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine _
                     & "     AS (" & Environment.NewLine _
                     & "         SELECT tmp_Eleveurs.*," & Environment.NewLine _
                     & "                Commandes.IDCommande" & Environment.NewLine _
                     & "         FROM (SELECT c.IDCommande," & Environment.NewLine _
                     & "                      c.NumTiers" & Environment.NewLine _
                     & "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine _
                     & "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine _
                     & "                  AND (c.CdPrestation=@CdPrestation))" & Environment.NewLine _
                     & "              ) AS Commandes" & Environment.NewLine _
                     & "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.Cheptel" & Environment.NewLine _
                     & "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine _
                     & "        )" & Environment.NewLine _
                     & Environment.NewLine _
                     & "     /* Renvoi des données */" & Environment.NewLine _
                     & "     SELECT TOP (@MaxElev)" & Environment.NewLine _
                     & "            tmp_Restant.*" & Environment.NewLine _
                     & "     FROM tmp_Restant" & Environment.NewLine _
                     & "     WHERE (Cheptel LIKE @Departement)" & Environment.NewLine _
                     & "     ORDER BY Cheptel;" & Environment.NewLine _
                     & Environment.NewLine _
                     & "END")

            ' drop circ
            EnqueueDropTable("belterex.CIRC", True)

            ' création table circ
            EnqueueWithInfo( _
                "CREATE TABLE [belterex].[CIRC] (" & Environment.NewLine &
                " [Identifiant] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [TypeExpNot] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [CpCheptelNot] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [CheptelNot] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [CpNumAgrementNot] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                " [NumAgrementNot] varchar(14) COLLATE French_CI_AS NULL," & Environment.NewLine &
                " [SirenNot] varchar(14) COLLATE French_CI_AS NULL," & Environment.NewLine &
                " [RefExt] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                " [TypeCirc] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [TDNotif] datetime NOT NULL," & Environment.NewLine &
                " [ModeNotif] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [TDEvt] datetime NOT NULL," & Environment.NewLine &
                " [HeureEvt] varchar(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                " [NbOvins] int NOT NULL," & Environment.NewLine &
                " [NbCaprins] int NOT NULL," & Environment.NewLine &
                " [NbMorts] int NOT NULL," & Environment.NewLine &
                " [CamionVide] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                " [Observation] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                " [TDEnvoi] datetime NULL," & Environment.NewLine &
                " [Departement] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [IdentifiantNumerique] int NOT NULL," & Environment.NewLine &
                " [SemaineNotif] char(7) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [MoisNotif] char(7) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [DateHeureEvt] datetime NOT NULL," & Environment.NewLine &
                " [SemaineEvt] char(7) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " [MoisEvt] char(7) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                " CONSTRAINT [CIRC_pk] PRIMARY KEY CLUSTERED ([Identifiant])" & Environment.NewLine &
                ")" & Environment.NewLine &
                "ON [BELTEREX]")

            ' création index
            EnqueueCreateIndex("belterex.CIRC", "CIRC_idx", "TypeExpNot", "INDEX")
            ' belterex.CIRC is dropped and created again just above. Every row it held is lost on
            ' upgrade, and its indexes go with it, which is why each index is created again here.
            ' The table and its clustered primary key are placed on the BELTEREX filegroup, which
            ' must exist in the database.
            EnqueueCreateIndex("belterex.CIRC", "CIRC_idx2", "CpCheptelNot, CheptelNot", "INDEX")
            ' Identifiant is the clustered primary key. sp_SPTBCH_VS_CIRC therefore fails with a
            ' key violation when the same Identifiant is sent twice, and it has no path that
            ' updates an existing row.
            EnqueueCreateIndex("belterex.CIRC", "CIRC_idx3", "TypeCirc", "INDEX")
            ' TDNotif, TDEvt and TDEnvoi reach sp_SPTBCH_VS_CIRC as varchar(10) text and are
            ' converted with style 102, which reads yyyy.mm.dd. TDNotif and TDEvt are NOT NULL, so
            ' a NULL or unreadable date makes the insert fail. TDEnvoi is nullable, and a NULL
            ' stays NULL.
            EnqueueCreateIndex("belterex.CIRC", "CIRC_idx4", "TDNotif", "INDEX")
            ' DateHeureEvt is the event date plus HeureEvt. HeureEvt is converted with style 8
            ' (hh:mi:ss), which yields that time on the zero day of datetime. Adding it to the
            ' event date therefore adds only the time of day: '14:30:00' gives the event date at
            ' 14:30. A NULL HeureEvt leaves DateHeureEvt at midnight of the event date.
            EnqueueCreateIndex("belterex.CIRC", "CIRC_idx5", "TDEvt", "INDEX")
            ' Departement is char(2) NOT NULL while the procedure takes varchar(2). A
            ' one-character value is stored padded with a space, and a NULL makes the insert fail.
            EnqueueCreateIndex("belterex.CIRC", "CIRC_idx6", "Departement", "INDEX")
            ' MoisNotif and SemaineNotif are built from the notification date as 'yyyy-mm' and
            ' 'yyyy-ww'. Each part after the dash is zero-padded to two digits, which fills
            ' char(7) exactly: month 3 gives 'yyyy-03' and week 7 gives 'yyyy-07'. The padding
            ' also makes the keys sort correctly as text, so '-09' comes before '-10'.
            EnqueueCreateIndex("belterex.CIRC", "CIRC_idx7", "SemaineNotif, MoisNotif", "INDEX")
            ' SemaineEvt and MoisEvt follow the same rule as the notification keys, taken from the
            ' event date without its time.
            EnqueueCreateIndex("belterex.CIRC", "CIRC_idx8", "SemaineEvt, MoisEvt", "INDEX")

            ' drop de belterex.sp_SPTBCH_VS_CIRC
            EnqueueDropProcedure("belterex.sp_SPTBCH_VS_CIRC", True)

            ' création sp belterex.sp_SPTBCH_VS_CIRC
            EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_SPTBCH_VS_CIRC" & Environment.NewLine &
                "      @Identifiant varchar(20)," & Environment.NewLine &
                "      @TypeExpNot char(2)," & Environment.NewLine &
                "      @CpCheptelNot char(2)," & Environment.NewLine &
                "      @CheptelNot varchar(12)," & Environment.NewLine &
                "      @CpNumAgrementNot varchar(2)," & Environment.NewLine &
                "      @NumAgrementNot varchar(14)," & Environment.NewLine &
                "      @SirenNot varchar(14)," & Environment.NewLine &
                "      @RefExt varchar(20)," & Environment.NewLine &
                "      @TypeCirc char(1)," & Environment.NewLine &
                "      @TDNotif varchar(10)," & Environment.NewLine &
                "      @ModeNotif char(1)," & Environment.NewLine &
                "      @TDEvt varchar(10)," & Environment.NewLine &
                "      @HeureEvt varchar(8)," & Environment.NewLine &
                "      @NbOvins int," & Environment.NewLine &
                "      @NbCaprins int," & Environment.NewLine &
                "      @NbMorts int," & Environment.NewLine &
                "      @CamionVide varchar(1)," & Environment.NewLine &
                "      @Observation varchar(100)," & Environment.NewLine &
                "      @TDEnvoi varchar(10)," & Environment.NewLine &
                "      @Departement varchar(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "    DECLARE @DateNotif datetime;" & Environment.NewLine &
                "    DECLARE @DateEvt datetime;" & Environment.NewLine &
                Environment.NewLine &
                "    SELECT @DateNotif = CONVERT(datetime, @TDNotif, 102);" & Environment.NewLine &
                "    SELECT @DateEvt = CONVERT(datetime, @TDEvt, 102);" & Environment.NewLine &
                Environment.NewLine &
                "    DECLARE @DateHeureEvt datetime;" & Environment.NewLine &
                "    IF (@HeureEvt IS NULL)" & Environment.NewLine &
                "       SELECT @DateHeureEvt=@DateEvt" & Environment.NewLine &
                "    ELSE" & Environment.NewLine &
                "       SELECT @DateHeureEvt=@DateEvt + CONVERT(datetime, @HeureEvt, 8);" & Environment.NewLine &
                Environment.NewLine &
                "    DECLARE @MoisNotif char(7);" & Environment.NewLine &
                "    DECLARE @SemaineNotif char(7);" & Environment.NewLine &
                "    SELECT @MoisNotif = CAST(YEAR(@DateNotif) AS CHAR(4)) + '-' + RIGHT('00'+CAST(MONTH(@DateNotif) AS VARCHAR(2)),2);" & Environment.NewLine &
                "    SELECT @SemaineNotif = CAST(YEAR(@DateNotif) AS CHAR(4)) + '-' + RIGHT('00'+CAST(DatePart(ww,@DateNotif) AS VARCHAR(2)),2);" & Environment.NewLine &
                Environment.NewLine &
                "       PRINT @Identifiant;" & Environment.NewLine &
                Environment.NewLine &
                "       PRINT @SemaineNotif;" & Environment.NewLine &
                Environment.NewLine &
                "    DECLARE @MoisEvt char(7);" & Environment.NewLine &
                "    DECLARE @SemaineEvt char(7);" & Environment.NewLine &
                "    SELECT @MoisEvt = CAST(YEAR(@DateEvt) AS CHAR(4)) + '-' + RIGHT('00'+CAST(MONTH(@DateEvt) AS VARCHAR(2)),2);" & Environment.NewLine &
                "    SELECT @SemaineEvt = CAST(YEAR(@DateEvt) AS CHAR(4)) + '-' + RIGHT('00'+CAST(DatePart(ww,@DateEvt) AS VARCHAR(2)),2);" & Environment.NewLine &
                Environment.NewLine &
                "    INSERT INTO belterex.CIRC" & Environment.NewLine &
                "        (Identifiant," & Environment.NewLine &
                "         TypeExpNot," & Environment.NewLine &
                "         CpCheptelNot," & Environment.NewLine &
                "         CheptelNot," & Environment.NewLine &
                "         CpNumAgrementNot," & Environment.NewLine &
                "         NumAgrementNot," & Environment.NewLine &
                "         SirenNot," & Environment.NewLine &
                "         RefExt," & Environment.NewLine &
                "         TypeCirc," & Environment.NewLine &
                "         TDNotif," & Environment.NewLine &
                "         ModeNotif," & Environment.NewLine &
                "         TDEvt," & Environment.NewLine &
                "         HeureEvt," & Environment.NewLine &
                "         NbOvins," & Environment.NewLine &
                "         NbCaprins," & Environment.NewLine &
                "         NbMorts," & Environment.NewLine &
                "         CamionVide," & Environment.NewLine &
                "         Observation," & Environment.NewLine &
                "         TDEnvoi," & Environment.NewLine &
                "         Departement," & Environment.NewLine &
                "         IdentifiantNumerique," & Environment.NewLine &
                "         SemaineNotif," & Environment.NewLine &
                "         MoisNotif," & Environment.NewLine &
                "         DateHeureEvt," & Environment.NewLine &
                "         SemaineEvt," & Environment.NewLine &
                "         MoisEvt)" & Environment.NewLine &
                "    VALUES" & Environment.NewLine &
                "        (@Identifiant," & Environment.NewLine &
                "         @TypeExpNot," & Environment.NewLine &
                "         @CpCheptelNot," & Environment.NewLine &
                "         @CheptelNot," & Environment.NewLine &
                "         @CpNumAgrementNot," & Environment.NewLine &
                "         @NumAgrementNot," & Environment.NewLine &
                "         @SirenNot," & Environment.NewLine &
                "         @RefExt," & Environment.NewLine &
                "         @TypeCirc," & Environment.NewLine &
                "         @DateNotif," & Environment.NewLine &
                "         @ModeNotif," & Environment.NewLine &
                "         @DateEvt," & Environment.NewLine &
                "         @HeureEvt," & Environment.NewLine &
                "         @NbOvins," & Environment.NewLine &
                "         @NbCaprins," & Environment.NewLine &
                "         @NbMorts," & Environment.NewLine &
                "         @CamionVide," & Environment.NewLine &
                "         @Observation," & Environment.NewLine &
                "         CONVERT(datetime, @TDEnvoi, 102)," & Environment.NewLine &
                "         @Departement," & Environment.NewLine &
                "         CONVERT(int, RIGHT(RTRIM(@Identifiant),8))," & Environment.NewLine &
                "         @SemaineNotif," & Environment.NewLine &
                "         @MoisNotif," & Environment.NewLine &
                "         @DateHeureEvt," & Environment.NewLine &
                "         @SemaineEvt," & Environment.NewLine &
                "         @MoisEvt);" & Environment.NewLine &
                Environment.NewLine &
                "END")

            ' update sp_extract_cheptel_for_cotisation_ECB
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_ECB" & Environment.NewLine _
                     & "      @CdAnnee Char(2)," & Environment.NewLine _
                     & "      @AdhCPL bit," & Environment.NewLine _
                     & "      @AdhCPV bit," & Environment.NewLine _
                     & "      @AdhHCP bit," & Environment.NewLine _
                     & "      @AdhCPLV bit," & Environment.NewLine _
                     & "      @CdPrestation int," & Environment.NewLine _
                     & "      @Departement varchar(3)," & Environment.NewLine _
                     & "      @MaxElev int" & Environment.NewLine _
                     & "AS" & Environment.NewLine _
                     & "BEGIN" & Environment.NewLine _
                     & Environment.NewLine _
                     & "    IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine _
                     & Environment.NewLine _
                     & "    WITH" & Environment.NewLine _
                     & "    tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine _
                     & "    AS (" & Environment.NewLine _
                     & "        SELECT mv.Cheptel AS NumCheptel," & Environment.NewLine _
                     & "               mv.NbBovin," & Environment.NewLine _
                     & "               ec.TDDebCon AS DtDebECB," & Environment.NewLine _
                     & "               ec.TDFinCon AS DtFinECB," & Environment.NewLine _
                     & "               ul.TDaCrea AS DtDebCL," & Environment.NewLine _
                     & "               ul.TDaCes AS DtFinCL," & Environment.NewLine _
                     & "               ch.AdhFil," & Environment.NewLine _
                     & "               ch.AdhCCBV," & Environment.NewLine _
                     & "               ch.AdhCL," & Environment.NewLine _
                     & "               ch.Categorie" & Environment.NewLine _
                     & "       FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF mv" & Environment.NewLine _
                     & "       INNER JOIN ((belterex.ECB ec LEFT JOIN belterex.CL_UL ul ON ec.Cheptel = ul.Cheptel)" & Environment.NewLine _
                     & "       INNER JOIN belterex.CHS ch ON ec.Cheptel = ch.Cheptel) ON mv.Cheptel = ch.Cheptel" & Environment.NewLine _
                     & "       WHERE (" & Environment.NewLine _
                     & "              ((@CdAnnee<='08') AND (" & Environment.NewLine _
                     & "                                     ((ec.TDFinCon Is Null) AND (ul.TDaCrea Is Null))" & Environment.NewLine _
                     & "                                     OR" & Environment.NewLine _
                     & "                                     ((ec.TDFinCon Is Null) AND (ul.TDaCes Is Not Null))" & Environment.NewLine _
                     & "                                    ) -- Tous les adhérents actifs Hors CL" & Environment.NewLine _
                     & "              )" & Environment.NewLine _
                     & "              OR" & Environment.NewLine _
                     & "              ((@CdAnnee>'08') AND (ec.TDFinCon Is Null)) -- Tous les adhérents actifs" & Environment.NewLine _
                     & "             )" & Environment.NewLine _
                     & "       )," & Environment.NewLine _
                     & "    tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine _
                     & "    AS (" & Environment.NewLine _
                     & "        SELECT e.*," & Environment.NewLine _
                     & "               com.IDCommande" & Environment.NewLine _
                     & "        FROM (SELECT c.IDCommande," & Environment.NewLine _
                     & "                     c.NumTiers" & Environment.NewLine _
                     & "              FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine _
                     & "              WHERE ((c.CdPrestation=@CdPrestation)" & Environment.NewLine _
                     & "                     AND" & Environment.NewLine _
                     & "                     (((@CdAnnee='08') AND (GETDATE()>'01/01/2009') AND (c.DtValeur>'20080701')) -- Facturation de l'année 2008 sur 2008 en janvier 2009" & Environment.NewLine _
                     & "                     OR" & Environment.NewLine _
                     & "                     ((@CdAnnee='08') AND (GETDATE()<'01/01/2009') AND (c.DtValeur<'20080701')) -- Facturation de l'année 2007 sur 2008 en juin 2008" & Environment.NewLine _
                     & "                     OR" & Environment.NewLine _
                     & "                     ((@CdAnnee<>'08') AND (c.CdAnnee=@CdAnnee)))" & Environment.NewLine _
                     & "                    )" & Environment.NewLine _
                     & "             ) AS com" & Environment.NewLine _
                     & "        RIGHT JOIN tmp_Eleveurs e" & Environment.NewLine _
                     & "        ON com.NumTiers = e.NumCheptel" & Environment.NewLine _
                     & "        WHERE com.IDCommande Is Null" & Environment.NewLine _
                     & "       )," & Environment.NewLine _
                     & "    tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine _
                     & "    AS (" & Environment.NewLine _
                     & "        SELECT *" & Environment.NewLine _
                     & "        FROM tmp_Restant" & Environment.NewLine _
                     & "        WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine _
                     & "              OR" & Environment.NewLine _
                     & "              ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine _
                     & "              OR" & Environment.NewLine _
                     & "              (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine _
                     & "              OR" & Environment.NewLine _
                     & "              ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine _
                     & "       )" & Environment.NewLine _
                     & Environment.NewLine _
                     & "    /* Renvoi des données */" & Environment.NewLine _
                     & "    SELECT TOP (@MaxElev)" & Environment.NewLine _
                     & "           tmp_FiltreCategorie.*" & Environment.NewLine _
                     & "    FROM tmp_FiltreCategorie" & Environment.NewLine _
                     & "    WHERE (NumCheptel LIKE @Departement)" & Environment.NewLine _
                     & "    ORDER BY NumCheptel;" & Environment.NewLine _
                     & Environment.NewLine _
                     & "END")

            ' drop view
            EnqueueDropView("belterex.V_CL_REFLETS", True)

            ' update colonnes belterex.CL_REFLET_D et belterex.CL_REFLET_H
            Enqueue("ALTER TABLE belterex.CL_REFLET_D ALTER COLUMN GrouAli varchar(2) NULL;")
            ' The view is dropped before these column changes because it is recreated WITH
            ' SCHEMABINDING, and SQL Server refuses to alter a column that a schema-bound view
            ' references. Any later change to a CL_REFLET_D or CL_REFLET_H column needs the same
            ' steps in the same order: drop the view, alter the columns, then recreate the view.
            Enqueue("ALTER TABLE belterex.CL_REFLET_D ALTER COLUMN GrouProd varchar(2) NULL;")
            ' decimal(8,3) holds up to 99999.999. A value needing a sixth integer digit overflows,
            ' and extra decimals are rounded, so 0.34567 is stored as 0.346. The ALTER itself
            ' fails if a stored value does not fit the new type.
            Enqueue("ALTER TABLE belterex.CL_REFLET_D ALTER COLUMN CoutCompl decimal(8,3) NULL;")
            ' ALTER COLUMN sets a column to the session's default nullability when NULL or NOT
            ' NULL is left out, so every statement here states it explicitly.
            Enqueue("ALTER TABLE belterex.CL_REFLET_D ALTER COLUMN PrixMoyConc decimal(8,3) NULL;")
            ' PrixLait is kept NOT NULL. Changing a column to NOT NULL fails if any stored row
            ' holds NULL there.
            Enqueue("ALTER TABLE belterex.CL_REFLET_D ALTER COLUMN PrixLait decimal(8,3) NOT NULL;")
            ' decimal(8,2) holds up to 999999.99, one integer digit more than the decimal(8,3)
            ' columns.
            Enqueue("ALTER TABLE belterex.CL_REFLET_D ALTER COLUMN TotLaiPri decimal(8,2) NULL;")
            ' CL_REFLET_H gets exactly the same changes as CL_REFLET_D. The view recreated below
            ' UNIONs the two tables, and both insert procedures declare the same parameter types.
            Enqueue("ALTER TABLE belterex.CL_REFLET_H ALTER COLUMN GrouAli varchar(2) NULL;")
            ' GrouAli and GrouProd become varchar(2), matching the @GrouAli and @GrouProd
            ' parameters of the insert procedures. A longer value passed to a procedure is cut to
            ' two characters by the parameter before it reaches the table.
            Enqueue("ALTER TABLE belterex.CL_REFLET_H ALTER COLUMN GrouProd varchar(2) NULL;")
            ' Both tables get the same type for CoutCompl, so the column that V_CL_REFLETS returns
            ' for it is exactly decimal(8,3). If the two halves of the UNION differed, SQL Server
            ' would merge the types, taking the larger scale and the larger count of integer
            ' digits. For example, decimal(8,3) in one table and decimal(8,2) in the other gives
            ' scale 3 and max(5, 6) = 6 integer digits, so the view column becomes decimal(9,3).
            ' Its type would then match neither table nor the procedure parameters.
            Enqueue("ALTER TABLE belterex.CL_REFLET_H ALTER COLUMN CoutCompl decimal(8,3) NULL;")
            ' CoutCompl and PrixMoyConc stay in step with their decimal(8,3) parameters in both
            ' insert procedures. Widening a column without its parameter would still round or
            ' overflow the value at the parameter.
            Enqueue("ALTER TABLE belterex.CL_REFLET_H ALTER COLUMN PrixMoyConc decimal(8,3) NULL;")
            ' Of the decimal columns changed here, only PrixLait is NOT NULL; CoutCompl,
            ' PrixMoyConc and TotLaiPri accept NULL. sp_SPTBCH_V_CL_REFLET_H inserts @PrixLait as
            ' received, so a call that passes NULL for it fails at the INSERT. A NULL in any of
            ' the other three is stored. This ALTER checks only the rows of CL_REFLET_H. It can
            ' therefore fail on a NULL here even after the same change to CL_REFLET_D has gone
            ' through.
            Enqueue("ALTER TABLE belterex.CL_REFLET_H ALTER COLUMN PrixLait decimal(8,3) NOT NULL;")
            ' V_CL_REFLETS combines both tables with UNION, not UNION ALL, so a row that is
            ' identical in CL_REFLET_D and CL_REFLET_H appears only once. Both SELECT lists must
            ' name the same columns in the same order. A new column therefore goes into both
            ' halves at the same position.
            Enqueue("ALTER TABLE belterex.CL_REFLET_H ALTER COLUMN TotLaiPri decimal(8,2) NULL;")

            ' création view belterex.V_CL_REFLETS
            EnqueueWithInfo(
                "CREATE VIEW belterex.V_CL_REFLETS" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT Adresse," & Environment.NewLine &
                "         Adresse2," & Environment.NewLine &
                "         NivEtA," & Environment.NewLine &
                "         Baisse," & Environment.NewLine &
                "         MG12," & Environment.NewLine &
                "         MP12," & Environment.NewLine &
                "         CeKgLa," & Environment.NewLine &
                "         Cell12," & Environment.NewLine &
                "         Civili," & Environment.NewLine &
                "         CoutCompl," & Environment.NewLine &
                "         PrixMoyConc," & Environment.NewLine &
                "         CoefTraiteAT," & Environment.NewLine &
                "         TotCompl," & Environment.NewLine &
                "         Commune," & Environment.NewLine &
                "         CoProd," & Environment.NewLine &
                "         CPostal," & Environment.NewLine &
                "         DaCtle," & Environment.NewLine &
                "         EuroKgLa," & Environment.NewLine &
                "         GrouAli," & Environment.NewLine &
                "         GrouProd," & Environment.NewLine &
                "         LaitAuton," & Environment.NewLine &
                "         Lait12," & Environment.NewLine &
                "         LaitTot," & Environment.NewLine &
                "         LPUFCO," & Environment.NewLine &
                "         LPUFFG," & Environment.NewLine &
                "         LaitVT," & Environment.NewLine &
                "         CellMoyMu," & Environment.NewLine &
                "         CellMoyPri," & Environment.NewLine &
                "         CellMoyT," & Environment.NewLine &
                "         RgMoyLac," & Environment.NewLine &
                "         MMC," & Environment.NewLine &
                "         MSU12," & Environment.NewLine &
                "         NB300T," & Environment.NewLine &
                "         NB800T," & Environment.NewLine &
                "         NB300M," & Environment.NewLine &
                "         NB380M," & Environment.NewLine &
                "         NB800M," & Environment.NewLine &
                "         NB300P," & Environment.NewLine &
                "         NB380P," & Environment.NewLine &
                "         NB800P," & Environment.NewLine &
                "         NbL1C1Vel," & Environment.NewLine &
                "         NbLXC1Vel," & Environment.NewLine &
                "         NbC1Vel," & Environment.NewLine &
                "         NbVTMu," & Environment.NewLine &
                "         NbNC," & Environment.NewLine &
                "         NbTaries," & Environment.NewLine &
                "         NbVP," & Environment.NewLine &
                "         NbVT," & Environment.NewLine &
                "         NiVePri," & Environment.NewLine &
                "         NiVeMu," & Environment.NewLine &
                "         NomPre," & Environment.NewLine &
                "         UL," & Environment.NewLine &
                "         NumMicro," & Environment.NewLine &
                "         Origine," & Environment.NewLine &
                "         PC300T," & Environment.NewLine &
                "         PC800T," & Environment.NewLine &
                "         PCLI80," & Environment.NewLine &
                "         PCL1," & Environment.NewLine &
                "         PrixLait," & Environment.NewLine &
                "         ProdLaHCon," & Environment.NewLine &
                "         RaceDom," & Environment.NewLine &
                "         RappTrait," & Environment.NewLine &
                "         SectCL," & Environment.NewLine &
                "         TotLaiPri," & Environment.NewLine &
                "         Uree," & Environment.NewLine &
                "         TB12," & Environment.NewLine &
                "         TBmoy," & Environment.NewLine &
                "         TBmoyVelPri," & Environment.NewLine &
                "         CellPriVel," & Environment.NewLine &
                "         DaCes," & Environment.NewLine &
                "         DaCrea," & Environment.NewLine &
                "         TotDurLact," & Environment.NewLine &
                "         TP12," & Environment.NewLine &
                "         TPmoy," & Environment.NewLine &
                "         TPmoyVelPri," & Environment.NewLine &
                "         PerTraite," & Environment.NewLine &
                "         ValEnergFour," & Environment.NewLine &
                "         ZoneCL," & Environment.NewLine &
                "         Cheptel," & Environment.NewLine &
                "         Departement" & Environment.NewLine &
                "  FROM belterex.CL_REFLET_D" & Environment.NewLine &
                "  UNION" & Environment.NewLine &
                "  SELECT Adresse," & Environment.NewLine &
                "         Adresse2," & Environment.NewLine &
                "         NivEtA," & Environment.NewLine &
                "         Baisse," & Environment.NewLine &
                "         MG12," & Environment.NewLine &
                "         MP12," & Environment.NewLine &
                "         CeKgLa," & Environment.NewLine &
                "         Cell12," & Environment.NewLine &
                "         Civili," & Environment.NewLine &
                "         CoutCompl," & Environment.NewLine &
                "         PrixMoyConc," & Environment.NewLine &
                "         CoefTraiteAT," & Environment.NewLine &
                "         TotCompl," & Environment.NewLine &
                "         Commune," & Environment.NewLine &
                "         CoProd," & Environment.NewLine &
                "         CPostal," & Environment.NewLine &
                "         DaCtle," & Environment.NewLine &
                "         EuroKgLa," & Environment.NewLine &
                "         GrouAli," & Environment.NewLine &
                "         GrouProd," & Environment.NewLine &
                "         LaitAuton," & Environment.NewLine &
                "         Lait12," & Environment.NewLine &
                "         LaitTot," & Environment.NewLine &
                "         LPUFCO," & Environment.NewLine &
                "         LPUFFG," & Environment.NewLine &
                "         LaitVT," & Environment.NewLine &
                "         CellMoyMu," & Environment.NewLine &
                "         CellMoyPri," & Environment.NewLine &
                "         CellMoyT," & Environment.NewLine &
                "         RgMoyLac," & Environment.NewLine &
                "         MMC," & Environment.NewLine &
                "         MSU12," & Environment.NewLine &
                "         NB300T," & Environment.NewLine &
                "         NB800T," & Environment.NewLine &
                "         NB300M," & Environment.NewLine &
                "         NB380M," & Environment.NewLine &
                "         NB800M," & Environment.NewLine &
                "         NB300P," & Environment.NewLine &
                "         NB380P," & Environment.NewLine &
                "         NB800P," & Environment.NewLine &
                "         NbL1C1Vel," & Environment.NewLine &
                "         NbLXC1Vel," & Environment.NewLine &
                "         NbC1Vel," & Environment.NewLine &
                "         NbVTMu," & Environment.NewLine &
                "         NbNC," & Environment.NewLine &
                "         NbTaries," & Environment.NewLine &
                "         NbVP," & Environment.NewLine &
                "         NbVT," & Environment.NewLine &
                "         NiVePri," & Environment.NewLine &
                "         NiVeMu," & Environment.NewLine &
                "         NomPre," & Environment.NewLine &
                "         UL," & Environment.NewLine &
                "         NumMicro," & Environment.NewLine &
                "         Origine," & Environment.NewLine &
                "         PC300T," & Environment.NewLine &
                "         PC800T," & Environment.NewLine &
                "         PCLI80," & Environment.NewLine &
                "         PCL1," & Environment.NewLine &
                "         PrixLait," & Environment.NewLine &
                "         ProdLaHCon," & Environment.NewLine &
                "         RaceDom," & Environment.NewLine &
                "         RappTrait," & Environment.NewLine &
                "         SectCL," & Environment.NewLine &
                "         TotLaiPri," & Environment.NewLine &
                "         Uree," & Environment.NewLine &
                "         TB12," & Environment.NewLine &
                "         TBmoy," & Environment.NewLine &
                "         TBmoyVelPri," & Environment.NewLine &
                "         CellPriVel," & Environment.NewLine &
                "         DaCes," & Environment.NewLine &
                "         DaCrea," & Environment.NewLine &
                "         TotDurLact," & Environment.NewLine &
                "         TP12," & Environment.NewLine &
                "         TPmoy," & Environment.NewLine &
                "         TPmoyVelPri," & Environment.NewLine &
                "         PerTraite," & Environment.NewLine &
                "         ValEnergFour," & Environment.NewLine &
                "         ZoneCL," & Environment.NewLine &
                "         Cheptel," & Environment.NewLine &
                "         Departement" & Environment.NewLine &
                "  FROM belterex.CL_REFLET_H")

            ' update sp belterex.sp_SPTBCH_V_CL_REFLET_D
            EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET_D" & Environment.NewLine &
                "       @Adresse varchar(30)," & Environment.NewLine &
                "       @Adresse2 varchar(30)," & Environment.NewLine &
                "       @NivEtA int," & Environment.NewLine &
                "       @Baisse int," & Environment.NewLine &
                "       @MG12 decimal(7, 1)," & Environment.NewLine &
                "       @MP12 decimal(7, 1)," & Environment.NewLine &
                "       @CeKgLa int," & Environment.NewLine &
                "       @Cell12 int," & Environment.NewLine &
                "       @Civili varchar(4)," & Environment.NewLine &
                "       @CoutCompl decimal(8, 3)," & Environment.NewLine &
                "       @PrixMoyConc decimal(8, 3)," & Environment.NewLine &
                "       @CoefTraiteAT varchar(255)," & Environment.NewLine &
                "       @TotCompl int," & Environment.NewLine &
                "       @Commune varchar(30)," & Environment.NewLine &
                "       @CoProd int," & Environment.NewLine &
                "       @CPostal varchar(5)," & Environment.NewLine &
                "       @DaCtle varchar(10)," & Environment.NewLine &
                "       @EuroKgLa int," & Environment.NewLine &
                "       @GrouAli varchar(2)," & Environment.NewLine &
                "       @GrouProd varchar(2)," & Environment.NewLine &
                "       @LaitAuton decimal(4, 1)," & Environment.NewLine &
                "       @Lait12 decimal(7, 1)," & Environment.NewLine &
                "       @LaitTot decimal(5, 1)," & Environment.NewLine &
                "       @LPUFCO decimal(5, 1)," & Environment.NewLine &
                "       @LPUFFG decimal(5, 1)," & Environment.NewLine &
                "       @LaitVT decimal(3, 1)," & Environment.NewLine &
                "       @CellMoyMu int," & Environment.NewLine &
                "       @CellMoyPri int," & Environment.NewLine &
                "       @CellMoyT int," & Environment.NewLine &
                "       @RgMoyLac decimal(2, 1)," & Environment.NewLine &
                "       @MMC decimal(3, 1)," & Environment.NewLine &
                "       @MSU12 decimal(5, 1)," & Environment.NewLine &
                "       @NB300T int," & Environment.NewLine &
                "       @NB800T int," & Environment.NewLine &
                "       @NB300M int," & Environment.NewLine &
                "       @NB380M int," & Environment.NewLine &
                "       @NB800M int," & Environment.NewLine &
                "       @NB300P int," & Environment.NewLine &
                "       @NB380P int," & Environment.NewLine &
                "       @NB800P int," & Environment.NewLine &
                "       @NbL1C1Vel int," & Environment.NewLine &
                "       @NbLXC1Vel int," & Environment.NewLine &
                "       @NbC1Vel int," & Environment.NewLine &
                "       @NbVTMu int," & Environment.NewLine &
                "       @NbNC int," & Environment.NewLine &
                "       @NbTaries int," & Environment.NewLine &
                "       @NbVP int," & Environment.NewLine &
                "       @NbVT int," & Environment.NewLine &
                "       @NiVePri decimal(3, 1)," & Environment.NewLine &
                "       @NiVeMu decimal(3, 1)," & Environment.NewLine &
                "       @NomPre varchar(30)," & Environment.NewLine &
                "       @UL char(13)," & Environment.NewLine &
                "       @NumMicro varchar(3)," & Environment.NewLine &
                "       @Origine varchar(1)," & Environment.NewLine &
                "       @PC300T decimal(5, 2)," & Environment.NewLine &
                "       @PC800T decimal(5, 2)," & Environment.NewLine &
                "       @PCLI80 decimal(5, 2)," & Environment.NewLine &
                "       @PCL1 decimal(5, 2)," & Environment.NewLine &
                "       @PrixLait decimal(8, 3)," & Environment.NewLine &
                "       @ProdLaHCon decimal(4, 1)," & Environment.NewLine &
                "       @RaceDom varchar(2)," & Environment.NewLine &
                "       @RappTrait decimal(3, 2)," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @TotLaiPri decimal(8, 2)," & Environment.NewLine &
                "       @Uree decimal(5, 2)," & Environment.NewLine &
                "       @TB12 decimal(4, 2)," & Environment.NewLine &
                "       @TBmoy decimal(3, 1)," & Environment.NewLine &
                "       @TBmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @CellPriVel decimal(4, 2)," & Environment.NewLine &
                "       @DaCes varchar(10)," & Environment.NewLine &
                "       @DaCrea varchar(10)," & Environment.NewLine &
                "       @TotDurLact int," & Environment.NewLine &
                "       @TP12 decimal(4, 2)," & Environment.NewLine &
                "       @TPmoy decimal(3, 1)," & Environment.NewLine &
                "       @TPmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @PerTraite varchar(255)," & Environment.NewLine &
                "       @ValEnergFour decimal(5, 1)," & Environment.NewLine &
                "       @ZoneCL varchar(2)," & Environment.NewLine &
                "       @Departement char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     INSERT INTO belterex.CL_REFLET_D" & Environment.NewLine &
                "           (Adresse," & Environment.NewLine &
                "            Adresse2," & Environment.NewLine &
                "            NivEtA," & Environment.NewLine &
                "            Baisse," & Environment.NewLine &
                "            MG12," & Environment.NewLine &
                "            MP12," & Environment.NewLine &
                "            CeKgLa," & Environment.NewLine &
                "            Cell12," & Environment.NewLine &
                "            Civili," & Environment.NewLine &
                "            CoutCompl," & Environment.NewLine &
                "            PrixMoyConc," & Environment.NewLine &
                "            CoefTraiteAT," & Environment.NewLine &
                "            TotCompl," & Environment.NewLine &
                "            Commune," & Environment.NewLine &
                "            CoProd," & Environment.NewLine &
                "            CPostal," & Environment.NewLine &
                "            DaCtle," & Environment.NewLine &
                "            EuroKgLa," & Environment.NewLine &
                "            GrouAli," & Environment.NewLine &
                "            GrouProd," & Environment.NewLine &
                "            LaitAuton," & Environment.NewLine &
                "            Lait12," & Environment.NewLine &
                "            LaitTot," & Environment.NewLine &
                "            LPUFCO," & Environment.NewLine &
                "            LPUFFG," & Environment.NewLine &
                "            LaitVT," & Environment.NewLine &
                "            CellMoyMu," & Environment.NewLine &
                "            CellMoyPri," & Environment.NewLine &
                "            CellMoyT," & Environment.NewLine &
                "            RgMoyLac," & Environment.NewLine &
                "            MMC," & Environment.NewLine &
                "            MSU12," & Environment.NewLine &
                "            NB300T," & Environment.NewLine &
                "            NB800T," & Environment.NewLine &
                "            NB300M," & Environment.NewLine &
                "            NB380M," & Environment.NewLine &
                "            NB800M," & Environment.NewLine &
                "            NB300P," & Environment.NewLine &
                "            NB380P," & Environment.NewLine &
                "            NB800P," & Environment.NewLine &
                "            NbL1C1Vel," & Environment.NewLine &
                "            NbLXC1Vel," & Environment.NewLine &
                "            NbC1Vel," & Environment.NewLine &
                "            NbVTMu," & Environment.NewLine &
                "            NbNC," & Environment.NewLine &
                "            NbTaries," & Environment.NewLine &
                "            NbVP," & Environment.NewLine &
                "            NbVT," & Environment.NewLine &
                "            NiVePri," & Environment.NewLine &
                "            NiVeMu," & Environment.NewLine &
                "            NomPre," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            NumMicro," & Environment.NewLine &
                "            Origine," & Environment.NewLine &
                "            PC300T," & Environment.NewLine &
                "            PC800T," & Environment.NewLine &
                "            PCLI80," & Environment.NewLine &
                "            PCL1," & Environment.NewLine &
                "            PrixLait," & Environment.NewLine &
                "            ProdLaHCon," & Environment.NewLine &
                "            RaceDom," & Environment.NewLine &
                "            RappTrait," & Environment.NewLine &
                "            SectCL," & Environment.NewLine &
                "            TotLaiPri," & Environment.NewLine &
                "            Uree," & Environment.NewLine &
                "            TB12," & Environment.NewLine &
                "            TBmoy," & Environment.NewLine &
                "            TBmoyVelPri," & Environment.NewLine &
                "            CellPriVel," & Environment.NewLine &
                "            DaCes," & Environment.NewLine &
                "            DaCrea," & Environment.NewLine &
                "            TotDurLact," & Environment.NewLine &
                "            TP12," & Environment.NewLine &
                "            TPmoy," & Environment.NewLine &
                "            TPmoyVelPri," & Environment.NewLine &
                "            PerTraite," & Environment.NewLine &
                "            ValEnergFour," & Environment.NewLine &
                "            ZoneCL," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Adresse," & Environment.NewLine &
                "            @Adresse2," & Environment.NewLine &
                "            @NivEtA," & Environment.NewLine &
                "            @Baisse," & Environment.NewLine &
                "            @MG12," & Environment.NewLine &
                "            @MP12," & Environment.NewLine &
                "            @CeKgLa," & Environment.NewLine &
                "            @Cell12," & Environment.NewLine &
                "            @Civili," & Environment.NewLine &
                "            @CoutCompl," & Environment.NewLine &
                "            @PrixMoyConc," & Environment.NewLine &
                "            @CoefTraiteAT," & Environment.NewLine &
                "            @TotCompl," & Environment.NewLine &
                "            @Commune," & Environment.NewLine &
                "            @CoProd," & Environment.NewLine &
                "            @CPostal," & Environment.NewLine &
                "            CONVERT(datetime, @DaCtle, 102)," & Environment.NewLine &
                "            @EuroKgLa," & Environment.NewLine &
                "            @GrouAli," & Environment.NewLine &
                "            @GrouProd," & Environment.NewLine &
                "            @LaitAuton," & Environment.NewLine &
                "            @Lait12," & Environment.NewLine &
                "            @LaitTot," & Environment.NewLine &
                "            @LPUFCO," & Environment.NewLine &
                "            @LPUFFG," & Environment.NewLine &
                "            @LaitVT," & Environment.NewLine &
                "            @CellMoyMu," & Environment.NewLine &
                "            @CellMoyPri," & Environment.NewLine &
                "            @CellMoyT," & Environment.NewLine &
                "            @RgMoyLac," & Environment.NewLine &
                "            @MMC," & Environment.NewLine &
                "            @MSU12," & Environment.NewLine &
                "            @NB300T," & Environment.NewLine &
                "            @NB800T," & Environment.NewLine &
                "            @NB300M," & Environment.NewLine &
                "            @NB380M," & Environment.NewLine &
                "            @NB800M," & Environment.NewLine &
                "            @NB300P," & Environment.NewLine &
                "            @NB380P," & Environment.NewLine &
                "            @NB800P," & Environment.NewLine &
                "            @NbL1C1Vel," & Environment.NewLine &
                "            @NbLXC1Vel," & Environment.NewLine &
                "            @NbC1Vel," & Environment.NewLine &
                "            @NbVTMu," & Environment.NewLine &
                "            @NbNC," & Environment.NewLine &
                "            @NbTaries," & Environment.NewLine &
                "            @NbVP," & Environment.NewLine &
                "            @NbVT," & Environment.NewLine &
                "            @NiVePri," & Environment.NewLine &
                "            @NiVeMu," & Environment.NewLine &
                "            @NomPre," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            @NumMicro," & Environment.NewLine &
                "            @Origine," & Environment.NewLine &
                "            @PC300T," & Environment.NewLine &
                "            @PC800T," & Environment.NewLine &
                "            @PCLI80," & Environment.NewLine &
                "            @PCL1," & Environment.NewLine &
                "            @PrixLait," & Environment.NewLine &
                "            @ProdLaHCon," & Environment.NewLine &
                "            @RaceDom," & Environment.NewLine &
                "            @RappTrait," & Environment.NewLine &
                "            @SectCL," & Environment.NewLine &
                "            @TotLaiPri," & Environment.NewLine &
                "            @Uree," & Environment.NewLine &
                "            @TB12," & Environment.NewLine &
                "            @TBmoy," & Environment.NewLine &
                "            @TBmoyVelPri," & Environment.NewLine &
                "            @CellPriVel," & Environment.NewLine &
                "            CONVERT(datetime, @DaCes, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @DaCrea, 102)," & Environment.NewLine &
                "            @TotDurLact," & Environment.NewLine &
                "            @TP12," & Environment.NewLine &
                "            @TPmoy," & Environment.NewLine &
                "            @TPmoyVelPri," & Environment.NewLine &
                "            @PerTraite," & Environment.NewLine &
                "            @ValEnergFour," & Environment.NewLine &
                "            @ZoneCL," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            @Departement)" & Environment.NewLine &
                Environment.NewLine &
                "END")

            ' update sp belterex.sp_SPTBCH_V_CL_REFLET_H
            EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET_H" & Environment.NewLine &
                "       @Adresse varchar(30)," & Environment.NewLine &
                "       @Adresse2 varchar(30)," & Environment.NewLine &
                "       @NivEtA int," & Environment.NewLine &
                "       @Baisse int," & Environment.NewLine &
                "       @MG12 decimal(7, 1)," & Environment.NewLine &
                "       @MP12 decimal(7, 1)," & Environment.NewLine &
                "       @CeKgLa int," & Environment.NewLine &
                "       @Cell12 int," & Environment.NewLine &
                "       @Civili varchar(4)," & Environment.NewLine &
                "       @CoutCompl decimal(8, 3)," & Environment.NewLine &
                "       @PrixMoyConc decimal(8, 3)," & Environment.NewLine &
                "       @CoefTraiteAT varchar(255)," & Environment.NewLine &
                "       @TotCompl int," & Environment.NewLine &
                "       @Commune varchar(30)," & Environment.NewLine &
                "       @CoProd int," & Environment.NewLine &
                "       @CPostal varchar(5)," & Environment.NewLine &
                "       @DaCtle varchar(10)," & Environment.NewLine &
                "       @EuroKgLa int," & Environment.NewLine &
                "       @GrouAli varchar(2)," & Environment.NewLine &
                "       @GrouProd varchar(2)," & Environment.NewLine &
                "       @LaitAuton decimal(4, 1)," & Environment.NewLine &
                "       @Lait12 decimal(7, 1)," & Environment.NewLine &
                "       @LaitTot decimal(5, 1)," & Environment.NewLine &
                "       @LPUFCO decimal(5, 1)," & Environment.NewLine &
                "       @LPUFFG decimal(5, 1)," & Environment.NewLine &
                "       @LaitVT decimal(3, 1)," & Environment.NewLine &
                "       @CellMoyMu int," & Environment.NewLine &
                "       @CellMoyPri int," & Environment.NewLine &
                "       @CellMoyT int," & Environment.NewLine &
                "       @RgMoyLac decimal(2, 1)," & Environment.NewLine &
                "       @MMC decimal(3, 1)," & Environment.NewLine &
                "       @MSU12 decimal(5, 1)," & Environment.NewLine &
                "       @NB300T int," & Environment.NewLine &
                "       @NB800T int," & Environment.NewLine &
                "       @NB300M int," & Environment.NewLine &
                "       @NB380M int," & Environment.NewLine &
                "       @NB800M int," & Environment.NewLine &
                "       @NB300P int," & Environment.NewLine &
                "       @NB380P int," & Environment.NewLine &
                "       @NB800P int," & Environment.NewLine &
                "       @NbL1C1Vel int," & Environment.NewLine &
                "       @NbLXC1Vel int," & Environment.NewLine &
                "       @NbC1Vel int," & Environment.NewLine &
                "       @NbVTMu int," & Environment.NewLine &
                "       @NbNC int," & Environment.NewLine &
                "       @NbTaries int," & Environment.NewLine &
                "       @NbVP int," & Environment.NewLine &
                "       @NbVT int," & Environment.NewLine &
                "       @NiVePri decimal(3, 1)," & Environment.NewLine &
                "       @NiVeMu decimal(3, 1)," & Environment.NewLine &
                "       @NomPre varchar(30)," & Environment.NewLine &
                "       @UL char(13)," & Environment.NewLine &
                "       @NumMicro varchar(3)," & Environment.NewLine &
                "       @Origine varchar(1)," & Environment.NewLine &
                "       @PC300T decimal(5, 2)," & Environment.NewLine &
                "       @PC800T decimal(5, 2)," & Environment.NewLine &
                "       @PCLI80 decimal(5, 2)," & Environment.NewLine &
                "       @PCL1 decimal(5, 2)," & Environment.NewLine &
                "       @PrixLait decimal(8, 3)," & Environment.NewLine &
                "       @ProdLaHCon decimal(4, 1)," & Environment.NewLine &
                "       @RaceDom varchar(2)," & Environment.NewLine &
                "       @RappTrait decimal(3, 2)," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @TotLaiPri decimal(8, 2)," & Environment.NewLine &
                "       @Uree decimal(5, 2)," & Environment.NewLine &
                "       @TB12 decimal(4, 2)," & Environment.NewLine &
                "       @TBmoy decimal(3, 1)," & Environment.NewLine &
                "       @TBmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @CellPriVel decimal(4, 2)," & Environment.NewLine &
                "       @DaCes varchar(10)," & Environment.NewLine &
                "       @DaCrea varchar(10)," & Environment.NewLine &
                "       @TotDurLact int," & Environment.NewLine &
                "       @TP12 decimal(4, 2)," & Environment.NewLine &
                "       @TPmoy decimal(3, 1)," & Environment.NewLine &
                "       @TPmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @PerTraite varchar(255)," & Environment.NewLine &
                "       @ValEnergFour decimal(5, 1)," & Environment.NewLine &
                "       @ZoneCL varchar(2)," & Environment.NewLine &
                "       @Departement char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     INSERT INTO belterex.CL_REFLET_H" & Environment.NewLine &
                "           (Adresse," & Environment.NewLine &
                "            Adresse2," & Environment.NewLine &
                "            NivEtA," & Environment.NewLine &
                "            Baisse," & Environment.NewLine &
                "            MG12," & Environment.NewLine &
                "            MP12," & Environment.NewLine &
                "            CeKgLa," & Environment.NewLine &
                "            Cell12," & Environment.NewLine &
                "            Civili," & Environment.NewLine &
                "            CoutCompl," & Environment.NewLine &
                "            PrixMoyConc," & Environment.NewLine &
                "            CoefTraiteAT," & Environment.NewLine &
                "            TotCompl," & Environment.NewLine &
                "            Commune," & Environment.NewLine &
                "            CoProd," & Environment.NewLine &
                "            CPostal," & Environment.NewLine &
                "            DaCtle," & Environment.NewLine &
                "            EuroKgLa," & Environment.NewLine &
                "            GrouAli," & Environment.NewLine &
                "            GrouProd," & Environment.NewLine &
                "            LaitAuton," & Environment.NewLine &
                "            Lait12," & Environment.NewLine &
                "            LaitTot," & Environment.NewLine &
                "            LPUFCO," & Environment.NewLine &
                "            LPUFFG," & Environment.NewLine &
                "            LaitVT," & Environment.NewLine &
                "            CellMoyMu," & Environment.NewLine &
                "            CellMoyPri," & Environment.NewLine &
                "            CellMoyT," & Environment.NewLine &
                "            RgMoyLac," & Environment.NewLine &
                "            MMC," & Environment.NewLine &
                "            MSU12," & Environment.NewLine &
                "            NB300T," & Environment.NewLine &
                "            NB800T," & Environment.NewLine &
                "            NB300M," & Environment.NewLine &
                "            NB380M," & Environment.NewLine &
                "            NB800M," & Environment.NewLine &
                "            NB300P," & Environment.NewLine &
                "            NB380P," & Environment.NewLine &
                "            NB800P," & Environment.NewLine &
                "            NbL1C1Vel," & Environment.NewLine &
                "            NbLXC1Vel," & Environment.NewLine &
                "            NbC1Vel," & Environment.NewLine &
                "            NbVTMu," & Environment.NewLine &
                "            NbNC," & Environment.NewLine &
                "            NbTaries," & Environment.NewLine &
                "            NbVP," & Environment.NewLine &
                "            NbVT," & Environment.NewLine &
                "            NiVePri," & Environment.NewLine &
                "            NiVeMu," & Environment.NewLine &
                "            NomPre," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            NumMicro," & Environment.NewLine &
                "            Origine," & Environment.NewLine &
                "            PC300T," & Environment.NewLine &
                "            PC800T," & Environment.NewLine &
                "            PCLI80," & Environment.NewLine &
                "            PCL1," & Environment.NewLine &
                "            PrixLait," & Environment.NewLine &
                "            ProdLaHCon," & Environment.NewLine &
                "            RaceDom," & Environment.NewLine &
                "            RappTrait," & Environment.NewLine &
                "            SectCL," & Environment.NewLine &
                "            TotLaiPri," & Environment.NewLine &
                "            Uree," & Environment.NewLine &
                "            TB12," & Environment.NewLine &
                "            TBmoy," & Environment.NewLine &
                "            TBmoyVelPri," & Environment.NewLine &
                "            CellPriVel," & Environment.NewLine &
                "            DaCes," & Environment.NewLine &
                "            DaCrea," & Environment.NewLine &
                "            TotDurLact," & Environment.NewLine &
                "            TP12," & Environment.NewLine &
                "            TPmoy," & Environment.NewLine &
                "            TPmoyVelPri," & Environment.NewLine &
                "            PerTraite," & Environment.NewLine &
                "            ValEnergFour," & Environment.NewLine &
                "            ZoneCL," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Adresse," & Environment.NewLine &
                "            @Adresse2," & Environment.NewLine &
                "            @NivEtA," & Environment.NewLine &
                "            @Baisse," & Environment.NewLine &
                "            @MG12," & Environment.NewLine &
                "            @MP12," & Environment.NewLine &
                "            @CeKgLa," & Environment.NewLine &
                "            @Cell12," & Environment.NewLine &
                "            @Civili," & Environment.NewLine &
                "            @CoutCompl," & Environment.NewLine &
                "            @PrixMoyConc," & Environment.NewLine &
                "            @CoefTraiteAT," & Environment.NewLine &
                "            @TotCompl," & Environment.NewLine &
                "            @Commune," & Environment.NewLine &
                "            @CoProd," & Environment.NewLine &
                "            @CPostal," & Environment.NewLine &
                "            CONVERT(datetime, @DaCtle, 102)," & Environment.NewLine &
                "            @EuroKgLa," & Environment.NewLine &
                "            @GrouAli," & Environment.NewLine &
                "            @GrouProd," & Environment.NewLine &
                "            @LaitAuton," & Environment.NewLine &
                "            @Lait12," & Environment.NewLine &
                "            @LaitTot," & Environment.NewLine &
                "            @LPUFCO," & Environment.NewLine &
                "            @LPUFFG," & Environment.NewLine &
                "            @LaitVT," & Environment.NewLine &
                "            @CellMoyMu," & Environment.NewLine &
                "            @CellMoyPri," & Environment.NewLine &
                "            @CellMoyT," & Environment.NewLine &
                "            @RgMoyLac," & Environment.NewLine &
                "            @MMC," & Environment.NewLine &
                "            @MSU12," & Environment.NewLine &
                "            @NB300T," & Environment.NewLine &
                "            @NB800T," & Environment.NewLine &
                "            @NB300M," & Environment.NewLine &
                "            @NB380M," & Environment.NewLine &
                "            @NB800M," & Environment.NewLine &
                "            @NB300P," & Environment.NewLine &
                "            @NB380P," & Environment.NewLine &
                "            @NB800P," & Environment.NewLine &
                "            @NbL1C1Vel," & Environment.NewLine &
                "            @NbLXC1Vel," & Environment.NewLine &
                "            @NbC1Vel," & Environment.NewLine &
                "            @NbVTMu," & Environment.NewLine &
                "            @NbNC," & Environment.NewLine &
                "            @NbTaries," & Environment.NewLine &
                "            @NbVP," & Environment.NewLine &
                "            @NbVT," & Environment.NewLine &
                "            @NiVePri," & Environment.NewLine &
                "            @NiVeMu," & Environment.NewLine &
                "            @NomPre," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            @NumMicro," & Environment.NewLine &
                "            @Origine," & Environment.NewLine &
                "            @PC300T," & Environment.NewLine &
                "            @PC800T," & Environment.NewLine &
                "            @PCLI80," & Environment.NewLine &
                "            @PCL1," & Environment.NewLine &
                "            @PrixLait," & Environment.NewLine &
                "            @ProdLaHCon," & Environment.NewLine &
                "            @RaceDom," & Environment.NewLine &
                "            @RappTrait," & Environment.NewLine &
                "            @SectCL," & Environment.NewLine &
                "            @TotLaiPri," & Environment.NewLine &
                "            @Uree," & Environment.NewLine &
                "            @TB12," & Environment.NewLine &
                "            @TBmoy," & Environment.NewLine &
                "            @TBmoyVelPri," & Environment.NewLine &
                "            @CellPriVel," & Environment.NewLine &
                "            CONVERT(datetime, @DaCes, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @DaCrea, 102)," & Environment.NewLine &
                "            @TotDurLact," & Environment.NewLine &
                "            @TP12," & Environment.NewLine &
                "            @TPmoy," & Environment.NewLine &
                "            @TPmoyVelPri," & Environment.NewLine &
                "            @PerTraite," & Environment.NewLine &
                "            @ValEnergFour," & Environment.NewLine &
                "            @ZoneCL," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            @Departement)" & Environment.NewLine &
                Environment.NewLine &
                "END")

        End Sub

    End Class

End Namespace
