' Moves the database from version 52 to 53 by redefining two views and two stored procedures that
' read them. The constructor fixes the worker, the checker and the version pair for the base SQL
' Server updater. FillSqlCommands, a protected override left for the base class to call, passes
' four scripts to EnqueueWithInfo, one call per object. Both views expose the same 24 columns in
' the same order: one is built from INTER_SERVICES.dbo.TIERS, the other from RVG tables. Each
' procedure reads one of these views.
Namespace Lordaren.Belterex.Data.Updates
   Friend NotInheritable Class Version0052To0053Updater
      Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

      Public Sub New()
         ' 52 and 53 are the source and target versions; the worker and checker are built the same
         ' way as in Version0051To0052Updater.
         MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 52, 53)
      End Sub

      ''' <summary>
      ''' Each ALTER VIEW or ALTER PROCEDURE gets its own EnqueueWithInfo call because SQL Server
      ''' requires either statement to be the first in its batch. None of the four scripts adds a GO
      ''' or a second statement.
      ''' </summary>
      Protected Overrides Sub FillSqlCommands()
         ' For each NumeroTiers of TypeTiers '1', keeps only the TIERS row or rows with the latest
         ' DtDebActivite: MaxDet finds that date, and the join back to TIERS picks the rows
         ' carrying it. For example, a NumeroTiers with one earlier and one later start date
         ' yields only the later row, while two rows sharing the latest date both come back. MAX
         ' skips NULL dates. A NumeroTiers whose dates are all NULL gets a NULL maximum that the
         ' equality join never matches, so it drops out of the view.
         EnqueueWithInfo("ALTER VIEW belterex.V_CheptelAsTiers_DernierDet" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT Chept.TypeTiers," & Environment.NewLine &
                         "         Chept.NumeroTiers," & Environment.NewLine &
                         "         Chept.ExternalTableId," & Environment.NewLine &
                         "         Chept.Denomination," & Environment.NewLine &
                         "         Chept.DenominationCourte," & Environment.NewLine &
                         "         Chept.Destinataire1," & Environment.NewLine &
                         "         Chept.Destinataire2," & Environment.NewLine &
                         "         Chept.ComplAdresse," & Environment.NewLine &
                         "         Chept.AdresseVoie," & Environment.NewLine &
                         "         Chept.DistribSpeciale," & Environment.NewLine &
                         "         Chept.CPostal," & Environment.NewLine &
                         "         Chept.Commune," & Environment.NewLine &
                         "         Chept.Pays," & Environment.NewLine &
                         "         Chept.Tel1," & Environment.NewLine &
                         "         Chept.Tel2," & Environment.NewLine &
                         "         Chept.Fax," & Environment.NewLine &
                         "         Chept.Mail," & Environment.NewLine &
                         "         Chept.NumDetenteur," & Environment.NewLine &
                         "         Chept.CodeOctave," & Environment.NewLine &
                         "         Chept.Siren," & Environment.NewLine &
                         "         Chept.Numagrin," & Environment.NewLine &
                         "         Chept.DtDebActivite," & Environment.NewLine &
                         "         Chept.DtFinActivite," & Environment.NewLine &
                         "         Chept.CategorieCheptelBovin" & Environment.NewLine &
                         "        FROM ((SELECT innerChep.NumeroTiers," & Environment.NewLine &
                         "                     Max(innerChep.DtDebActivite) AS MaxDeDtDebActivite" & Environment.NewLine &
                         "              FROM INTER_SERVICES.dbo.TIERS innerChep" & Environment.NewLine &
                         "              WHERE innerChep.TypeTiers='1'" & Environment.NewLine &
                         "              GROUP BY innerChep.NumeroTiers) AS MaxDet" & Environment.NewLine &
                         "        INNER JOIN INTER_SERVICES.dbo.TIERS Chept" & Environment.NewLine &
                         "        ON (MaxDet.NumeroTiers = Chept.NumeroTiers) AND (MaxDet.MaxDeDtDebActivite = Chept.DtDebActivite) AND (Chept.TypeTiers='1'));")
         ' Maps RVG_NUCHEP rows, joined to V_RVG_DERNIERDETENTEUR on COPACH and NUCHEP and to
         ' V_RVG_PERSID on NUDETE, onto the column names of V_CheptelAsTiers_DernierDet. Columns
         ' with no RVG source are filled with NULL, or with the constants 16 for TypeTiers and
         ' 'FRANCE' for Pays. WITH SCHEMABINDING needs the two-part names used here and blocks
         ' changes to the referenced objects that would affect the view. The name columns join
         ' SICIVI and NORASO with a space and trim only the right end, so SICIVI 'A' with NORASO
         ' NULL gives 'A', while NULL with 'B' gives ' B'.
         EnqueueWithInfo("ALTER VIEW belterex.V_RVG_CheptelAsTiers" & Environment.NewLine &
                         "WITH SCHEMABINDING" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT 16 AS TypeTiers," & Environment.NewLine &
                         "         Chep.NUCHEP AS NumeroTiers," & Environment.NewLine &
                         "         NULL AS ExternalTableId," & Environment.NewLine &
                         "         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS Denomination," & Environment.NewLine &
                         "         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS DenominationCourte," & Environment.NewLine &
                         "         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS Destinataire1," & Environment.NewLine &
                         "         NULL AS Destinataire2," & Environment.NewLine &
                         "         NULL AS ComplAdresse," & Environment.NewLine &
                         "         Det.ADRES1 AS AdresseVoie," & Environment.NewLine &
                         "         Det.ADRES2 AS DistribSpeciale," & Environment.NewLine &
                         "         Det.COPOST AS CPostal," & Environment.NewLine &
                         "         Det.Commune AS Commune," & Environment.NewLine &
                         "         'FRANCE' AS Pays," & Environment.NewLine &
                         "         Det.NUTELE AS Tel1," & Environment.NewLine &
                         "         NULL AS Tel2," & Environment.NewLine &
                         "         NULL AS Fax," & Environment.NewLine &
                         "         NULL AS Mail," & Environment.NewLine &
                         "         ChCo.NUDETE AS NumDetenteur," & Environment.NewLine &
                         "         NULL AS CodeOctave," & Environment.NewLine &
                         "         Det.NUSIPE AS Siren," & Environment.NewLine &
                         "         NULL AS Numagrin," & Environment.NewLine &
                         "         ChCo.DADECO AS DtDebActivite," & Environment.NewLine &
                         "         ChCo.DAFICO AS DtFinActivite," & Environment.NewLine &
                         "         NULL AS CategorieCheptelBovin" & Environment.NewLine &
                         "  FROM belterex.RVG_NUCHEP AS Chep" & Environment.NewLine &
                         "  INNER JOIN belterex.V_RVG_DERNIERDETENTEUR AS ChCo" & Environment.NewLine &
                         "  ON ((Chep.COPACH = ChCo.COPACH) AND (Chep.NUCHEP = ChCo.NUCHEP))" & Environment.NewLine &
                         "  INNER JOIN belterex.V_RVG_PERSID AS Det" & Environment.NewLine &
                         "  ON (ChCo.NUDETE = Det.NUPERS);")
         ' Returns every column of V_RVG_CheptelAsTiers for one NumeroTiers, or no row when
         ' nothing matches. A longer value passed for the varchar(16) parameter is cut to its
         ' first 16 characters before the comparison.
         EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_V_RVG_CheptelAsTiers" & Environment.NewLine &
                         "       @NumeroTiers varchar(16)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  SELECT * FROM belterex.V_RVG_CheptelAsTiers" & Environment.NewLine &
                         "  WHERE (NumeroTiers=@NumeroTiers);" & Environment.NewLine &
                         Environment.NewLine &
                         "END")
         ' Returns V_CheptelAsTiers_DernierDet rows whose NumeroTiers appears as Cheptel in
         ' V_ELEVEURS_ACTIF, filtered with LIKE on Cheptel and Productions, so both varchar(3)
         ' parameters act as patterns. For example, '01%' keeps Cheptel values starting with 01,
         ' while '01' matches only that exact value. With @bTestRattachementOctave at 0 the Octave
         ' bits are ignored. Otherwise, @bEstRattachementOctave at 1 keeps rows with a CodeOctave
         ' and at 0 keeps rows without one. A NULL test flag fails the IF and takes the ELSE
         ' branch, where a NULL @bEstRattachementOctave matches no row.
         EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_Cheptels_Actifs" & Environment.NewLine &
                         "       @Departement varchar(3)," & Environment.NewLine &
                         "       @Production varchar(3)," & Environment.NewLine &
                         "       @bTestRattachementOctave bit," & Environment.NewLine &
                         "       @bEstRattachementOctave bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "       IF (@bTestRattachementOctave=0)" & Environment.NewLine &
                         "          BEGIN" & Environment.NewLine &
                         "               SELECT ch.*" & Environment.NewLine &
                         "               FROM belterex.V_ELEVEURS_ACTIF a" & Environment.NewLine &
                         "               INNER JOIN belterex.V_CheptelAsTiers_DernierDet ch" & Environment.NewLine &
                         "               ON (a.Cheptel = ch.NumeroTiers)" & Environment.NewLine &
                         "               WHERE ((a.Cheptel LIKE @Departement)" & Environment.NewLine &
                         "                  AND (a.Productions LIKE @Production))" & Environment.NewLine &
                         "          END" & Environment.NewLine &
                         "       ELSE" & Environment.NewLine &
                         "          BEGIN" & Environment.NewLine &
                         "               SELECT ch.*" & Environment.NewLine &
                         "               FROM belterex.V_ELEVEURS_ACTIF a" & Environment.NewLine &
                         "               INNER JOIN belterex.V_CheptelAsTiers_DernierDet ch" & Environment.NewLine &
                         "               ON (a.Cheptel = ch.NumeroTiers)" & Environment.NewLine &
                         "               WHERE ((a.Cheptel LIKE @Departement)" & Environment.NewLine &
                         "                  AND (a.Productions LIKE @Production)" & Environment.NewLine &
                         "                  AND (((@bEstRattachementOctave=1) AND (ch.CodeOctave IS NOT NULL))" & Environment.NewLine &
                         "                       OR" & Environment.NewLine &
                         "                       ((@bEstRattachementOctave=0) AND (ch.CodeOctave IS NULL)))" & Environment.NewLine &
                         "                     )" & Environment.NewLine &
                         "          END" & Environment.NewLine &
                         Environment.NewLine &
                         "END")
      End Sub

   End Class
End Namespace
