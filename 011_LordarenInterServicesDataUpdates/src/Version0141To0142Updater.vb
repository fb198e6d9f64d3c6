' Moves the database from schema version 141 to 142 by queuing a single statement. That statement
' creates a lookup procedure on dbo.FAC_COMPL_COTISATION.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0141To0142Updater

        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 141, 142)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            Maj_FAC_COMPL_COTISATION()
        End Sub

        ''' <summary>
        ''' Uses CREATE rather than ALTER, so the step expects the procedure not to exist yet. The
        ''' procedure returns at most one row for a tiers number and contribution type. With no
        ''' ORDER BY, which row comes back when several match is not fixed.
        ''' </summary>
        Private Sub Maj_FAC_COMPL_COTISATION()
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_COMPL_COTISATION_TiersTyCot" & Environment.NewLine &
                            "       @NumeroTiers varchar(16)," & Environment.NewLine &
                            "       @CdTypeCotisation int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT TOP(1) *" & Environment.NewLine &
                            "     FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "     WHERE NumeroTiers=@NumeroTiers AND CdTypeCotisation=@CdTypeCotisation" & Environment.NewLine &
                            "END")
        End Sub

    End Class

End Namespace
