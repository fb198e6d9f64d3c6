' Adds one reference row to dbo.REF_DIVERS and three stored procedures for version 130 to 131. The
' procedures return whole FAC_FACTURE rows filtered by service code, by organisation and year, or
' by organisation alone.
Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0130To0131Updater
  Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

  Public Sub New()
    MyBase.New(InterServicesDataWorker.NewInstance,
               New InterServicesDataChecker,
               130, 131)
  End Sub

  Protected Overrides Sub FillSqlCommands()
    Dim Sql As String

    ' The doubled quote in 'Appel d''offre' is SQL escaping and stores a single apostrophe. There
    ' is no existence check, so a second run adds the row again unless a key on REF_DIVERS rejects
    ' it.
    Sql = "INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYCOOS','AO','Appel d''offre',5);"
    Me.Enqueue(Sql)

    ' CREATE PROCEDURE fails if the name already exists and must be alone in its batch, hence one
    ' string per procedure.
    Sql = "CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_Prest" & Environment.NewLine _
    & "       @CdPrestation int" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     SELECT *" & Environment.NewLine _
    & "     FROM dbo.FAC_FACTURE" & Environment.NewLine _
    & "     WHERE CdPrestation=@CdPrestation" & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

    Sql = "CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_AnneeOrganisme" & Environment.NewLine _
    & "       @CdOrganisme char(5)," & Environment.NewLine _
    & "       @Annee char(2)" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     SELECT *" & Environment.NewLine _
    & "     FROM dbo.FAC_FACTURE" & Environment.NewLine _
    & "     WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

    Sql = "CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_Organisme" & Environment.NewLine _
    & "       @CdOrganisme char(5)" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     SELECT *" & Environment.NewLine _
    & "     FROM dbo.FAC_FACTURE" & Environment.NewLine _
    & "     WHERE CdOrganisme=@CdOrganisme" & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

  End Sub

End Class
End Namespace
