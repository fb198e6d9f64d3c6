' Moves a SQL Server database from schema version 119 to 120 by redefining two existing stored
' procedures over FAC_PRESTATIONS. The constructor gives the base updater a data worker, a checker
' and the version pair, and FillSqlCommands queues the ALTER statements for the base class to use.
Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0119To0120Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
        ' The last two arguments are the schema versions before and after these commands run.
        MyBase.New(InterServicesDataWorker.NewInstance(),
                   New InterServicesDataChecker(),
                   119, 120)
    End Sub

    ''' <summary>
    ''' ALTER is used rather than CREATE, so both procedures must already exist in the target
    ''' database.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' Redefines the lookup by organisme code and prestation code so that it returns every
        ' column of the matching rows.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_get_FAC_PRESTATIONS_Code" & Environment.NewLine &
                               "       @CdOrganisme char(5)," & Environment.NewLine &
                               "       @CodePrestation varchar(10)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT *" & Environment.NewLine &
                               "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                               "     WHERE ((CdOrganisme=@CdOrganisme) AND (CodePrestation=@CodePrestation))" & Environment.NewLine &
                               "END")
        ' Uses the same filter but returns only the count of matching rows; here the parameter
        ' @CdPrestation is compared against the CodePrestation column.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getexists_FAC_PRESTATIONS" & Environment.NewLine &
                               vbTab & "   @CdOrganisme char(5)," & Environment.NewLine &
                               "       @CdPrestation varchar(10)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT COUNT(*)" & Environment.NewLine &
                               "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                               "     WHERE ((CdOrganisme=@CdOrganisme) AND (CodePrestation=@CdPrestation))" & Environment.NewLine &
                               "END")
    End Sub

End Class
End Namespace
