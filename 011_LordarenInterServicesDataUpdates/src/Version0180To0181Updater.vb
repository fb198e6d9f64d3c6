Imports GallaTor.Data.SqlServer
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

    '''<summary>
    ''' Updater de version de la base InterServiceData :
    '''   Passage de la version 0.18.0 à la version 0.18.1
    '''</summary>
    Friend NotInheritable Class Version0180To0181Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 180, 181)
        End Sub

#End Region

#Region "Private methods"

        Protected Overrides Sub FillSqlCommands()
            ' Returns balance rows of fully paid, non-cancelled fee invoices that have no ATM
            ' bordereau on the invoice or on any of its payment rows, and no ATM transfer on the
            ' cotisation. The organisme tested is the cotisation's CdOrganismePrest. A
            ' @FilterCdDemFact of 0 or below keeps every request, and NULL returns nothing. Only
            ' payment rows on an ATM bordereau are joined, so each invoice's balance rows come once.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @Exercice char(2)," & Environment.NewLine &
                            "       @FilterCdDemFact int /* Le filtre est actif si la valeur est supérieure à 0 */" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT bil.*" & Environment.NewLine &
                            "     FROM dbo.V_FAC_FACTURE_COTISATION fa" & Environment.NewLine &
                            "     INNER JOIN dbo.V_FAC_BILAN_CVO_Facture bil ON fa.IdFacture = bil.CdFacture" & Environment.NewLine &
                            "     INNER JOIN dbo.FAC_COMPL_COTISATION cot ON fa.CdComplCotisation = cot.IdComplCotisation" & Environment.NewLine &
                            "     LEFT JOIN dbo.V_FAC_PAIEMENT_BORDEREAU pa ON pa.CdFacture = fa.IdFacture AND pa.CdBordereauATM IS NOT NULL" & Environment.NewLine &
                            "     WHERE ((fa.ExerciceDemFact=@Exercice)" & Environment.NewLine &
                            "        AND (fa.CdOrganismePrest=@CdOrganisme)" & Environment.NewLine &
                            "        AND (fa.ResteAPayer=0)" & Environment.NewLine &
                            "        AND (fa.CdBordereauATM IS NULL)" & Environment.NewLine &
                            "        AND (fa.Annule=0)" & Environment.NewLine &
                            "        AND (pa.CdBordereauATM IS NULL)" & Environment.NewLine &
                            "        AND NOT EXISTS (SELECT 1 FROM dbo.V_FAC_PAIEMENT_BORDEREAU pa2 WHERE pa2.CdFacture = fa.IdFacture AND pa2.CdBordereauATM IS NOT NULL)" & Environment.NewLine &
                            "        AND (cot.CdComplCotisTrfAtm IS NULL)" & Environment.NewLine &
                            "        AND ((@FilterCdDemFact<=0) OR ((@FilterCdDemFact>0) AND (fa.CdDemandeFact=@FilterCdDemFact))))" & Environment.NewLine &
                            "     ORDER BY fa.NumOrdre ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

#End Region

    End Class

End Namespace
