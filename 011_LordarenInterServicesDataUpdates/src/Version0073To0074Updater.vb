' Adds a stored procedure to the inter-services SQL Server database as the update numbered 73 to
' 74. The constructor hands the base updater a new data worker, a new checker and the pair 73 and
' 74. FillSqlCommands then queues exactly one script, the procedure definition, through
' EnqueueWithInfo.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0073To0074Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' The numbers 73 and 74 match the class name, and the next updater passes 74 and 75 in
            ' the same order.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 73, 74)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' The created procedure first keeps rows from V_FAC_FACTURE_COTISATION that match the
            ' given contribution type and have Annule at 0, a set DtMiseEnFact, a null
            ' CdDemandeFact, a null DtTitre and NbPaiements at 0. It then returns every
            ' FAC_COMPL_COTISATION column for those rows, in NumOrdre order. DISTINCT also covers
            ' IdFacture and NumOrdre, so one complement tied to two invoices comes back twice.
            ' CREATE fails if the procedure already exists.
            EnqueueWithInfo(
                "CREATE PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_CotisationForValidation" & Environment.NewLine &
                "       @CdTypeCotisation int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     WITH" & Environment.NewLine &
                "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
                "     AS (" & Environment.NewLine &
                "         SELECT DISTINCT c.IdFacture, c.CdComplCotisation, c.NumOrdre" & Environment.NewLine &
                "         FROM dbo.V_FAC_FACTURE_COTISATION c" & Environment.NewLine &
                "         WHERE (" & Environment.NewLine &
                "                (c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.Annule=0)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.DtMiseEnFact Is Not Null)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.CdDemandeFact Is Null)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.DtTitre Is Null)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.NbPaiements=0)" & Environment.NewLine &
                "               )" & Environment.NewLine &
                "        )" & Environment.NewLine &
                Environment.NewLine &
                "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                "     SELECT c.*" & Environment.NewLine &
                "     FROM dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                "     INNER JOIN tmpListeCot l" & Environment.NewLine &
                "     ON (l.CdComplCotisation = c.IdComplCotisation)" & Environment.NewLine &
                "     ORDER BY l.NumOrdre ASC;" & Environment.NewLine &
                Environment.NewLine &
                "END"
                )
        End Sub

    End Class
End Namespace
