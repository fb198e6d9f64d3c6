' Defines one schema update step that adds a bit column, CanFlagPasseports, to dbo.FAC_PRESTATIONS
' and rewrites dbo.Action_FAC_PRESTATIONS to carry it. The step is built the same way as the
' 67-to-68 updater, with the numbers 68 and 69. The column is queued before the procedure because
' the new procedure text refers to it.
Imports GallaTor.Data.SqlServer
Imports GallaTor.Data
Imports Lordaren.InterServices.Data.Updates
Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Database updater from version 0068 to version 0069
    ''' </summary>
    Friend NotInheritable Class Version0068To0069Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' New instance
        ''' </summary>
        Public Sub New()
            ' The first number, 68, equals the second number of the preceding updater, which keeps
            ' the steps chained.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 68, 69)
        End Sub

        ''' <summary>
        ''' Fills sql commands
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' This command must come before the ALTER PROCEDURE below. SQL Server rejects a
            ' procedure that names a column missing from an existing table, so the column has to
            ' exist first. As a bit column, CanFlagPasseports holds only 0, 1 or NULL. The string
            ' "0" is passed last, with the same True and False flags used in the previous step.
            EnqueueCreateColumn("dbo", "FAC_PRESTATIONS", "CanFlagPasseports", "bit", True, False, "0")

            ' This text is sent on its own because ALTER PROCEDURE must be the first statement in
            ' its batch. 'I' inserts a row and hands back the new IdPrestation through
            ' SCOPE_IDENTITY(). 'U' rewrites all twelve data columns of the matching row, so a
            ' caller that changes one field must still pass the current values of the others. 'D'
            ' removes that row, and a @MODE other than I, U or D does nothing. @CanFlagPasseports
            ' has no default, so callers using the older parameter list now fail.
            ' TauxRemisePrelAuto, as decimal(5,2), reaches at most 999.99.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_PRESTATIONS" & Environment.NewLine & _
                "       @MODE char(1)," & Environment.NewLine & _
                "       @IdPrestation int OUTPUT," & Environment.NewLine & _
                "       @CodePrestation varchar(10)," & Environment.NewLine & _
                "       @CdOrganisme char(5)," & Environment.NewLine & _
                "       @CdCategorie varchar(5)," & Environment.NewLine & _
                "       @LibPrestation varchar(100)," & Environment.NewLine & _
                "       @LibForPrint varchar(100)," & Environment.NewLine & _
                "       @CdInterlocuteur67 varchar(10)," & Environment.NewLine & _
                "       @CdInterlocuteur68 varchar(10)," & Environment.NewLine & _
                "       @DtDebValidite datetime," & Environment.NewLine & _
                "       @DtFinValidite datetime," & Environment.NewLine & _
                "       @TypeSpecial varchar(4)," & Environment.NewLine & _
                "       @TauxRemisePrelAuto decimal(5,2)," & Environment.NewLine & _
                "       @CanFlagPasseports bit" & Environment.NewLine & _
                "AS" & Environment.NewLine & _
                "BEGIN" & Environment.NewLine & _
                "     IF (@MODE='I')" & Environment.NewLine & _
                "            BEGIN" & Environment.NewLine & _
                "            INSERT INTO dbo.FAC_PRESTATIONS" & Environment.NewLine & _
                "                   (CodePrestation," & Environment.NewLine & _
                "                    CdOrganisme," & Environment.NewLine & _
                "                    CdCategorie," & Environment.NewLine & _
                "                    LibPrestation," & Environment.NewLine & _
                "                    LibForPrint," & Environment.NewLine & _
                "                    CdInterlocuteur67," & Environment.NewLine & _
                "                    CdInterlocuteur68," & Environment.NewLine & _
                "                    DtDebValidite," & Environment.NewLine & _
                "                    DtFinValidite," & Environment.NewLine & _
                "                    TypeSpecial," & Environment.NewLine & _
                "                    TauxRemisePrelAuto," & Environment.NewLine & _
                "                    CanFlagPasseports)" & Environment.NewLine & _
                "            VALUES" & Environment.NewLine & _
                "                   (@CodePrestation," & Environment.NewLine & _
                "                    @CdOrganisme," & Environment.NewLine & _
                "                    @CdCategorie," & Environment.NewLine & _
                "                    @LibPrestation," & Environment.NewLine & _
                "                    @LibForPrint," & Environment.NewLine & _
                "                    @CdInterlocuteur67," & Environment.NewLine & _
                "                    @CdInterlocuteur68," & Environment.NewLine & _
                "                    @DtDebValidite," & Environment.NewLine & _
                "                    @DtFinValidite," & Environment.NewLine & _
                "                    @TypeSpecial," & Environment.NewLine & _
                "                    @TauxRemisePrelAuto," & Environment.NewLine & _
                "                    @CanFlagPasseports);" & Environment.NewLine & _
                "            SET @IdPrestation = SCOPE_IDENTITY();" & Environment.NewLine & _
                "            END" & Environment.NewLine & _
                Environment.NewLine & _
                "     IF (@MODE='U')" & Environment.NewLine & _
                "            UPDATE dbo.FAC_PRESTATIONS" & Environment.NewLine & _
                "            SET CodePrestation=@CodePrestation," & Environment.NewLine & _
                "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                "                CdCategorie=@CdCategorie," & Environment.NewLine & _
                "                LibPrestation=@LibPrestation," & Environment.NewLine & _
                "                LibForPrint=@LibForPrint," & Environment.NewLine & _
                "                CdInterlocuteur67=@CdInterlocuteur67," & Environment.NewLine & _
                "                CdInterlocuteur68=@CdInterlocuteur68," & Environment.NewLine & _
                "                DtDebValidite=@DtDebValidite," & Environment.NewLine & _
                "                DtFinValidite=@DtFinValidite," & Environment.NewLine & _
                "                TypeSpecial=@TypeSpecial," & Environment.NewLine & _
                "                TauxRemisePrelAuto=@TauxRemisePrelAuto," & Environment.NewLine & _
                "                CanFlagPasseports=@CanFlagPasseports" & Environment.NewLine & _
                "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine & _
                Environment.NewLine & _
                "     IF (@MODE='D')" & Environment.NewLine & _
                "            DELETE FROM dbo.FAC_PRESTATIONS" & Environment.NewLine & _
                "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine & _
                Environment.NewLine & _
                "END")
        End Sub

    End Class

End Namespace
