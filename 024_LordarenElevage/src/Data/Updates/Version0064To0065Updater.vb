' Moves the ede schema from version 64 to 65 by adding a LaitMeilleurControleMin column to
' MANELV_CRIT_PARTICIPATION. It then redefines Action_MANELV_CRIT_PARTICIPATION so the procedure
' reads and writes that column. The column is queued before the procedure, because SQL Server
' rejects a procedure body that names a column missing from an existing table.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Holds no state; the whole step lives in FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0064To0065Updater

        Inherits BaseSqlServerUpdater


        ''' <summary>
        ''' 64 and 65 are the source and target versions. 64 matches the target of the previous
        ''' updater in this document, and 65 is where the next one starts.
        ''' </summary>
        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 64, 65)
        End Sub

        ''' <summary>
        ''' Two commands are queued, the column before the procedure, and nothing reads the database
        ''' here. Existing criteria rows get no value for the new column from this step.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' decimal(3, 1) stores one digit after the point and two before it, so values run from
            ' -99.9 to 99.9. The procedure parameter below uses the same type, so a caller's value
            ' is not widened or cut when it is stored.
            EnqueueCreateColumn("ede", "MANELV_CRIT_PARTICIPATION", "LaitMeilleurControleMin", "decimal(3, 1)", True)
            ' ALTER PROCEDURE replaces the version-64 definition entirely. Every earlier parameter
            ' is therefore repeated, and @LaitMeilleurControleMin is appended last without a
            ' default, so callers must now supply sixteen parameters. The new value is written on
            ' insert and on update, and it plays no part in delete.
            EnqueueWithInfo("ALTER PROCEDURE ede.Action_MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdCritPart int OUTPUT," & Environment.NewLine &
                            "       @CdEvenement int," & Environment.NewLine &
                            "       @Commentaire varchar(250)," & Environment.NewLine &
                            "       @Race varchar(2)," & Environment.NewLine &
                            "       @Categorie varchar(2)," & Environment.NewLine &
                            "       @NumLact smallint," & Environment.NewLine &
                            "       @AgeMinimum int," & Environment.NewLine &
                            "       @AgeMaximum int," & Environment.NewLine &
                            "       @TbMinimum decimal(3, 1)," & Environment.NewLine &
                            "       @TaMinimum decimal(3, 1)," & Environment.NewLine &
                            "       @LaitMinimum int," & Environment.NewLine &
                            "       @AgePremVelageMinimum int," & Environment.NewLine &
                            "       @AgePremVelageMaximum int," & Environment.NewLine &
                            "       @LaitMeilleurControleMin decimal(3, 1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "     BEGIN" & Environment.NewLine &
                            "       INSERT INTO ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                            "       	 (CdEvenement," & Environment.NewLine &
                            "          Commentaire," & Environment.NewLine &
                            "          Race," & Environment.NewLine &
                            "          Categorie," & Environment.NewLine &
                            "          NumLact," & Environment.NewLine &
                            "          AgeMinimum," & Environment.NewLine &
                            "          AgeMaximum," & Environment.NewLine &
                            "          TbMinimum," & Environment.NewLine &
                            "          TaMinimum," & Environment.NewLine &
                            "          LaitMinimum," & Environment.NewLine &
                            "          AgePremVelageMinimum," & Environment.NewLine &
                            "          AgePremVelageMaximum," & Environment.NewLine &
                            "          LaitMeilleurControleMin)" & Environment.NewLine &
                            "       VALUES" & Environment.NewLine &
                            "       	 (@CdEvenement," & Environment.NewLine &
                            "          @Commentaire," & Environment.NewLine &
                            "          @Race," & Environment.NewLine &
                            "          @Categorie," & Environment.NewLine &
                            "          @NumLact," & Environment.NewLine &
                            "          @AgeMinimum," & Environment.NewLine &
                            "          @AgeMaximum," & Environment.NewLine &
                            "          @TbMinimum," & Environment.NewLine &
                            "          @TaMinimum," & Environment.NewLine &
                            "          @LaitMinimum," & Environment.NewLine &
                            "          @AgePremVelageMinimum," & Environment.NewLine &
                            "          @AgePremVelageMaximum," & Environment.NewLine &
                            "          @LaitMeilleurControleMin);" & Environment.NewLine &
                            "       SET @IdCritPart = SCOPE_IDENTITY();" & Environment.NewLine &
                            "     END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "       UPDATE ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                            "       SET CdEvenement=@CdEvenement," & Environment.NewLine &
                            "           Commentaire=@Commentaire," & Environment.NewLine &
                            "           Race=@Race," & Environment.NewLine &
                            "           Categorie=@Categorie," & Environment.NewLine &
                            "           NumLact=@NumLact," & Environment.NewLine &
                            "           AgeMinimum=@AgeMinimum," & Environment.NewLine &
                            "           AgeMaximum=@AgeMaximum," & Environment.NewLine &
                            "           TbMinimum=@TbMinimum," & Environment.NewLine &
                            "           TaMinimum=@TaMinimum," & Environment.NewLine &
                            "           LaitMinimum=@LaitMinimum," & Environment.NewLine &
                            "           AgePremVelageMinimum=@AgePremVelageMinimum," & Environment.NewLine &
                            "           AgePremVelageMaximum=@AgePremVelageMaximum," & Environment.NewLine &
                            "           LaitMeilleurControleMin=@LaitMeilleurControleMin" & Environment.NewLine &
                            "       WHERE IdCritPart=@IdCritPart;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "       DELETE FROM ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
                            "       WHERE IdCritPart=@IdCritPart;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

    End Class

End Namespace
