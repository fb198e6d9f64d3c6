' Replaces the bodies of two existing ede stored procedures that list farms still awaiting a
' mailing: active OC farms whose Indic is not NULL, and active pig farms. Each procedure first
' gathers ede.EDI_HISTO mailings of the chosen kinds (type 1 when @SearchMasse is 1, type 2 when
' @SearchPonct is 1), within an inclusive CdEdition range and one CdAnnee. It then keeps only
' farms with no such mailing. Finally it returns their belterex.V_CheptelAsTiers_DernierDet rows,
' filtered by a department pattern and sorted by TypeTiers then NumeroTiers. The constructor hands
' the base updater its worker, its checker and the numbers 61 and 62, and FillSqlCommands queues
' the two scripts through EnqueueWithInfo.
Namespace Lordaren.Elevage.Data.Updates

  ''' <summary>
  ''' Being Friend, it can be reached only inside its assembly. It holds no state of its own: it
  ''' adds only constructor arguments and the queued SQL to BaseSqlServerUpdater.
  ''' </summary>
  Friend NotInheritable Class Version0061To0062Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      ' The worker comes from EdeDataWorker.NewInstance and each updater creates its own
      ' EdeDataChecker. The pair 61, 62 lines up with the 62, 63 passed by the next updater, so
      ' the second number of one is the first of the following.
      MyBase.New(EdeDataWorker.NewInstance,
                 New EdeDataChecker,
                 61,
                 62)

    End Sub

    ''' <summary>
    ''' Both scripts use ALTER PROCEDURE, so each procedure must already exist in the database; the
    ''' statement fails on a missing one instead of creating it. Neither procedure calls the other,
    ''' so their relative order does not matter to the SQL.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()


      ' Every line ends with Environment.NewLine because the body holds -- comments: without the
      ' break, the -- before the CTE list would also swallow the WITH and everything after it.
      ' With @SearchMasse and @SearchPonct both 0 no mailing is selected, so no farm is hidden;
      ' the same happens when @idEditDeb exceeds @idEditFin. With @idEditDeb 5 and @idEditFin 8,
      ' mailings 5 to 8 count. When @OnlyI1SansI2 is 0 or NULL every remaining farm passes; when
      ' it is 1, only farms with a V_REPOC_I1_SEUL row dated in the period stay. @Departement goes
      ' through LIKE, so '35%' matches tiers starting with 35.
      EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_OC_actifs" & Environment.NewLine &
        "      @idEditDeb int," & Environment.NewLine &
        "      @idEditFin int," & Environment.NewLine &
        "      @Departement varchar(3)," & Environment.NewLine &
        "      @SearchMasse bit," & Environment.NewLine &
        "      @SearchPonct bit," & Environment.NewLine &
        "      @CdAnnee Char(2)," & Environment.NewLine &
        "      @OnlyI1SansI2 bit," & Environment.NewLine &
        "      @DtDebVerifI1SansI2 datetime," & Environment.NewLine &
        "      @DtFinVerifI1SansI2 datetime" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        Environment.NewLine &
        "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
        "  WITH" & Environment.NewLine &
        "  tmp_EditMasseOC /* Selection des éditions faites */" & Environment.NewLine &
        "  AS (" & Environment.NewLine &
        "      SELECT *" & Environment.NewLine &
        "      FROM ede.EDI_HISTO" & Environment.NewLine &
        "      WHERE (((@SearchMasse=1 and ede.EDI_HISTO.TypeEdition=1)" & Environment.NewLine &
        "          OR (@SearchPonct=1 and ede.EDI_HISTO.TypeEdition=2))" & Environment.NewLine &
        "         AND (ede.EDI_HISTO.CdEdition BETWEEN @idEditDeb AND @idEDitFin)" & Environment.NewLine &
        "         AND (ede.EDI_HISTO.CdAnnee=@CdAnnee))" & Environment.NewLine &
        "     ),"   & Environment.NewLine &
        "  tmp_EleveurEditMasseOC /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
        "  AS (" & Environment.NewLine &
        "      SELECT ElevOC.*" & Environment.NewLine &
        "      FROM (SELECT *" & Environment.NewLine &
        "            FROM belterex.V_ELEVEURS_OC_ACTIFS" & Environment.NewLine &
        "            WHERE belterex.V_ELEVEURS_OC_ACTIFS.Indic IS NOT NULL" & Environment.NewLine &
        "           ) AS ElevOC" & Environment.NewLine &
        "      LEFT JOIN tmp_EditMasseOC" & Environment.NewLine &
        "      ON ElevOC.Cheptel = tmp_EditMasseOC.NumeroTiers" & Environment.NewLine &
        "      WHERE (tmp_EditMasseOC.IdEditHisto IS NULL)" & Environment.NewLine &
        "     )," & Environment.NewLine &
        "  tmp_EleveurAvecI1SansI2  /*Recherche les éleveurs qui ont des commandes I1 sans I2 sur la période */" & Environment.NewLine &
        "  AS (" & Environment.NewLine &
        "      SELECT tmp_EleveurEditMasseOC.*," & Environment.NewLine &
        "             ElevAvecI2.Nb" & Environment.NewLine &
        "      FROM (SELECT Count(*) as Nb," & Environment.NewLine &
        "                   Cheptel" & Environment.NewLine &
        "            FROM belterex.V_REPOC_I1_SEUL" & Environment.NewLine &
        "            WHERE (TDDateFic BETWEEN @DtDebVerifI1SansI2 AND @DtFinVerifI1SansI2)" & Environment.NewLine &
        "            GROUP BY Cheptel" & Environment.NewLine &
        "           ) AS ElevAvecI2" & Environment.NewLine &
        "      RIGHT JOIN tmp_EleveurEditMasseOC" & Environment.NewLine &
        "      ON ElevAvecI2.Cheptel = tmp_EleveurEditMasseOC.Cheptel" & Environment.NewLine &
        "      WHERE ((ElevAvecI2.Nb IS NOT NULL) AND (@OnlyI1SansI2 = 1))" & Environment.NewLine &
        "            OR" & Environment.NewLine &
        "            (@OnlyI1SansI2 = 0) OR (@OnlyI1SansI2 IS NULL)" & Environment.NewLine &
        Environment.NewLine &
        "     )" & Environment.NewLine &
        Environment.NewLine &
        "  -- Lancement de la sélection de la catégorie d'éleveur restant à selectionner" & Environment.NewLine &
        "  SELECT Det.*" & Environment.NewLine &
        "  FROM belterex.V_CheptelAsTiers_DernierDet Det" & Environment.NewLine &
        "  INNER JOIN tmp_EleveurAvecI1SansI2" & Environment.NewLine &
        "  ON Det.NumeroTiers = tmp_EleveurAvecI1SansI2.Cheptel" & Environment.NewLine &
        "  WHERE (Det.NumeroTiers LIKE @Departement)" & Environment.NewLine &
        "  ORDER BY Det.TypeTiers, Det.NumeroTiers;" & Environment.NewLine &
        Environment.NewLine &
        "END")


      ' Same mailing filter as the search above, but with no I1/I2 option. The INNER JOIN with
      ' belterex.CHS on both CpCheptel and Cheptel drops active pig farms that have no CHS row.
      ' Mailings are matched on Cheptel alone. Any mailing with that number hides the farm,
      ' whatever its CpCheptel.
      EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_porcin_actif" & Environment.NewLine &
        "      @idEditDeb int," & Environment.NewLine &
        "      @idEditFin int," & Environment.NewLine &
        "      @Departement varchar(3)," & Environment.NewLine &
        "      @SearchMasse bit," & Environment.NewLine &
        "      @SearchPonct bit," & Environment.NewLine &
        "      @CdAnnee Char(2)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        Environment.NewLine &
        "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
        "  WITH" & Environment.NewLine &
        "  tmp_EditPorcin /* Sélection des éditions faites */" & Environment.NewLine &
        "  AS (" & Environment.NewLine &
        "      SELECT *" & Environment.NewLine &
        "      FROM ede.EDI_HISTO" & Environment.NewLine &
        "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
        "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
        "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
        "     ),"  & Environment.NewLine &
        "  tmp_EleveurEditMassePorcin /* Fusion des infos porcines actives et filtre des non édités */" & Environment.NewLine &
        "  AS (" & Environment.NewLine &
        "      SELECT po.*," & Environment.NewLine &
        "             ch.PorcEngr," & Environment.NewLine &
        "             ch.PorcNais," & Environment.NewLine &
        "             ch.PorcNaisEng," & Environment.NewLine &
        "             tmp_EditPorcin.IDEditHisto" & Environment.NewLine &
        "      FROM (belterex.V_ELEVEURS_PORCINS_ACTIFS po" & Environment.NewLine &
        "            INNER JOIN belterex.CHS ch" & Environment.NewLine &
        "            ON ((po.CpCheptel=ch.CpCheptel) AND (po.Cheptel=ch.Cheptel))" & Environment.NewLine &
        "           )" & Environment.NewLine &
        "      LEFT JOIN tmp_EditPorcin" & Environment.NewLine &
        "      ON ch.Cheptel=tmp_EditPorcin.NumeroTiers" & Environment.NewLine &
        "      WHERE (IdEditHisto IS NULL)" & Environment.NewLine &
        "     )" & Environment.NewLine &
        Environment.NewLine &
        "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
        "  SELECT Chep.*" & Environment.NewLine &
        "  FROM tmp_EleveurEditMassePorcin ChPorc" & Environment.NewLine &
        "  INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chep" & Environment.NewLine &
        "  ON Chep.NumeroTiers = ChPorc.Cheptel" & Environment.NewLine &
        "  WHERE (Chep.NumeroTiers LIKE @Departement)" & Environment.NewLine &
        "  ORDER BY Chep.TypeTiers, Chep.NumeroTiers;" & Environment.NewLine &
        Environment.NewLine &
        "END")


    End Sub


  End Class

End Namespace
