' Upgrades the Inter Services database from version 168 to 169 by queuing a single statement that
' redefines the procedure listing invoice summaries ready for an ATM transfer.
Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Mise à jour de la base de données Inter Services version 0168 à 0169.
''' </summary>
Friend NotInheritable Class Version0168To0169Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Ties this updater to the 168 to 169 step, using a fresh worker and checker.
    ''' </summary>
    Public Sub New()
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 168, 169)
    End Sub

    Protected Overrides Sub FillSqlCommands()
        ' The LEFT JOIN matches only payments that already carry a bordereau, and the WHERE test
        ' on pa.CdBordereauATM IS NULL then drops any invoice with such a payment. The procedure
        ' also skips invoices that carry a bordereau themselves, have no title, still owe money,
        ' are cancelled, or whose cotisation complement is already linked to an ATM transfer.
        ' @FilterCdDemFact set to 0 or -1 disables the request filter; set to 12 it keeps only
        ' invoices of request 12. Rows come back ordered by title number.
        Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM" & Environment.NewLine &
                           "       @CdOrganisme char(5)," & Environment.NewLine &
                           "       @Exercice char(4)," & Environment.NewLine &
                           "       @FilterCdDemFact int /* Le filtre est actif si la valeur est supérieure à 0 */" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           Environment.NewLine &
                           "     SELECT bil.*" & Environment.NewLine &
                           "     FROM dbo.V_FAC_FACTURE_COTISATION fa" & Environment.NewLine &
                           "     INNER JOIN dbo.V_FAC_BILAN_CVO_Facture bil ON fa.IdFacture = bil.CdFacture" & Environment.NewLine &
                           "     INNER JOIN dbo.FAC_COMPL_COTISATION cot ON fa.CdComplCotisation = cot.IdComplCotisation" & Environment.NewLine &
                           "     LEFT JOIN dbo.V_FAC_PAIEMENT_BORDEREAU pa ON pa.CdFacture = fa.IdFacture AND pa.CdBordereauATM IS NOT NULL" & Environment.NewLine &
                           "     WHERE ((fa.Exercice=@Exercice)" & Environment.NewLine &
                           "        AND (fa.CdOrganismePrest=@CdOrganisme)" & Environment.NewLine &
                           "        AND (fa.NumTitre IS NOT NULL)" & Environment.NewLine &
                           "        AND (fa.ResteAPayer=0)" & Environment.NewLine &
                           "        AND (fa.CdBordereauATM IS NULL)" & Environment.NewLine &
                           "        AND (fa.Annule=0)" & Environment.NewLine &
                           "        AND (pa.CdBordereauATM IS NULL)" & Environment.NewLine &
                           "        AND (cot.CdComplCotisTrfAtm IS NULL)" & Environment.NewLine &
                           "        AND ((@FilterCdDemFact<=0) OR ((@FilterCdDemFact>0) AND (fa.CdDemandeFact=@FilterCdDemFact))))" & Environment.NewLine &
                           "     ORDER BY fa.NumTitre ASC;" & Environment.NewLine &
                           Environment.NewLine &
                           "END")
    End Sub

End Class
End Namespace
