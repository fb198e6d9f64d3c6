Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Brings the schema from version 96 to 97 by creating two query procedures.
    ''' </summary>
    Friend NotInheritable Class Version0096To0097Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Built like the previous step's updater: a worker from
        ''' InterServicesDataWorker.NewInstance and a new InterServicesDataChecker are passed to the
        ''' base class.
        ''' </summary>
        Public Sub New()
            ' 96 is where the previous step ends, and 97 is where Version0097To0098Updater starts.
            MyBase.New(
                      InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       96,
                       97)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ''SF-2025/09 : ajout suivi impayé CL
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_SuiviImpayeCL" & Environment.NewLine &
                  "       @DtMaxEmissionFact datetime" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  Environment.NewLine &
                  "  SELECT fa.*" & Environment.NewLine &
                  "  FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                  "  INNER JOIN EDE.belterex.CL_UL ul ON fa.NumeroTiers = ul.Cheptel" & Environment.NewLine &
                  "  INNER JOIN dbo.FAC_MUSE_TITRE ti ON fa.CdMuseTitre = ti.IdMuseTitre" & Environment.NewLine &
                  "  WHERE ((ti.DtTitre<=@DtMaxEmissionFact) AND (fa.ResteAPayer>0) AND (ul.TDaCes IS NULL) AND (fa.Annule=0));" & Environment.NewLine &
                  Environment.NewLine &
                  "END")

            ''SF-11/2025
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_Give_MaxDatePaiement_TiersOrganisme" & Environment.NewLine &
                  "       @TypeTiers int," & Environment.NewLine &
                  "       @NumeroTiers varchar(16)," & Environment.NewLine &
                  "       @CdOrganisme char(5)" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  Environment.NewLine &
                  "  SELECT MAX(pa.DtPaiement) AS MaxDtPaiement" & Environment.NewLine &
                  "  FROM dbo.FAC_PAIEMENT pa" & Environment.NewLine &
                  "  INNER JOIN dbo.FAC_FACTURE fa ON pa.CdFacture=fa.IdFacture" & Environment.NewLine &
                  "  WHERE ((fa.TypeTiers=@TypeTiers)" & Environment.NewLine &
                  "     AND (fa.NumeroTiers=@NumeroTiers)" & Environment.NewLine &
                  "     AND (fa.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                  "     AND (fa.ResteAPayer=0));" & Environment.NewLine &
                  Environment.NewLine &
                  "END")

        End Sub

    End Class

End Namespace
