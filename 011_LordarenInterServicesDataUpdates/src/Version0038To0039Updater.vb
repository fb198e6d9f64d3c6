' Redefines three existing stored procedures in the SQL Server database, one for service rows
' valid at a date, one for unpaid invoices needing a reminder, and one for orders not yet placed
' in an order lot. The constructor hands its base class a new InterServicesDataWorker, a new
' InterServicesDataChecker and the numbers 38 and 39. The base class supplies the FillSqlCommands
' hook, and this override passes each procedure's complete SQL text to EnqueueWithInfo in turn.
' Each text is ALTER PROCEDURE, so it expects the procedure to exist already.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Friend and NotInheritable, so only this assembly can create it and the three procedure
    ''' bodies below cannot be changed by a subclass.
    ''' </summary>
    Friend NotInheritable Class Version0038To0039Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' Every instance gets its own new checker and its own worker from
            ' InterServicesDataWorker.NewInstance. The numbers 38 and 39 are fixed here, not
            ' passed in by the caller.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 38, 39)
        End Sub

        ''' <summary>
        ''' Makes three EnqueueWithInfo calls, one per procedure, each with a single string built
        ''' from lines joined by Environment.NewLine. Each string is a whole CREATE/ALTER-style
        ''' batch, so it cannot be merged with another statement.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Returns the FAC_PRESTATIONS rows for one organisme that are valid at @Dt, sorted by
            ' LibPrestation. The start bound is inclusive and the end bound is exclusive: a row
            ' whose DtDebValidite equals @Dt is returned, but one whose DtFinValidite equals @Dt
            ' is not. A NULL DtFinValidite counts as open-ended.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_PRESTATIONS_OrganismeDate" + System.Environment.NewLine +
                              "       @Dt datetime," + System.Environment.NewLine +
                              "       @CdOrganisme char(5)" + System.Environment.NewLine +
                              "AS" + System.Environment.NewLine +
                              "BEGIN" + System.Environment.NewLine +
                              "     SELECT *" + System.Environment.NewLine +
                              "     FROM dbo.FAC_PRESTATIONS" + System.Environment.NewLine +
                              "     WHERE ((DtDebValidite<=@Dt) AND ((DtFinValidite>@DT) OR (DtFinValidite IS NULL)) AND (CdOrganisme=@CdOrganisme))" + System.Environment.NewLine +
                              "     ORDER BY dbo.FAC_PRESTATIONS.LibPrestation ASC" + System.Environment.NewLine +
                              "END")
            ' Lists FAC_EDI_HISTO rows for invoices still unpaid after their latest edition,
            ' filtered by the herd-category flags and capped at @MaxTiers rows. A @MaxTiers of 0
            ' or NULL becomes 100000, so passing 0 effectively means no limit. The semicolon after
            ' that SELECT must stay, because a statement before WITH has to be terminated for the
            ' common table expressions to parse. tmp_DernEdition keeps, for each CdEditHisto, only
            ' the view row whose Rang equals the highest Rang in FAC_EDI_HISTO_SUIVI. For example,
            ' with ranks 1, 2 and 3 only the rank-3 row survives, so its DtHeEdition is the date
            ' tested later.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_cherche_facture_a_relancer" + System.Environment.NewLine +
                                "       @idEdit int, -- IDEdition" + System.Environment.NewLine +
                                "       @CdAnnee char(2), -- Code de l'année" + System.Environment.NewLine +
                                "       @DtLimite Datetime, -- Date en-dessous de laquelle le rappel est généré" + System.Environment.NewLine +
                                "       @AdhCPL bit," + System.Environment.NewLine +
                                "       @AdhCPV bit," + System.Environment.NewLine +
                                "       @AdhHCP bit," + System.Environment.NewLine +
                                "       @AdhCPLV bit," + System.Environment.NewLine +
                                "       @MaxTiers int" + System.Environment.NewLine +
                                "AS" + System.Environment.NewLine +
                                "BEGIN" + System.Environment.NewLine + System.Environment.NewLine +
                                "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" + System.Environment.NewLine + System.Environment.NewLine +
                                "     WITH" + System.Environment.NewLine +
                                "     tmp_DernEdition /* Table avec les dernières editions factures pour l'année */" + System.Environment.NewLine +
                                "     AS (" + System.Environment.NewLine +
                                "         SELECT dbo.V_FAC_EDI_HISTO.ExtLinkID," + System.Environment.NewLine +
                                "                dbo.V_FAC_EDI_HISTO.Rang," + System.Environment.NewLine +
                                "                dbo.V_FAC_EDI_HISTO.DtHeEdition," + System.Environment.NewLine +
                                "                dbo.V_FAC_EDI_HISTO.IDEditHisto," + System.Environment.NewLine +
                                "                dbo.TIERS.CategorieCheptelBovin" + System.Environment.NewLine +
                                "         FROM (" + System.Environment.NewLine +
                                "               SELECT dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto," + System.Environment.NewLine +
                                "                      Max(dbo.FAC_EDI_HISTO_SUIVI.Rang) AS MaxDeRang" + System.Environment.NewLine +
                                "               FROM dbo.FAC_EDI_HISTO_SUIVI" + System.Environment.NewLine +
                                "               GROUP BY dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto" + System.Environment.NewLine +
                                "              ) AS MaxSuivi" + System.Environment.NewLine +
                                "         INNER JOIN dbo.V_FAC_EDI_HISTO" + System.Environment.NewLine +
                                "         ON (MaxSuivi.MaxDeRang = dbo.V_FAC_EDI_HISTO.Rang)" + System.Environment.NewLine +
                                "            AND" + System.Environment.NewLine +
                                "            (MaxSuivi.CdEditHisto = dbo.V_FAC_EDI_HISTO.IdEditHisto)" + System.Environment.NewLine +
                                "         INNER JOIN dbo.TIERS" + System.Environment.NewLine +
                                "         ON ((dbo.V_FAC_EDI_HISTO.TypeTiers = dbo.TIERS.TypeTiers) AND (dbo.V_FAC_EDI_HISTO.CpTiers = dbo.TIERS.PaysTiers) AND (dbo.V_FAC_EDI_HISTO.NumTiers = dbo.TIERS.NumTiers))" + System.Environment.NewLine +
                                "         WHERE ((dbo.V_FAC_EDI_HISTO.CdEdition=@idEdit)" + System.Environment.NewLine +
                                "               AND" + System.Environment.NewLine +
                                "               (dbo.V_FAC_EDI_HISTO.CdAnnee=@CdAnnee)" + System.Environment.NewLine +
                                "               AND" + System.Environment.NewLine +
                                "               (dbo.V_FAC_EDI_HISTO.TypeEdition=1)" + System.Environment.NewLine +
                                "               AND" + System.Environment.NewLine +
                                "               (dbo.V_FAC_EDI_HISTO.ExtLinkType=1))" + System.Environment.NewLine +
                                "        )," + System.Environment.NewLine +
                                "     tmp_Impaye" + System.Environment.NewLine +
                                "     AS (" + System.Environment.NewLine +
                                "         SELECT tmp_DernEdition.IdEditHisto," + System.Environment.NewLine +
                                "                tmp_DernEdition.CategorieCheptelBovin" + System.Environment.NewLine +
                                "         FROM tmp_DernEdition" + System.Environment.NewLine +
                                "              INNER JOIN dbo.V_FAC_FACTURE" + System.Environment.NewLine +
                                "              ON tmp_DernEdition.ExtLinkID=dbo.V_FAC_FACTURE.IdFacture" + System.Environment.NewLine +
                                "         WHERE ((tmp_DernEdition.DtHeEdition<@DtLimite)" + System.Environment.NewLine +
                                "               AND" + System.Environment.NewLine +
                                "               (dbo.V_FAC_FACTURE.NbPaiements=0)" + System.Environment.NewLine +
                                "               AND" + System.Environment.NewLine +
                                "               (dbo.V_FAC_FACTURE.TypeFacture='F')" + System.Environment.NewLine +
                                "               AND" + System.Environment.NewLine +
                                "               (dbo.V_FAC_FACTURE.DtTitre Is Null)" + System.Environment.NewLine +
                                "               AND" + System.Environment.NewLine +
                                "               (dbo.V_FAC_FACTURE.DtMiseEnFact Is Not Null)" + System.Environment.NewLine +
                                "               AND" + System.Environment.NewLine +
                                "               (dbo.V_FAC_FACTURE.Annule=0))" + System.Environment.NewLine +
                                "        )," + System.Environment.NewLine +
                                "     tmp_FiltreCategorie /* Filtrage des catégories */" + System.Environment.NewLine +
                                "     AS (" + System.Environment.NewLine +
                                "         SELECT *" + System.Environment.NewLine +
                                "         FROM tmp_Impaye" + System.Environment.NewLine +
                                "         WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" + System.Environment.NewLine +
                                "               OR" + System.Environment.NewLine +
                                "               ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" + System.Environment.NewLine +
                                "               OR" + System.Environment.NewLine +
                                "               (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" + System.Environment.NewLine +
                                "               OR" + System.Environment.NewLine +
                                "               ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" + System.Environment.NewLine +
                                "        )" + System.Environment.NewLine + System.Environment.NewLine +
                                "     /* Renvoi des données */" + System.Environment.NewLine +
                                "     SELECT DISTINCT TOP (@MaxTiers)" + System.Environment.NewLine +
                                "            dbo.FAC_EDI_HISTO.*" + System.Environment.NewLine +
                                "     FROM tmp_FiltreCategorie" + System.Environment.NewLine +
                                "          INNER JOIN dbo.FAC_EDI_HISTO ON dbo.FAC_EDI_HISTO.IdEditHisto = tmp_FiltreCategorie.IdEditHisto" + System.Environment.NewLine +
                                "     ORDER BY CpTiers, NumTiers;" + System.Environment.NewLine + System.Environment.NewLine +
                                "END")

            ' Returns the orders for one year and organisme that are not yet in a lot
            ' (CdLotCommandes NULL) and whose service belongs to @CdCategorie. The pending test
            ' depends on the type. A non-'R' order needs an invoice with no CdDemandeFact, while
            ' an 'R' order needs an invoice with no CdLotPaiements. The derived table is built
            ' from an invoice join, so an order with no invoice is never returned. An order
            ' matched by several invoices yields one row per match.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde" + System.Environment.NewLine +
                                "       @CdCategorie varchar(5)," + System.Environment.NewLine +
                                "       @CdAnnee char(2)," + System.Environment.NewLine +
                                "       @CdOrganisme char(5)," + System.Environment.NewLine +
                                "       @AvecFacture bit," + System.Environment.NewLine +
                                "       @AvecRecu bit," + System.Environment.NewLine +
                                "       @AvecPrelevement bit," + System.Environment.NewLine +
                                "       @AvecGratuit bit," + System.Environment.NewLine +
                                "       @Departement varchar(3)" + System.Environment.NewLine +
                                "AS" + System.Environment.NewLine +
                                "BEGIN" + System.Environment.NewLine +
                                "     SELECT c.*" + System.Environment.NewLine +
                                "     FROM dbo.FAC_CDE_COMMANDE c" + System.Environment.NewLine +
                                "     INNER JOIN" + System.Environment.NewLine +
                                "     (SELECT dbo.FAC_CDE_COMMANDE.IdCommande" + System.Environment.NewLine +
                                "      FROM (dbo.FAC_FACTURE INNER JOIN dbo.FAC_CDE_COMMANDE ON dbo.FAC_FACTURE.CdCommande = dbo.FAC_CDE_COMMANDE.IdCommande)" + System.Environment.NewLine +
                                "      INNER JOIN dbo.FAC_PRESTATIONS ON dbo.FAC_CDE_COMMANDE.CdPrestation = dbo.FAC_PRESTATIONS.IdPrestation" + System.Environment.NewLine +
                                "      WHERE ((dbo.FAC_FACTURE.CdDemandeFact Is Null)" + System.Environment.NewLine +
                                "         AND (dbo.FAC_CDE_COMMANDE.TypeFacture<>'R')" + System.Environment.NewLine +
                                "         AND (dbo.FAC_CDE_COMMANDE.CdLotCommandes Is Null)" + System.Environment.NewLine +
                                "         AND (dbo.FAC_PRESTATIONS.CdCategorie=@CdCategorie)" + System.Environment.NewLine +
                                "            )" + System.Environment.NewLine +
                                "         OR" + System.Environment.NewLine +
                                "            (" + System.Environment.NewLine +
                                "             (dbo.FAC_CDE_COMMANDE.TypeFacture='R')" + System.Environment.NewLine +
                                "         AND (dbo.FAC_FACTURE.CdLotPaiements Is Null)" + System.Environment.NewLine +
                                "         AND (dbo.FAC_CDE_COMMANDE.CdLotCommandes Is Null)" + System.Environment.NewLine +
                                "         AND (dbo.FAC_PRESTATIONS.CdCategorie=@CdCategorie)" + System.Environment.NewLine +
                                "            )" + System.Environment.NewLine +
                                "     ) AS CdeEnCours" + System.Environment.NewLine +
                                "     ON c.IdCommande = CdeEnCours.IdCommande" + System.Environment.NewLine +
                                "     WHERE ((c.CdAnnee=@CdAnnee) AND (c.CdOrganisme=@CdOrganisme)" + System.Environment.NewLine +
                                "        AND (((@AvecFacture<>0) AND (c.TypeFacture='F'))" + System.Environment.NewLine +
                                "          OR ((@AvecRecu<>0) AND (c.TypeFacture='R'))" + System.Environment.NewLine +
                                "          OR ((@AvecPrelevement<>0) AND (c.TypeFacture='P'))" + System.Environment.NewLine +
                                "          OR ((@AvecGratuit<>0) AND (c.TypeFacture='G')))" + System.Environment.NewLine +
                                "        AND (((c.TypeTiers=1) AND (c.NumTiers LIKE @Departement))" + System.Environment.NewLine +
                                "          OR (c.TypeTiers<>1))" + System.Environment.NewLine +
                                "           )" + System.Environment.NewLine +
                                "END")

        End Sub

    End Class

End Namespace
