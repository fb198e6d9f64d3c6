' Upgrades the SQL Server schema from version 63 to 64 by queuing SQL batches that the base
' updater then runs. FillSqlCommands queues two groups in a fixed order. The first group adds
' table ANRG2, its key, its descriptions and an insert-if-absent procedure. The second group
' rebuilds view V_ANRG so that it merges the older ANRG rows with ANRG2 rows, re-issues the two
' procedures that copy each animal's latest genetic reference onto BOV and BOVIDE, and widens
' DernRefGen on three tables so the longer ANRG2 sample numbers fit.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
''' <summary>
''' Sealed updater that only supplies SQL; connection handling and execution come from
''' BaseSqlServerUpdater.
''' </summary>
Friend NotInheritable Class Version0063To0064Updater
  Inherits BaseSqlServerUpdater

#Region " Constructeur "

  ''' <summary>
  ''' The last two arguments are the schema version this step expects (63) and the version it
  ''' produces (64).
  ''' </summary>
  Public Sub New()
    MyBase.New(BelterexDataWorker.NewInstance, _
               New BelterexDataChecker, _
               63, 64)
  End Sub

#End Region

#Region " Overrides "

  ''' <summary>
  ''' ANRG2 must be created before the view is altered, because the schema-bound view selects from
  ''' belterex.ANRG2 and the ALTER VIEW would fail if the table did not yet exist.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()

    Create_ANRG2()
    Update_ANRG_Elements()

  End Sub

#End Region

#Region " Private "

  ''' <summary>
  ''' Queues the table, primary key, table and column descriptions and the insert procedure for
  ''' ANRG2, in that order, since each later statement names the table.
  ''' </summary>
  Private Sub Create_ANRG2()

    ' ANRG2 has no surrogate key. Every identifying column is NOT NULL so it can join the primary
    ' key, and only the sampling lab and sampling number (LaPrel, NuPrel) may be left empty.
    EnqueueWithInfo("CREATE TABLE belterex.ANRG2 (" & Environment.NewLine & _
                    "  CpBovin char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                    "  Bovin varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                    "  LaEcha char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                    "  NuEcha varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                    "  TypAna char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                    "  DatAna datetime NOT NULL," & Environment.NewLine & _
                    "  LaPrel varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                    "  NuPrel varchar(20) COLLATE French_CI_AS NULL" & Environment.NewLine & _
                    ")" & Environment.NewLine & _
                    "ON BELTEREX")

    ' The six-column key makes a row unique per animal, analysis lab, sample, analysis type and
    ' analysis date. The same sample analysed again on another date or with another type becomes a
    ' separate row.
    EnqueueCreatePrimaryKey("belterex.ANRG2", "ANRG2_pk", "CpBovin, Bovin, LaEcha, NuEcha, TypAna, DatAna", "BELTEREX")

    ' Apostrophes are written doubled, which is the T-SQL escape for a quote inside a string
    ' literal.
    EnqueueAddTableDescription("belterex", "ANRG2", "Prélèvement de sang ou autre tissu sur un animal en vue de l''établissement de ses références génétiques et d''une éventuelle analyse de compatibilité génétique. (A partir de mars 2014)")

    EnqueueAddColumnDescription("belterex", "ANRG2", "CpBovin", "Code pays du bovin")
    EnqueueAddColumnDescription("belterex", "ANRG2", "Bovin", "N° national du bovin")
    EnqueueAddColumnDescription("belterex", "ANRG2", "LaEcha", "Code laboratoire échantillo")
    EnqueueAddColumnDescription("belterex", "ANRG2", "NuEcha", "Numéro échantillon (référence génétique)")
    ' TypAna is char(1) holding the codes 1, 2 or 3, and the view later exposes it unchanged as
    ' TypeRefGen.
    EnqueueAddColumnDescription("belterex", "ANRG2", "TypAna", "Type d''analyse : [1] Groupe Sanguin; [2] Microsatellites; [3] SNP")
    EnqueueAddColumnDescription("belterex", "ANRG2", "DatAna", "Date d''analyse")
    EnqueueAddColumnDescription("belterex", "ANRG2", "LaPrel", "Code laboratoire prélèvement")
    EnqueueAddColumnDescription("belterex", "ANRG2", "NuPrel", "Numéro de prélèvement")

    ' The procedure inserts only when no row with the same six key values exists, and it never
    ' updates. For example, a second call with the same key but a different NuPrel leaves the
    ' first row's LaPrel and NuPrel in place and returns without error.
    EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_ANRG2" & Environment.NewLine & _
                    "       @CpBovin char(2)," & Environment.NewLine & _
                    "       @Bovin varchar(12)," & Environment.NewLine & _
                    "       @LaEcha char(4)," & Environment.NewLine & _
                    "       @NuEcha varchar(20)," & Environment.NewLine & _
                    "       @TypAna char(1)," & Environment.NewLine & _
                    "       @DatAna datetime," & Environment.NewLine & _
                    "       @LaPrel varchar(4)," & Environment.NewLine & _
                    "       @NuPrel varchar(20)" & Environment.NewLine & _
                    "AS" & Environment.NewLine & _
                    "BEGIN" & Environment.NewLine & Environment.NewLine & _
                    "     IF NOT EXISTS(SELECT * FROM belterex.ANRG2" & Environment.NewLine & _
                    "                   WHERE CpBovin=@CpBovin" & Environment.NewLine & _
                    "                     AND Bovin=@Bovin" & Environment.NewLine & _
                    "                     AND LaEcha=@LaEcha" & Environment.NewLine & _
                    "                     AND NuEcha=@NuEcha" & Environment.NewLine & _
                    "                     AND TypAna=@TypAna" & Environment.NewLine & _
                    "                     AND DatAna=@DatAna)" & Environment.NewLine & Environment.NewLine & _
                    "     BEGIN" & Environment.NewLine & Environment.NewLine & _
                    "       INSERT INTO belterex.ANRG2" & Environment.NewLine & _
                    "           (CpBovin," & Environment.NewLine & _
                    "            Bovin," & Environment.NewLine & _
                    "            LaEcha," & Environment.NewLine & _
                    "            NuEcha," & Environment.NewLine & _
                    "            TypAna," & Environment.NewLine & _
                    "            DatAna," & Environment.NewLine & _
                    "            LaPrel," & Environment.NewLine & _
                    "            NuPrel)" & Environment.NewLine & _
                    "       VALUES" & Environment.NewLine & _
                    "           (@CpBovin," & Environment.NewLine & _
                    "            @Bovin," & Environment.NewLine & _
                    "            @LaEcha," & Environment.NewLine & _
                    "            @NuEcha," & Environment.NewLine & _
                    "            @TypAna," & Environment.NewLine & _
                    "            @DatAna," & Environment.NewLine & _
                    "            @LaPrel," & Environment.NewLine & _
                    "            @NuPrel);" & Environment.NewLine & Environment.NewLine & _
                    "     END" & Environment.NewLine & Environment.NewLine & _
                    "END ")


  End Sub

  ''' <summary>
  ''' Rebuilds V_ANRG to include ANRG2, re-issues the two procedures that read it, then widens the
  ''' DernRefGen columns those procedures fill.
  ''' </summary>
  Private Sub Update_ANRG_Elements()

    ' The first branch is an anti-join: the LEFT JOIN with "nv.NumBovin IS NULL" keeps only ANRG
    ' rows that have a NuRefGen and are not listed in TMP_ANRG_NONVALIDE. The second branch takes
    ' every ANRG2 row unfiltered, renaming LaEcha, DatAna, TypAna and NuEcha to the same output
    ' names. UNION, rather than UNION ALL, drops rows that are identical across all six columns.
    ' SCHEMABINDING stops the bound tables from being altered while the view exists.
    EnqueueWithInfo("ALTER VIEW belterex.V_ANRG" & Environment.NewLine & _
                    "WITH SCHEMABINDING" & Environment.NewLine & _
                    "AS" & Environment.NewLine & _
                    "  SELECT a.CpBovin," & Environment.NewLine & _
                    "         a.Bovin," & Environment.NewLine & _
                    "         a.CodLabo AS Laboratoire," & Environment.NewLine & _
                    "         a.DatRecDemAn AS DtRefGen," & Environment.NewLine & _
                    "         a.TypRefG AS TypeRefGen," & Environment.NewLine & _
                    "         a.NuRefGen AS NumRefGen" & Environment.NewLine & _
                    "  FROM belterex.ANRG a" & Environment.NewLine & _
                    "  LEFT JOIN belterex.TMP_ANRG_NONVALIDE nv" & Environment.NewLine & _
                    "  ON ((a.CpBovin=nv.CpBovin) AND (a.Bovin=nv.NumBovin) AND(a.NuRefGen=nv.NuRefGen))" & Environment.NewLine & _
                    "  WHERE nv.NumBovin IS NULL AND a.NuRefGen IS NOT NULL" & Environment.NewLine & _
                    "UNION" & Environment.NewLine & _
                    "  SELECT a2.CpBovin," & Environment.NewLine & _
                    "  " & vbTab & "     a2.Bovin," & Environment.NewLine & _
                    "         a2.LaEcha AS Laboratoire," & Environment.NewLine & _
                    "         a2.DatAna AS DtRefGen," & Environment.NewLine & _
                    "         a2.TypAna AS TypeRefGen," & Environment.NewLine & _
                    "         a2.NuEcha AS NumRefGen" & Environment.NewLine & _
                    "  FROM belterex.ANRG2 a2;")

    ' The procedure first clears the reference on every BOV row, so animals with no dated row in
    ' V_ANRG end up NULL. It then writes, per animal, the row carrying the maximum DtRefGen. For
    ' example, an animal with rows dated D1 < D2 receives the NumRefGen of the D2 row. If two rows
    ' share the maximum date, both match the join and the query does not decide which value is
    ' kept.
    EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_BOV_ANRG" & Environment.NewLine & _
                    "AS" & Environment.NewLine & _
                    "BEGIN" & Environment.NewLine & Environment.NewLine & _
                    "  UPDATE belterex.BOV" & Environment.NewLine & _
                    "  SET DernRefGen=NULL," & Environment.NewLine & _
                    "      DernDateRefGen=NULL;" & Environment.NewLine & Environment.NewLine & _
                    "  -- Rempli la dernière référence génétique sur BOV si connue" & Environment.NewLine & _
                    "  UPDATE b" & Environment.NewLine & _
                    "  SET b.DernRefGen = a.NumRefGen," & Environment.NewLine & _
                    "      b.DernDateRefGen = a.DtRefGen" & Environment.NewLine & _
                    "  FROM  ((SELECT CpBovin," & Environment.NewLine & _
                    "                 Bovin," & Environment.NewLine & _
                    "                 Max(DtRefGen) AS MaxDtRefGen" & Environment.NewLine & _
                    "          FROM belterex.V_ANRG" & Environment.NewLine & _
                    "          GROUP BY CpBovin, Bovin" & Environment.NewLine & _
                    "          HAVING Max(DtRefGen) Is Not Null" & Environment.NewLine & _
                    "         ) AS MaxANRG" & Environment.NewLine & _
                    "  INNER JOIN belterex.V_ANRG a ON (MaxANRG.CpBovin = a.CpBovin) AND (MaxANRG.Bovin = a.Bovin) AND (MaxANRG.MaxDtRefGen = a.DtRefGen))" & Environment.NewLine & _
                    "  INNER JOIN belterex.BOV b ON (MaxANRG.Bovin = b.NumBovin) AND (MaxANRG.CpBovin = b.CpBovin);" & Environment.NewLine & Environment.NewLine & _
                    "  -- Recharge la liste des taureaux potentiels" & Environment.NewLine & _
                    "  EXEC stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine & Environment.NewLine & _
                    "END")

    ' Same logic as the BOV procedure, applied to BOVIDE, whose animal columns are NUNATI and
    ' COPAIP instead of NumBovin and CpBovin.
    EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_BOVIDE_ANRG" & Environment.NewLine & _
                    "AS" & Environment.NewLine & _
                    "BEGIN" & Environment.NewLine & Environment.NewLine & _
                    "  UPDATE belterex.BOVIDE" & Environment.NewLine & _
                    "  SET DernRefGen=NULL," & Environment.NewLine & _
                    "      DernDateRefGen=NULL;" & Environment.NewLine & Environment.NewLine & _
                    "  -- Rempli la dernière référence génétique sur BOVIDE si connue" & Environment.NewLine & _
                    "  UPDATE b" & Environment.NewLine & _
                    "  SET b.DernRefGen = a.NumRefGen," & Environment.NewLine & _
                    "      b.DernDateRefGen = a.DtRefGen" & Environment.NewLine & _
                    "  FROM  ((SELECT CpBovin," & Environment.NewLine & _
                    "                 Bovin," & Environment.NewLine & _
                    "                 Max(DtRefGen) AS MaxDeDtRefGen" & Environment.NewLine & _
                    "          FROM belterex.V_ANRG" & Environment.NewLine & _
                    "          GROUP BY CpBovin, Bovin" & Environment.NewLine & _
                    "          HAVING Max(DtRefGen) Is Not Null" & Environment.NewLine & _
                    "         ) AS MaxANRG" & Environment.NewLine & _
                    "  INNER JOIN belterex.V_ANRG a ON (MaxANRG.CpBovin = a.CpBovin) AND (MaxANRG.Bovin = a.Bovin) AND (MaxANRG.MaxDeDtRefGen = a.DtRefGen))" & Environment.NewLine & _
                    "  INNER JOIN belterex.BOVIDE b ON (MaxANRG.Bovin = b.NUNATI) AND (MaxANRG.CpBovin = b.COPAIP);" & Environment.NewLine & Environment.NewLine & _
                    "  -- Recharge la liste des taureaux potentiels" & Environment.NewLine & _
                    "  EXEC stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine & Environment.NewLine & _
                    "END")

    ' SQL Server refuses ALTER COLUMN on a column used by an index, so the index is dropped first
    ' and recreated on the same columns afterwards.
    EnqueueDropIndex("belterex.BOV", "BOV_idx7", False)
    ' The width of varchar(20) matches NuEcha, which now reaches DernRefGen through NumRefGen. No
    ' NULL or NOT NULL is stated here, so nullability falls back to the session default, while the
    ' procedures above rely on DernRefGen accepting NULL.
    Enqueue("ALTER TABLE belterex.BOV ALTER COLUMN DernRefGen varchar(20);")
    EnqueueCreateIndex("belterex.BOV", "BOV_idx7", "DernRefGen, DernDateRefGen", "INDEX")

    ' Same drop, widen and recreate sequence for BOVIDE, which the BOVIDE procedure fills from the
    ' same view.
    EnqueueDropIndex("belterex.BOVIDE", "BOVIDE_idx6", False)
    Enqueue("ALTER TABLE belterex.BOVIDE ALTER COLUMN DernRefGen varchar(20);")
    EnqueueCreateIndex("belterex.BOVIDE", "BOVIDE_idx6", "DernRefGen, DernDateRefGen", "INDEX")

    ' TAUREAUX_POTENTIELS is widened in the same way, because the reload procedure called by both
    ' procedures fills it.
    EnqueueDropIndex("stats.TAUREAUX_POTENTIELS", "TAUREAUX_POTENTIELS_idx4", False)
    Enqueue("ALTER TABLE stats.TAUREAUX_POTENTIELS ALTER COLUMN DernRefGen varchar(20);")
    EnqueueCreateIndex("stats.TAUREAUX_POTENTIELS", "TAUREAUX_POTENTIELS_idx4", "DernRefGen, DernDateRefGen", "INDEX")

  End Sub

#End Region

End Class
End Namespace
