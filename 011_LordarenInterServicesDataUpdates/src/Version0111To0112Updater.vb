' Moves the database schema from version 111 to version 112 by replacing the bodies of two
' existing stored procedures that list invoices and payment slips still available for ATM
' processing. The constructor gives the SQL Server base updater a data worker, a checker and the
' version pair. FillSqlCommands then queues both ALTER PROCEDURE scripts on the base class in the
' order written. ALTER PROCEDURE fails on SQL Server if the procedure does not already exist, so
' earlier updaters must have created both procedures.
Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0111To0112Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()

        ' The two integers are the source and target versions, 111 and 112, that this step
        ' connects.
        MyBase.New(Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance(),
                   New InterServicesDataChecker(),
                   111, 112)

    End Sub

    ''' <summary>
    ''' Each enqueued string is one complete batch, since a procedure definition must be the only
    ''' statement in its batch.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

        ' The LEFT JOIN only matches payment rows that already carry an ATM slip, and the WHERE
        ' then requires that no such row matched. An invoice is kept only when it is fully paid,
        ' has a title number, is not cancelled and is tied to no ATM slip, either directly or
        ' through a payment. With @FilterCdDemFact = 0 every matching invoice is returned. With
        ' 57, only invoices whose CdDemandeFact is 57 are returned.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM" & System.Environment.NewLine &
                               "       @CdOrganisme char(5)," & System.Environment.NewLine &
                               "       @Exercice char(4)," & System.Environment.NewLine &
                               "       @FilterCdDemFact int /* Le filtre est actif si la valeur est supérieure à 0 */" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     SELECT bil.*" & System.Environment.NewLine &
                               "     FROM dbo.V_FAC_FACTURE_COTISATION fa" & System.Environment.NewLine &
                               "     INNER JOIN dbo.V_FAC_BILAN_CVO_Facture bil ON fa.IdFacture = bil.CdFacture" & System.Environment.NewLine &
                               "     LEFT JOIN dbo.V_FAC_PAIEMENT_BORDEREAU pa ON pa.CdFacture = fa.IdFacture AND pa.CdBordereauATM IS NOT NULL" & System.Environment.NewLine &
                               "     WHERE ((fa.Exercice=@Exercice)" & System.Environment.NewLine &
                               "        AND (fa.CdOrganismePrest=@CdOrganisme)" & System.Environment.NewLine &
                               "        AND (fa.NumTitre IS NOT NULL)" & System.Environment.NewLine &
                               "        AND (fa.ResteAPayer=0)" & System.Environment.NewLine &
                               "        AND (fa.CdBordereauATM IS NULL)" & System.Environment.NewLine &
                               "        AND (fa.Annule=0)" & System.Environment.NewLine &
                               "        AND (pa.CdBordereauATM IS NULL)" & System.Environment.NewLine &
                               "        AND ((@FilterCdDemFact<=0) OR ((@FilterCdDemFact>0) AND (fa.CdDemandeFact=@FilterCdDemFact))))" & System.Environment.NewLine &
                               "     ORDER BY fa.NumTitre ASC;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        ' The grouped subquery gives one row per slip, holding the largest ATM code and the total
        ' remaining due across its invoices. Because it is an INNER JOIN, a slip with no payment
        ' rows is dropped. A slip is kept only when none of its invoices has an ATM code and
        ' nothing is left to pay. Invoices owing 0 and 0 sum to 0, so the slip is kept. Owing 0
        ' and 15 sum to 15, so it is excluded. A NULL sum is also accepted.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Bordereau_DisponibleATM" & System.Environment.NewLine &
                               "       @CdOrganisme char(5)," & System.Environment.NewLine &
                               "       @AnneeCompta char(2)," & System.Environment.NewLine &
                               "       @DtMaxBordereau datetime" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     SELECT bil.*" & System.Environment.NewLine &
                               "     FROM dbo.FAC_BORDEREAU bo" & System.Environment.NewLine &
                               "     INNER JOIN dbo.V_FAC_BILAN_CVO_Bordereau bil ON bo.IdBordereau = bil.CdBordereau" & System.Environment.NewLine &
                               "     INNER JOIN (SELECT pa.IdBordereau," & System.Environment.NewLine &
                               "                        Max(cot.CdBordereauATM) AS MaxCdBordATM," & System.Environment.NewLine &
                               "                        SUM(cot.ResteAPayer) AS TotResteAPayer" & System.Environment.NewLine &
                               "                 FROM dbo.V_FAC_FACTURE_COTISATION cot" & System.Environment.NewLine &
                               "                 INNER JOIN dbo.V_FAC_PAIEMENT_BORDEREAU pa ON cot.IdFacture = pa.CdFacture" & System.Environment.NewLine &
                               "                 GROUP BY pa.IdBordereau) AS bPartielRev" & System.Environment.NewLine &
                               "     ON bo.IdBordereau = bPartielRev.IdBordereau" & System.Environment.NewLine &
                               "     WHERE ((bo.CdBordereauATM Is Null)" & System.Environment.NewLine &
                               "        AND (bo.CdOrganisme=@CdOrganisme)" & System.Environment.NewLine &
                               "        AND (bo.DtValidation<=@DtMaxBordereau)" & System.Environment.NewLine &
                               "        AND (bo.AnneeCompta=@AnneeCompta)" & System.Environment.NewLine &
                               "        AND (bPartielRev.MaxCdBordATM IS NULL)" & System.Environment.NewLine &
                               "        AND ((bPartielRev.TotResteAPayer IS NULL) OR (bPartielRev.TotResteAPayer=0)))" & System.Environment.NewLine &
                               "     ORDER BY bo.NumOrdre ASC;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

    End Sub

End Class
End Namespace
