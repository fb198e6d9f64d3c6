' Upgrades a SQL Server database by queuing SQL batches in FillSqlCommands, for the base updater
' that the constructor sets up with a data worker, a checker and the numbers 10 and 11. The
' batches create stats.TAUREAUX_POTENTIELS and its indexes. They add two read procedures, one
' returning a single row by full key and one returning all rows of a herd ordered by birth date,
' plus a reload procedure. They then alter four existing belterex procedures so each ends by
' executing that reload. The reload truncates the table and rebuilds it from open male movements
' in MVT joined to BOV, then fills the genealogy fields and the two offspring counts. The last
' plain Enqueue runs the reload once, so it depends on the table and procedure that earlier
' batches create.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

	''' <summary>
	''' This class is used to update from 0010 to 0011
	''' </summary>
	Friend NotInheritable Class Version0010To0011Updater
		Inherits BaseSqlServerUpdater

		''' <summary>
		''' New constructor
		''' </summary>
		Public Sub New()
			' The worker comes from BelterexDataWorker.NewInstance and a new BelterexDataChecker
			' is built for each updater. The integers 10 and 11 are passed to the base constructor
			' exactly as written, and FillSqlCommands below supplies the statements.
			MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker, 10, 11)
		End Sub

		''' <summary>
		''' Fills the SqlCommands
		''' </summary>
		Protected Overrides Sub FillSqlCommands()

			' Create TAUREAUX_POTENTIELS table
			EnqueueWithInfo("CREATE TABLE [stats].[TAUREAUX_POTENTIELS] (" & Environment.NewLine &
					  "  [CpBovin] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
					  "  [NumBovin] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
					  "  [CpCheptelPresence] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
					  "  [NumCheptelPresence] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
					  "  [Nom] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
					  "  [DtNaissance] datetime NOT NULL," & Environment.NewLine &
					  "  [TyRaPere] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
					  "  [TyRaMere] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
					  "  [TyRaSujet] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
					  "  [TypeGenealogie] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
					  "  [IndicateurGenCertifie] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
					  "  [NbDescendantsCPB] int CONSTRAINT [DF__TAUREAUX___NbDes__6F41F62E] DEFAULT (0) NOT NULL," & Environment.NewLine &
					  "  [NbDescendantsIPG] int CONSTRAINT [DF__TAUREAUX___NbDes__70361A67] DEFAULT (0) NOT NULL," & Environment.NewLine &
					  "  [DernRefGen] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
					  "  [DernDateRefGen] datetime NULL," & Environment.NewLine &
					  "  CONSTRAINT [TAUREAUX_POTENTIELS_pk] PRIMARY KEY CLUSTERED ([CpBovin], [NumBovin], [CpCheptelPresence], [NumCheptelPresence])" & Environment.NewLine &
					  ")" & Environment.NewLine &
					  "ON [EDE]")
			' The clustered key starts with CpBovin and NumBovin, so sp_getcol_TAUREAUX_POTENTIELS
			' filters on its two trailing columns and then sorts by DtNaissance, the column this
			' index covers. The reload copies DtNaissance from BOV.DtNaissance into a NOT NULL
			' column, so a selected BOV row with a null birth date makes that INSERT fail. A bull
			' gets one row for each herd where it has an MVT row with TDsortie null and Sexe '1'.
			' Two such MVT rows for the same bull and herd would clash on the primary key.
			EnqueueCreateIndex("stats.TAUREAUX_POTENTIELS", "TAUREAUX_POTENTIELS_idx", "DtNaissance", "INDEX")
			' The reload fills NbDescendantsCPB by counting GEN rows whose NumPere and CPNumPere
			' match the bull. The count is computed once per distinct bull and then written to
			' every herd row of that bull. The join is an INNER JOIN and every row is freshly
			' inserted after the TRUNCATE, so a bull with no matching GEN rows keeps the DEFAULT
			' of 0. For example, a bull present in two herds and named as father in 3 GEN rows
			' gets 3 on both rows. COUNT(g.Bovin) ignores rows where Bovin is null.
			EnqueueCreateIndex("stats.TAUREAUX_POTENTIELS", "TAUREAUX_POTENTIELS_idx2", "NbDescendantsCPB", "INDEX")
			' NbDescendantsIPG uses the same pattern, but it matches belterex.BOVIDE on COPAPI and
			' NUPEIP and counts non-null NUNATI values. Because the two counts read different
			' tables, they can differ for the same bull. For example, 3 matching GEN rows and 5
			' matching BOVIDE rows give NbDescendantsCPB 3 and NbDescendantsIPG 5. A bull with no
			' BOVIDE match keeps 0.
			EnqueueCreateIndex("stats.TAUREAUX_POTENTIELS", "TAUREAUX_POTENTIELS_idx3", "NbDescendantsIPG", "INDEX")
			' The column argument is a SQL fragment: a bare name for one column, or a bracketed
			' comma list for a composite index. Both columns are copied from BOV by the reload.
			' The altered sp_SPTBAF_BOV_ANRG first sets them to NULL on every BOV row. It then
			' fills them with NuRefGen and DatRecDemAn from the ANRG row holding the latest
			' DatRecDemAn for that bovine. The HAVING clause drops bovines whose dates are all
			' null, so those keep NULL. The procedure then reloads, so this table reflects the
			' refreshed values. The BOVIDE variant matches on NUNATI and COPAIP and also triggers
			' the reload.
			EnqueueCreateIndex("stats.TAUREAUX_POTENTIELS", "TAUREAUX_POTENTIELS_idx4", "[DernRefGen], [DernDateRefGen]", "INDEX")
			' For bulls with a matching GEN row, the reload copies GEN.IndicateurTypeFiliation and
			' IndEcbCert into these columns, and bulls without one keep NULL. The altered
			' sp_SPTBAF_VS_GEN sets CTranspl to 'N' unless it is 'O' or 'I'; a NULL CTranspl fails
			' both comparisons and is left unchanged. It sets the filiation indicator to 'C' when
			' both parents are known, 'M' when only the mother is known, and 'R' when neither is,
			' so a father-only row keeps its previous value. It then reloads the table.
			' sp_SPGLAF_VS_MVT likewise calls the reload, after its age, first-calving and two
			' stats steps.
			EnqueueCreateIndex("stats.TAUREAUX_POTENTIELS", "TAUREAUX_POTENTIELS_idx5", "[TypeGenealogie], [IndicateurGenCertifie]", "INDEX")

			' Create SP to get TAUREAUX_POTENTIELS
			EnqueueWithInfo("CREATE PROCEDURE stats.sp_get_TAUREAUX_POTENTIELS" & Environment.NewLine &
					  "       @CpBovin char(2)," & Environment.NewLine &
					  "       @NumBovin varchar(12)," & Environment.NewLine &
					  "       @CpCheptelDet char(2)," & Environment.NewLine &
					  "       @NumCheptelDet char(8)" & Environment.NewLine &
					  "AS" & Environment.NewLine &
					  "BEGIN" & Environment.NewLine &
					  Environment.NewLine &
					  "  SELECT *" & Environment.NewLine &
					  "  FROM stats.TAUREAUX_POTENTIELS" & Environment.NewLine &
					  "  WHERE ((CpBovin=@CpBovin) AND (NumBovin=@NumBovin)" & Environment.NewLine &
					  "     AND (CpCheptelPresence=@CpCheptelDet) AND (NumCheptelPresence=@NumCheptelDet));" & Environment.NewLine &
					  Environment.NewLine &
					  "END")

			' Create SP to get TAUREAUX_POTENTIELS of a specified cheptel
			EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_TAUREAUX_POTENTIELS" & Environment.NewLine &
					  "       @CpCheptel char(2)," & Environment.NewLine &
					  "       @NumCheptel char(8)" & Environment.NewLine &
					  "AS" & Environment.NewLine &
					  "BEGIN" & Environment.NewLine &
					  Environment.NewLine &
					  "     SELECT *" & Environment.NewLine &
					  "     FROM stats.TAUREAUX_POTENTIELS" & Environment.NewLine &
					  "     WHERE ((CpCheptelPresence=@CpCheptel) AND (NumCheptelPresence=@NumCheptel))" & Environment.NewLine &
					  "     ORDER BY DtNaissance ASC;" & Environment.NewLine &
					  Environment.NewLine &
					  "END")

			' Create SP to Reload TAUREAUX_POTENTIELS
			EnqueueWithInfo("CREATE PROCEDURE stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine &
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
					  "  WHERE ((mou.TDsortie Is Null) AND (mou.Sexe='1'));" & Environment.NewLine &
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
					  "  /*  !!! UTILISATION DE BOVIDE EN ATTENDANT LA MAJ DE VS_BOV avec info père !!! */" & Environment.NewLine &
					  "  UPDATE tx" & Environment.NewLine &
					  "  SET tx.NbDescendantsIPG=vx.NbVeaux" & Environment.NewLine &
					  "  FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
					  "  INNER JOIN" & Environment.NewLine &
					  "    (SELECT t.CpBovin," & Environment.NewLine &
					  "            t.NumBovin," & Environment.NewLine &
					  "            COUNT(b.NUNATI) AS NbVeaux" & Environment.NewLine &
					  "     FROM (SELECT DISTINCT CpBovin, NumBovin FROM stats.TAUREAUX_POTENTIELS) t" & Environment.NewLine &
					  "     INNER JOIN belterex.BOVIDE b ON (t.CpBovin = b.COPAPI) AND (t.NumBovin = b.NUPEIP)" & Environment.NewLine &
					  "     GROUP BY t.CpBovin, t.NumBovin) vx" & Environment.NewLine &
					  "  ON (tx.CpBovin=vx.CpBovin) AND (tx.NumBovin=vx.NumBovin);" & Environment.NewLine &
					  Environment.NewLine &
					  "END")

			' Update SP to UpdAllBovinFromBelterexAnrg (sp_SPTBAF_BOV_ANRG)
			EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_BOV_ANRG" & Environment.NewLine &
					  "AS" & Environment.NewLine &
					  "BEGIN" & Environment.NewLine &
					  Environment.NewLine &
					  "  UPDATE belterex.BOV" & Environment.NewLine &
					  "  SET belterex.BOV.DernRefGen=NULL," & Environment.NewLine &
					  "      belterex.BOV.DernDateRefGen=NULL;" & Environment.NewLine &
					  Environment.NewLine &
					  "  -- Rempli la dernière référence génétique sur BOV si connue" & Environment.NewLine &
					  "  UPDATE belterex.BOV" & Environment.NewLine &
					  "  SET belterex.BOV.DernRefGen = belterex.ANRG.NuRefGen," & Environment.NewLine &
					  "      belterex.BOV.DernDateRefGen = belterex.ANRG.DatRecDemAn" & Environment.NewLine &
					  "  FROM  ((SELECT belterex.ANRG.CpBovin," & Environment.NewLine &
					  "                 belterex.ANRG.Bovin," & Environment.NewLine &
					  "                 Max(belterex.ANRG.DatRecDemAn) AS MaxDeDatRecDemAn" & Environment.NewLine &
					  "          FROM belterex.ANRG" & Environment.NewLine &
					  "          GROUP BY belterex.ANRG.CpBovin, belterex.ANRG.Bovin" & Environment.NewLine &
					  "          HAVING Max(belterex.ANRG.DatRecDemAn) Is Not Null" & Environment.NewLine &
					  "         ) AS MaxANRG" & Environment.NewLine &
					  "  INNER JOIN belterex.ANRG ON (MaxANRG.CpBovin = belterex.ANRG.CpBovin) AND (MaxANRG.Bovin = belterex.ANRG.Bovin) AND (MaxANRG.MaxDeDatRecDemAn = belterex.ANRG.DatRecDemAn))" & Environment.NewLine &
					  "  INNER JOIN belterex.BOV ON (MaxANRG.Bovin = belterex.BOV.NumBovin) AND (MaxANRG.CpBovin = belterex.BOV.CpBovin);" & Environment.NewLine &
					  Environment.NewLine &
					  "  -- Recharge la liste des taureaux potentiels" & Environment.NewLine &
					  "  EXEC stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine &
					  Environment.NewLine &
					  "END")

			' Update SP to UpdAllBovideFromBelterexAnrg (sp_SPTBAF_BOVIDE_ANRG)
			EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_BOVIDE_ANRG" & Environment.NewLine &
					  "AS" & Environment.NewLine &
					  "BEGIN" & Environment.NewLine &
					  Environment.NewLine &
					  "  UPDATE belterex.BOVIDE" & Environment.NewLine &
					  "  SET belterex.BOVIDE.DernRefGen=NULL," & Environment.NewLine &
					  "      belterex.BOVIDE.DernDateRefGen=NULL;" & Environment.NewLine &
					  Environment.NewLine &
					  "  -- Rempli la dernière référence génétique sur BOVIDE si connue" & Environment.NewLine &
					  "  UPDATE belterex.BOVIDE" & Environment.NewLine &
					  "  SET belterex.BOVIDE.DernRefGen = belterex.ANRG.NuRefGen," & Environment.NewLine &
					  "      belterex.BOVIDE.DernDateRefGen = belterex.ANRG.DatRecDemAn" & Environment.NewLine &
					  "  FROM  ((SELECT belterex.ANRG.CpBovin," & Environment.NewLine &
					  "                 belterex.ANRG.Bovin," & Environment.NewLine &
					  "                 Max(belterex.ANRG.DatRecDemAn) AS MaxDeDatRecDemAn" & Environment.NewLine &
					  "          FROM belterex.ANRG" & Environment.NewLine &
					  "          GROUP BY belterex.ANRG.CpBovin, belterex.ANRG.Bovin" & Environment.NewLine &
					  "          HAVING Max(belterex.ANRG.DatRecDemAn) Is Not Null" & Environment.NewLine &
					  "         ) AS MaxANRG" & Environment.NewLine &
					  "  INNER JOIN belterex.ANRG ON (MaxANRG.CpBovin = belterex.ANRG.CpBovin) AND (MaxANRG.Bovin = belterex.ANRG.Bovin) AND (MaxANRG.MaxDeDatRecDemAn = belterex.ANRG.DatRecDemAn))" & Environment.NewLine &
					  "  INNER JOIN belterex.BOVIDE ON (MaxANRG.Bovin = belterex.BOVIDE.NUNATI) AND (MaxANRG.CpBovin = belterex.BOVIDE.COPAIP);" & Environment.NewLine &
					  Environment.NewLine &
					  "  -- Recharge la liste des taureaux potentiels" & Environment.NewLine &
					  "  EXEC stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine &
					  Environment.NewLine &
					  "END")

			' Update SP to Recalc VmVs (sp_SPGLAF_VS_MVT)
			EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPGLAF_VS_MVT" & Environment.NewLine &
					  "AS" & Environment.NewLine &
					  "BEGIN" & Environment.NewLine &
					  Environment.NewLine &
					  "     /* ######################################## */" & Environment.NewLine &
					  "     /* Age à l'entrée et à la sortie */" & Environment.NewLine &
					  "     SET NOCOUNT ON;" & Environment.NewLine &
					  Environment.NewLine &
					  "     UPDATE belterex.MVT" & Environment.NewLine &
					  "     SET belterex.MVT.AgeEntree = DATEDIFF(day,belterex.MVT.TDNais,belterex.MVT.TDentree);" & Environment.NewLine &
					  Environment.NewLine &
					  "     UPDATE belterex.MVT" & Environment.NewLine &
					  "     SET belterex.MVT.AgeSortie = DATEDIFF(day,belterex.MVT.TDNais,belterex.MVT.TDsortie)" & Environment.NewLine &
					  "     WHERE belterex.MVT.TDsortie IS NOT NULL;" & Environment.NewLine &
					  Environment.NewLine &
					  "     SET NOCOUNT OFF;" & Environment.NewLine &
					  Environment.NewLine &
					  Environment.NewLine &
					  "     /* ######################################## */" & Environment.NewLine &
					  "     /* Date de premier vêlage */" & Environment.NewLine &
					  "     SET NOCOUNT ON;" & Environment.NewLine &
					  Environment.NewLine &
					  "     /* Création d'une table temporaire des premiers vêlages */" & Environment.NewLine &
					  "     SELECT MERE.CpBovin," & Environment.NewLine &
					  "            MERE.NumBovin," & Environment.NewLine &
					  "            Min(VEAU.DtNaissance) AS Min_DANAIS," & Environment.NewLine &
					  "            Min(belterex.FG.DtFinGestation) AS Min_DAFIGE," & Environment.NewLine &
					  "            CONVERT(datetime, NULL) AS DatePremVelage" & Environment.NewLine &
					  "    INTO #DtPremVel" & Environment.NewLine &
					  "    FROM belterex.FG" & Environment.NewLine &
					  "    RIGHT JOIN (belterex.BOV AS MERE" & Environment.NewLine &
					  "    LEFT JOIN BELTEREX.BOV AS VEAU" & Environment.NewLine &
					  "    ON ((MERE.NumBovin = VEAU.NumMere) AND (MERE.CpBovin = VEAU.CpMere)))" & Environment.NewLine &
					  "    ON ((belterex.FG.NumMere = MERE.NumBovin) AND (belterex.FG.CpMere = MERE.CpBovin))" & Environment.NewLine &
					  "    WHERE ((MERE.Sexe='F'))" & Environment.NewLine &
					  "    GROUP BY MERE.NumBovin, MERE.CpBovin;" & Environment.NewLine &
					  Environment.NewLine &
					  "    /* Recherche et stockage de la date minimum de vêlage */" & Environment.NewLine &
					  "    UPDATE #DtPremVel" & Environment.NewLine &
					  "    SET DatePremVelage = min_DAFIGE" & Environment.NewLine &
					  "    WHERE (DATEDIFF(minute,min_DAFIGE,min_DANAIS)>=0 AND (min_DANAIS is not NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
					  Environment.NewLine &
					  "    UPDATE #DtPremVel" & Environment.NewLine &
					  "    SET DatePremVelage = min_DANAIS" & Environment.NewLine &
					  "    WHERE (DATEDIFF(minute,min_DAFIGE,min_DANAIS)<0 AND (min_DANAIS is not NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
					  Environment.NewLine &
					  "    UPDATE #DtPremVel" & Environment.NewLine &
					  "    SET DatePremVelage = min_DANAIS" & Environment.NewLine &
					  "    WHERE ((min_DANAIS is not NULL) AND (min_DAFIGE is NULL));" & Environment.NewLine &
					  Environment.NewLine &
					  "    UPDATE #DtPremVel" & Environment.NewLine &
					  "    SET DatePremVelage = min_DAFIGE" & Environment.NewLine &
					  "    WHERE ((min_DANAIS is NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
					  Environment.NewLine &
					  Environment.NewLine &
					  "    /* Suppression des lignes sans date minimum de vêlage */" & Environment.NewLine &
					  "    DELETE FROM #DtPremVel" & Environment.NewLine &
					  "    WHERE (DatePremVelage is null);" & Environment.NewLine &
					  Environment.NewLine &
					  "    /* Mise à jour de MVT.DatePremVelage */" & Environment.NewLine &
					  "    UPDATE belterex.MVT" & Environment.NewLine &
					  "    SET belterex.MVT.DtPremVelage = #DtPremVel.DatePremVelage" & Environment.NewLine &
					  "    FROM belterex.MVT" & Environment.NewLine &
					  "    INNER JOIN #DtPremVel" & Environment.NewLine &
					  "    ON ((belterex.MVT.Bovin = #DtPremVel.NumBovin) AND (belterex.MVT.CpBovin = #DtPremVel.CpBovin));" & Environment.NewLine &
					  Environment.NewLine &
					  "    SET NOCOUNT OFF;" & Environment.NewLine &
					  Environment.NewLine &
					  Environment.NewLine &
					  "    /* ######################################## */" & Environment.NewLine &
					  "    /* Stat Notifs */" & Environment.NewLine &
					  Environment.NewLine &
					  "    EXEC stats.sp_recalc_stat_notif_MVT;" & Environment.NewLine &
					  Environment.NewLine &
					  Environment.NewLine &
					  "    /* ######################################## */" & Environment.NewLine &
					  "    /* Stat stock N98 */" & Environment.NewLine &
					  Environment.NewLine &
					  "    EXEC stats.sp_Calcul_Etat_Stock_N98;" & Environment.NewLine &
					  Environment.NewLine &
					  Environment.NewLine &
					  "    /* ######################################## */" & Environment.NewLine &
					  "    /* Stat taureaux potentiels */" & Environment.NewLine &
					  Environment.NewLine &
					  "    EXEC stats.sp_Reload_TAUREAUX_POTENTIELS;" & Environment.NewLine &
					  Environment.NewLine &
					  "END")

			' Update SP to Recalc genealogy (sp_SPTBAF_VS_GEN)
			EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_VS_GEN" & Environment.NewLine &
					  "AS" & Environment.NewLine &
					  "BEGIN" & Environment.NewLine &
					  Environment.NewLine &
					  "  UPDATE belterex.GEN SET" & Environment.NewLine &
					  "  belterex.GEN.CTranspl='N'" & Environment.NewLine &
					  "  WHERE ((belterex.GEN.CTranspl<>'O')" & Environment.NewLine &
					  "         AND" & Environment.NewLine &
					  "         (belterex.GEN.CTranspl<>'I'));" & Environment.NewLine &
					  Environment.NewLine &
					  "  UPDATE belterex.GEN SET" & Environment.NewLine &
					  "  belterex.GEN.IndicateurTypeFiliation='C'" & Environment.NewLine &
					  "  WHERE ((belterex.GEN.NumMere IS NOT NULL)" & Environment.NewLine &
					  "         AND" & Environment.NewLine &
					  "         (belterex.GEN.NumPere IS NOT NULL));" & Environment.NewLine &
					  Environment.NewLine &
					  "  UPDATE belterex.GEN SET" & Environment.NewLine &
					  "  belterex.GEN.IndicateurTypeFiliation='M'" & Environment.NewLine &
					  "  WHERE ((belterex.GEN.NumMere IS NOT NULL)" & Environment.NewLine &
					  "         AND" & Environment.NewLine &
					  "         (belterex.GEN.NumPere IS NULL));" & Environment.NewLine &
					  Environment.NewLine &
					  "  UPDATE belterex.GEN SET" & Environment.NewLine &
					  "  belterex.GEN.IndicateurTypeFiliation='R'" & Environment.NewLine &
					  "  WHERE ((belterex.GEN.NumMere IS NULL)" & Environment.NewLine &
					  "         AND" & Environment.NewLine &
					  "         (belterex.GEN.NumPere IS NULL));" & Environment.NewLine &
					  Environment.NewLine &
					  "    /* ######################################## */" & Environment.NewLine &
					  "    /* Stat taureaux potentiels */" & Environment.NewLine &
					  Environment.NewLine &
					  "    EXEC stats.sp_Reload_TAUREAUX_POTENTIELS;" & Environment.NewLine &
					  Environment.NewLine &
					  Environment.NewLine &
					  "END")

			' Adding the content of TAUREAUX_POTENTIELS
			Enqueue("EXEC stats.sp_Reload_TAUREAUX_POTENTIELS;")
		End Sub

	End Class

End Namespace
