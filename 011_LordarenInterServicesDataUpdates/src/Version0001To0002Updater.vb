' Upgrades a SQL Server database from version 1 to version 2 by placing T-SQL text in the command
' queue of the inherited updater. The constructor gives the base a data worker, a checker and the
' version pair, and the FillSqlCommands override fills the queue. The tier statements go in before
' the billing statements. Each stored procedure is queued as one whole string, because SQL Server
' requires CREATE or ALTER PROCEDURE to stand alone in its batch. The changes are one rewritten
' tier-sync procedure, one client-row deletion and two new billing search procedures.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Holds no state of its own. All it adds to the base updater is the fixed version pair and the
    ''' list of statements, and it cannot be subclassed or used outside this assembly.
    ''' </summary>
    Friend NotInheritable Class Version0001To0002Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        ''' <summary>
        ''' Passes a new data worker, a new checker and the numbers 1 and 2, which match the
        ''' versions in the class name, to the base constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 1, 2)
        End Sub
#End Region ' Constructeurs

#Region "FillSqlCommands"
        ''' <summary>
        ''' The queue takes statements in call order, so the ALTER of the tier procedure and the
        ''' client deletion go in before the two billing procedures. Swap these calls to change the
        ''' run order.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Queues the rewritten tier-sync procedure and then the deletion of one client row.
            MajTiersElements()
            ' Queues the two CREATE PROCEDURE scripts for billing. These fail if the procedures
            ' already exist on the target database.
            MajFacturationElements()
        End Sub

        ''' <summary>
        ''' Queues the tier changes in a fixed order: the ALTER first, then the deletion.
        ''' </summary>
        Private Sub MajTiersElements()
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_UpdateTiers_ClientEde" & Environment.NewLine &
            "       @Old_NumClient char(8)," & Environment.NewLine &
            "       @New_NumClient char(8)," & Environment.NewLine &
            "       @Old_CdBdChab67 int," & Environment.NewLine &
            "       @New_CdBdChab67 int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     /* Gestion des valeurs nulles */" & Environment.NewLine &
            "     IF (@Old_NumClient IS NULL) SELECT @Old_NumClient='N/A';" & Environment.NewLine &
            "     IF (@New_NumClient IS NULL) SELECT @New_NumClient='N/A';" & Environment.NewLine &
            "     IF (@Old_CdBdChab67 IS NULL) SELECT @Old_CdBdChab67=-1;" & Environment.NewLine &
            "     IF (@New_CdBdChab67 IS NULL) SELECT @New_CdBdChab67=-1;" & Environment.NewLine &
            Environment.NewLine &
            "     /* Suppression éventuelle d'un enregistrement" & Environment.NewLine &
            "        EntrepriseAgricole correspondant à CdBdChab */" & Environment.NewLine &
            "     DELETE FROM dbo.TIERS" & Environment.NewLine &
            "     WHERE (TypeTiers=4)" & Environment.NewLine &
            "           AND" & Environment.NewLine &
            "           ((CdBdChab67=@Old_CdBdChab67) OR (CdBdChab67=@New_CdBdChab67));" & Environment.NewLine &
            Environment.NewLine &
            "     /* Suppression éventuelle d'un enregistrement" & Environment.NewLine &
            "        ClientEde correspondant à NumClient */" & Environment.NewLine &
            "     DELETE FROM dbo.TIERS" & Environment.NewLine &
            "     WHERE (TypeTiers=2)" & Environment.NewLine &
            "           AND" & Environment.NewLine &
            "           ((NumTiers=@Old_NumClient) OR (NumTiers=@New_NumClient));" & Environment.NewLine &
            Environment.NewLine &
            "     /* Rajout du Client formatté dans dbo.TIERS */" & Environment.NewLine &
            "     INSERT INTO dbo.TIERS" & Environment.NewLine &
            "     SELECT CliEde.*" & Environment.NewLine &
            "     FROM EDE.ede.V_ClientAsTiers CliEde" & Environment.NewLine &
            "     WHERE (CliEde.NumTiers=@Old_NumClient)" & Environment.NewLine &
            "        OR (CliEde.NumTiers=@New_NumClient);" & Environment.NewLine &
            Environment.NewLine &
            "     /* Rajout de l'entreprise agricole formattée" & Environment.NewLine &
            "        dans dbo.TIERS si elle n'existe pas encore */" & Environment.NewLine &
            "     SELECT *" & Environment.NewLine &
            "     INTO #tmp_EntrepriseConcernee" & Environment.NewLine &
            "     FROM dbo.V_EntrepriseAgricole" & Environment.NewLine &
            "     WHERE (CdBdChab67=@Old_CdBdChab67)" & Environment.NewLine &
            "        OR (CdBdChab67=@New_CdBdChab67);" & Environment.NewLine &
            Environment.NewLine &
            "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine &
            "     SET DtDebutActivite='01/01/1950'" & Environment.NewLine &
            "     WHERE DtDebutActivite Is Null;" & Environment.NewLine &
            Environment.NewLine &
            "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine &
            "     SET Detenteur=NULL" & Environment.NewLine &
            "     WHERE RTRIM(Detenteur)='';" & Environment.NewLine &
            Environment.NewLine &
            "     UPDATE #tmp_EntrepriseConcernee" & Environment.NewLine &
            "     SET NumSiren=NULL" & Environment.NewLine &
            "     WHERE RTRIM(NumSiren)='';" & Environment.NewLine &
            Environment.NewLine &
            "     SELECT #tmp_EntrepriseConcernee.*" & Environment.NewLine &
            "     INTO #tmp_EntrepToInsert" & Environment.NewLine &
            "     FROM dbo.TIERS" & Environment.NewLine &
            "     RIGHT JOIN #tmp_EntrepriseConcernee" & Environment.NewLine &
            "     ON dbo.TIERS.CdBdChab67 = #tmp_EntrepriseConcernee.CdBdChab67" & Environment.NewLine &
            "     WHERE dbo.TIERS.TypeTiers Is Null;" & Environment.NewLine &
            Environment.NewLine &
            "     INSERT INTO dbo.TIERS" & Environment.NewLine &
            "     SELECT TypeTiers," & Environment.NewLine &
            "            PaysTiers," & Environment.NewLine &
            "            NumTiers," & Environment.NewLine &
            "            DtDebutActivite," & Environment.NewLine &
            "            DtFinActivite," & Environment.NewLine &
            "            Civilite," & Environment.NewLine &
            "            Nom," & Environment.NewLine &
            "            Adresse," & Environment.NewLine &
            "            Adresse2," & Environment.NewLine &
            "            CPostal," & Environment.NewLine &
            "            Commune," & Environment.NewLine &
            "            Tel1," & Environment.NewLine &
            "            Tel2," & Environment.NewLine &
            "            Fax," & Environment.NewLine &
            "            Detenteur," & Environment.NewLine &
            "            CdBdChab67," & Environment.NewLine &
            "            NumCompta," & Environment.NewLine &
            "            NumSiren," & Environment.NewLine &
            "            CategorieCheptelBovin" & Environment.NewLine &
            "     FROM #tmp_EntrepToInsert;" & Environment.NewLine &
            Environment.NewLine &
            "END"
            )

            ' Queued after the ALTER, so it runs only after the procedure text above has been
            ' sent.
            Enqueue(
            "DELETE FROM EDE.ede.CLIENTS WHERE IdClient=3;"
            )
        End Sub

        Private Sub MajFacturationElements()
            ' Lists the receipt invoices that have not yet been printed in a given mass edition. A
            ' @MaxTiers of 0 or NULL becomes 100000, so TOP always gets a positive cap.
            ' tmp_Facture keeps the invoices that match all of these: the service, the year, a
            ' billing date set, type 'R', and not cancelled. The inner join with TIERS on type,
            ' number and country drops any invoice that has no matching tier. tmp_Editions is an
            ' anti-join: the LEFT JOIN to history rows for the same edition, year and link type 1
            ' keeps only the invoices with no such row. The result returns full FAC_FACTURE rows.
            ' Example: with @MaxTiers 50, only the first 50 by CpTiers, NumTiers come back.
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_cherche_edit_masse_recu" & Environment.NewLine &
            "       @idEdit int," & Environment.NewLine &
            "       @CdAnnee Char(2)," & Environment.NewLine &
            "       @CdPrestation int," & Environment.NewLine &
            "       @MaxTiers int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine &
            Environment.NewLine &
            "     WITH" & Environment.NewLine &
            "     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine &
            "     AS (" & Environment.NewLine &
            "         SELECT dbo.FAC_FACTURE.IDFacture," & Environment.NewLine &
            "                dbo.TIERS.CategorieCheptelBovin" & Environment.NewLine &
            "         FROM dbo.FAC_FACTURE" & Environment.NewLine &
            "              INNER JOIN dbo.TIERS ON ((dbo.FAC_FACTURE.TypeTiers = dbo.TIERS.TypeTiers) AND (dbo.FAC_FACTURE.NumTiers = dbo.TIERS.NumTiers) AND (dbo.FAC_FACTURE.CpTiers = dbo.TIERS.PaysTiers))" & Environment.NewLine &
            "         WHERE ((dbo.FAC_FACTURE.CdPrestation=@CdPrestation)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.FAC_FACTURE.Annee=@CdAnnee)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.FAC_FACTURE.DtMiseEnFact Is Not Null)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.FAC_FACTURE.TypeFacture='R')" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.FAC_FACTURE.Annule=0))" & Environment.NewLine &
            "        )," & Environment.NewLine &
            "     tmp_Editions /* Création de la table temporaire contenant les éditions relatives à un type d'édition*/" & Environment.NewLine &
            "     AS (" & Environment.NewLine &
            "         SELECT *" & Environment.NewLine &
            "         FROM tmp_Facture" & Environment.NewLine &
            "              LEFT JOIN" & Environment.NewLine &
            "                   (SELECT dbo.FAC_EDI_HISTO.IdEditHisto," & Environment.NewLine &
            "                           dbo.FAC_EDI_HISTO.ExtLinkID" & Environment.NewLine &
            "                    FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
            "                    WHERE ((dbo.FAC_EDI_HISTO.CdEdition=@idEDit)" & Environment.NewLine &
            "                          AND" & Environment.NewLine &
            "                          (dbo.FAC_EDI_HISTO.ExtLinkType=1)" & Environment.NewLine &
            "                          AND" & Environment.NewLine &
            "                          (dbo.FAC_EDI_HISTO.CdAnnee = @CdAnnee))" & Environment.NewLine &
            "                   ) AS Editions ON tmp_Facture.IdFacture = Editions.ExtLinkID" & Environment.NewLine &
            "         WHERE Editions.IdEditHisto Is Null" & Environment.NewLine &
            "        )" & Environment.NewLine &
            Environment.NewLine &
            "     /* Renvoi des données */" & Environment.NewLine &
            "     SELECT TOP (@MaxTiers)" & Environment.NewLine &
            "            dbo.FAC_FACTURE.*" & Environment.NewLine &
            "     FROM tmp_Editions" & Environment.NewLine &
            "          INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_FACTURE.IdFacture = tmp_Editions.IdFacture" & Environment.NewLine &
            "     ORDER BY CpTiers, NumTiers;" & Environment.NewLine &
            Environment.NewLine &
            "END"
            )

            ' Lists the print-history entries that are due for a reminder. Again, 0 or NULL for
            ' @MaxTiers means 100000. MaxSuivi takes the highest Rang for each history id. Joining
            ' the view on both Rang and id keeps only the latest follow-up of each entry, and an
            ' entry with no follow-up row drops out. tmp_Impaye keeps the entries whose latest
            ' print is strictly before @DtLimite and whose invoice meets all of these: no
            ' payments, no DtTitre, billing date set, and not cancelled. tmp_FiltreCategorie lets
            ' each bit switch on one category, and a NULL category counts as 'HCP'. Example:
            ' @AdhCPL=1 with the other bits 0 returns only 'CPL' tiers. A tier with no category
            ' appears only when @AdhHCP=1. The rows returned are the full FAC_EDI_HISTO entries.
            EnqueueWithInfo(
            "CREATE PROCEDURE dbo.sp_cherche_facture_a_relancer" & Environment.NewLine &
            "       @idEdit int, -- IDEdition" & Environment.NewLine &
            "       @CdAnnee char(2), -- Code de l'année" & Environment.NewLine &
            "       @DtLimite Datetime, -- Date en-dessous de laquelle le rappel est généré" & Environment.NewLine &
            "       @AdhCPL bit," & Environment.NewLine &
            "       @AdhCPV bit," & Environment.NewLine &
            "       @AdhHCP bit," & Environment.NewLine &
            "       @AdhCPLV bit," & Environment.NewLine &
            "       @MaxTiers int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine &
            Environment.NewLine &
            "     WITH" & Environment.NewLine &
            "     tmp_DernEdition /* Table avec les dernières editions factures pour l'année */" & Environment.NewLine &
            "     AS (" & Environment.NewLine &
            "         SELECT dbo.V_FAC_EDI_HISTO.ExtLinkID," & Environment.NewLine &
            "                dbo.V_FAC_EDI_HISTO.Rang," & Environment.NewLine &
            "                dbo.V_FAC_EDI_HISTO.DtHeEdition," & Environment.NewLine &
            "                dbo.V_FAC_EDI_HISTO.IDEditHisto," & Environment.NewLine &
            "                dbo.TIERS.CategorieCheptelBovin" & Environment.NewLine &
            "         FROM (" & Environment.NewLine &
            "               SELECT dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto," & Environment.NewLine &
            "                      Max(dbo.FAC_EDI_HISTO_SUIVI.Rang) AS MaxDeRang" & Environment.NewLine &
            "               FROM dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
            "               GROUP BY dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto" & Environment.NewLine &
            "              ) AS MaxSuivi" & Environment.NewLine &
            "         INNER JOIN dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
            "         ON (MaxSuivi.MaxDeRang = dbo.V_FAC_EDI_HISTO.Rang)" & Environment.NewLine &
            "            AND" & Environment.NewLine &
            "            (MaxSuivi.CdEditHisto = dbo.V_FAC_EDI_HISTO.IdEditHisto)" & Environment.NewLine &
            "         INNER JOIN dbo.TIERS" & Environment.NewLine &
            "         ON ((dbo.V_FAC_EDI_HISTO.TypeTiers = dbo.TIERS.TypeTiers) AND (dbo.V_FAC_EDI_HISTO.CpTiers = dbo.TIERS.PaysTiers) AND (dbo.V_FAC_EDI_HISTO.NumTiers = dbo.TIERS.NumTiers))" & Environment.NewLine &
            "         WHERE ((dbo.V_FAC_EDI_HISTO.CdEdition=@idEdit)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_EDI_HISTO.CdAnnee=@CdAnnee)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_EDI_HISTO.TypeEdition=1)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_EDI_HISTO.ExtLinkType=1))" & Environment.NewLine &
            "        )," & Environment.NewLine &
            "     tmp_Impaye" & Environment.NewLine &
            "     AS (" & Environment.NewLine &
            "         SELECT tmp_DernEdition.IdEditHisto," & Environment.NewLine &
            "                tmp_DernEdition.CategorieCheptelBovin" & Environment.NewLine &
            "         FROM tmp_DernEdition" & Environment.NewLine &
            "              INNER JOIN dbo.V_FAC_FACTURE" & Environment.NewLine &
            "              ON tmp_DernEdition.ExtLinkID=dbo.V_FAC_FACTURE.IdFacture" & Environment.NewLine &
            "         WHERE ((tmp_DernEdition.DtHeEdition<@DtLimite)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_FACTURE.NbPaiements=0)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_FACTURE.DtTitre Is Null)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_FACTURE.DtMiseEnFact Is Not Null)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_FACTURE.Annule=0))" & Environment.NewLine &
            "        )," & Environment.NewLine &
            "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
            "     AS (" & Environment.NewLine &
            "         SELECT *" & Environment.NewLine &
            "         FROM tmp_Impaye" & Environment.NewLine &
            "         WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
            "               OR" & Environment.NewLine &
            "               ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
            "               OR" & Environment.NewLine &
            "               (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
            "               OR" & Environment.NewLine &
            "               ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
            "        )" & Environment.NewLine &
            Environment.NewLine &
            "     /* Renvoi des données */" & Environment.NewLine &
            "     SELECT TOP (@MaxTiers)" & Environment.NewLine &
            "            dbo.FAC_EDI_HISTO.*" & Environment.NewLine &
            "     FROM tmp_FiltreCategorie" & Environment.NewLine &
            "          INNER JOIN dbo.FAC_EDI_HISTO ON dbo.FAC_EDI_HISTO.IdEditHisto = tmp_FiltreCategorie.IdEditHisto" & Environment.NewLine &
            "     ORDER BY CpTiers, NumTiers;" & Environment.NewLine &
            Environment.NewLine &
            "END"
            )
        End Sub
#End Region ' FillSqlCommands

    End Class ' Version0001To0002Updater
End Namespace
