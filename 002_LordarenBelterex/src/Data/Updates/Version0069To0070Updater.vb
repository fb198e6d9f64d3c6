' Queues the SQL that moves the database from version 69 to 70 by rebuilding three views.
' V_RVG_ADH_OS is altered in place, V_RVG_ADH_CPB is dropped and recreated, and then
' V_RVG_INFOS_ADH_OS is dropped and recreated. That order matters because the last view reads from
' the first two, so both must already have their new definitions when it is created.
Namespace Lordaren.Belterex.Data.Updates
  Friend NotInheritable Class Version0069To0070Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      ' Hands the base updater a data worker, a checker and the version pair 69 and 70.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 69, 70)
    End Sub

    ''' <summary>
    ''' The first command alters V_RVG_ADH_OS rather than dropping it and keeps it WITH
    ''' SCHEMABINDING, so RVG_CHESTU cannot be changed under it. For each COPACH and NUCHEP pair, it
    ''' counts the RVG_CHESTU rows whose DAFIST is null and takes their earliest and latest DADEST.
    ''' For example, three such rows for one pair give NbAdhesion 3 and a MaxDtAdhesion equal to the
    ''' latest of their dates.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      '----------------------------------------------------------------------------------
      MyBase.EnqueueWithInfo("ALTER VIEW belterex.V_RVG_ADH_OS" & Environment.NewLine &
                             "WITH SCHEMABINDING" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "  SELECT COPACH, NUCHEP," & Environment.NewLine &
                             "         COUNT(*) AS NbAdhesion," & Environment.NewLine &
                             "         MIN(DADEST) AS MinDtAdhesion," & Environment.NewLine &
                             "         MAX(DADEST) AS MaxDtAdhesion" & Environment.NewLine &
                             "  FROM belterex.RVG_CHESTU" & Environment.NewLine &
                             "  WHERE (DAFIST IS NULL)" & Environment.NewLine &
                             "  GROUP BY COPACH, NUCHEP;")

      '----------------------------------------------------------------------------------
      MyBase.EnqueueDropView("belterex.V_RVG_ADH_CPB", True)
      ' Keeps only RVG_CTRCPB rows with a null DFCECB whose type and code match one of two pairs:
      ' C with TR, or R with 57. A row with type C and code 57 is left out. Nothing is grouped, so
      ' a pair with several matching rows comes out several times.
      MyBase.EnqueueWithInfo("CREATE VIEW belterex.V_RVG_ADH_CPB" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "  SELECT c.COPACH," & Environment.NewLine &
                             "  	     c.NUCHEP," & Environment.NewLine &
                             "         c.DACECB," & Environment.NewLine &
                             "         c.TYCECB," & Environment.NewLine &
                             "         c.CRACEC" & Environment.NewLine &
                             "  FROM belterex.RVG_CTRCPB c" & Environment.NewLine &
                             "  WHERE ((((c.TYCECB='C') AND (c.CRACEC='TR'))" & Environment.NewLine &
                             "         OR" & Environment.NewLine &
                             "         ((c.TYCECB='R') AND (c.CRACEC='57')))" & Environment.NewLine &
                             "        AND" & Environment.NewLine &
                             "         (c.DFCECB IS NULL)" & Environment.NewLine &
                             "        );")

      '----------------------------------------------------------------------------------
      MyBase.EnqueueDropView("belterex.V_RVG_INFOS_ADH_OS", True)
      ' Inner joins drop any pair that has no row in V_RVG_DernierDetenteur or no matching holder
      ' in V_RVG_Detenteur. The left join keeps pairs that have no contract, with null contract
      ' columns. A pair with several contract rows appears once per contract. In a view, ORDER BY
      ' is allowed only alongside TOP, and here it only decides which 10000 rows are kept. Queries
      ' against the view get no guaranteed order.
      MyBase.EnqueueWithInfo("CREATE VIEW belterex.V_RVG_INFOS_ADH_OS" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "  SELECT TOP(10000)" & Environment.NewLine &
                             "         adh.COPACH AS CpCheptel," & Environment.NewLine &
                             "  		 adh.NUCHEP AS Cheptel," & Environment.NewLine &
                             "         adr.Civil," & Environment.NewLine &
                             "         adr.Nom," & Environment.NewLine &
                             "         adr.Adresse," & Environment.NewLine &
                             "         adr.Adresse2," & Environment.NewLine &
                             "         adr.CPostal," & Environment.NewLine &
                             "         adr.Commune," & Environment.NewLine &
                             "         adr.Tel1," & Environment.NewLine &
                             "         adr.Tel2," & Environment.NewLine &
                             "         adr.Fax," & Environment.NewLine &
                             "         adr.Courriel," & Environment.NewLine &
                             "         adr.Siren," & Environment.NewLine &
                             "         adh.MaxDtAdhesion AS DtDernAdhOS," & Environment.NewLine &
                             "         adh.NbAdhesion AS NbAdhesionOS," & Environment.NewLine &
                             "         cpb.DACECB AS DtDebCPB," & Environment.NewLine &
                             "         cpb.TYCECB AS TypeContratCPB," & Environment.NewLine &
                             "         cpb.CRACEC AS RaceContratCPB" & Environment.NewLine &
                             "  FROM belterex.V_RVG_ADH_OS adh" & Environment.NewLine &
                             "  INNER JOIN belterex.V_RVG_DernierDetenteur det ON ((adh.COPACH=det.COPACH) AND (adh.NUCHEP=det.NUCHEP))" & Environment.NewLine &
                             "  INNER JOIN belterex.V_RVG_Detenteur adr ON (det.NUDETE=adr.NumDetenteur)" & Environment.NewLine &
                             "  LEFT JOIN belterex.V_RVG_ADH_CPB cpb ON ((adh.COPACH=cpb.COPACH) AND (adh.NUCHEP=cpb.NUCHEP))" & Environment.NewLine &
                             "  ORDER BY adh.NUCHEP;")

    End Sub

  End Class

End Namespace
