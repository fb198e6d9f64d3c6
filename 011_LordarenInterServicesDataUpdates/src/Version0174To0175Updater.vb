' Upgrades the InterServices SQL Server schema from version 174 to 175 by adding one stored
' procedure. The constructor hands the base updater a data worker, a checker and the version pair,
' and FillSqlCommands queues the script for the base class to run.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0174To0175Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 174, 175)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' The procedure returns invoices paid under a bordereau of one organisme, with both
            ' date bounds inclusive. Campagne and Espece use LIKE, so a caller can pass '%' to
            ' match all, but patterns longer than two characters are cut by varchar(2). An invoice
            ' with several payments appears once per payment row. The whole CREATE is one queued
            ' item because it must stand alone in its batch.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_BordereauAnneeEspecePeriode" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @Campagne varchar(2)," & Environment.NewLine &
                            "       @Espece varchar(2)," & Environment.NewLine &
                            "       @DtDebut datetime," & Environment.NewLine &
                            "       @DtFin datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT fac.*" & Environment.NewLine &
                            "     FROM dbo.FAC_PAIEMENT pa" & Environment.NewLine &
                            "     INNER JOIN dbo.FAC_FACTURE fac ON pa.CdFacture = fac.IdFacture" & Environment.NewLine &
                            "     INNER JOIN dbo.FAC_BORDEREAU bord ON pa.CdBordereau = bord.IdBordereau" & Environment.NewLine &
                            "     INNER JOIN dbo.FAC_TYPE_COTISATION typCot ON bord.CdTypeCotisation = typCot.IdTypeCotisation" & Environment.NewLine &
                            "     WHERE bord.CdOrganisme = @CdOrganisme" & Environment.NewLine &
                            "       AND typCot.CdCampagne like @Campagne" & Environment.NewLine &
                            "       AND typCot.Espece like @Espece" & Environment.NewLine &
                            "       AND bord.DtEmission BETWEEN @DtDebut AND @DtFin" & Environment.NewLine &
                            "     ORDER BY bord.NumOrdre ASC, fac.NumOrdre ASC" & Environment.NewLine &
                            "END")
        End Sub

    End Class

End Namespace
