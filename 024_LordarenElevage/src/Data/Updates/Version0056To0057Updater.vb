Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Moves the schema from 56 to 57 by adding the two age limits to MANELV_SECTION and to its
    ''' procedure.
    ''' </summary>
    Friend NotInheritable Class Version0056To0057Updater
        Inherits BaseSqlServerUpdater

        ' **** CONSTRUCTEUR **** 
        Public Sub New()
            ' The step runs only on a database at version 56 and marks it 57. The rewritten
            ' Action_MANELV_SECTION declares @AgeMinimum and @AgeMaximum with no defaults, so from
            ' version 57 on, every call to it must supply both parameters or SQL Server rejects
            ' the call. Unlike the animal and alert procedures, this one sets no DCRE/DMAJ audit
            ' columns and takes no @CurrentUser.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 56, 57)
        End Sub

        ' **** REMPLISSAGE DE LA FILE **** 
        Protected Overrides Sub FillSqlCommands()

            ' **** MODIFICATION TABLE MANELV_SECTION  ****
            EnqueueCreateColumn("ede", "MANELV_SECTION", "AgeMinimum", "int", True)
            ' Both columns are queued before the ALTER PROCEDURE because its INSERT and UPDATE
            ' name them, and the procedure cannot compile against a table that lacks them.
            EnqueueCreateColumn("ede", "MANELV_SECTION", "AgeMaximum", "int", True)

            ' **** MODIFICATION PROCEDURE Action_MANELV_SECTION  ****
            EnqueueWithInfo(
"ALTER PROCEDURE ede.Action_MANELV_SECTION" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdSection int OUTPUT," & Environment.NewLine &
"       @CdGroupe int," & Environment.NewLine &
"       @NumOrdre int," & Environment.NewLine &
"       @Description varchar(60)," & Environment.NewLine &
"       @Categorie char(2)," & Environment.NewLine &
"       @Sexe char(1)," & Environment.NewLine &
"       @NumLactationMin smallint," & Environment.NewLine &
"       @NumLactationMax smallint," & Environment.NewLine &
"       @AgeMinimum int," & Environment.NewLine &
"       @AgeMaximum int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"     BEGIN" & Environment.NewLine &
"       INSERT INTO ede.MANELV_SECTION" & Environment.NewLine &
"       	 (CdGroupe," & Environment.NewLine &
"          NumOrdre," & Environment.NewLine &
"          Description," & Environment.NewLine &
"          Categorie," & Environment.NewLine &
"          Sexe," & Environment.NewLine &
"          NumLactationMin," & Environment.NewLine &
"          NumLactationMax," & Environment.NewLine &
"          AgeMinimum," & Environment.NewLine &
"          AgeMaximum)" & Environment.NewLine &
"       VALUES" & Environment.NewLine &
"         (@CdGroupe," & Environment.NewLine &
"          @NumOrdre," & Environment.NewLine &
"          @Description," & Environment.NewLine &
"          @Categorie," & Environment.NewLine &
"          @Sexe," & Environment.NewLine &
"          @NumLactationMin," & Environment.NewLine &
"          @NumLactationMax," & Environment.NewLine &
"          @AgeMinimum," & Environment.NewLine &
"          @AgeMaximum);" & Environment.NewLine &
"       SET @IdSection = SCOPE_IDENTITY();" & Environment.NewLine &
"     END" & Environment.NewLine &
Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"       UPDATE ede.MANELV_SECTION" & Environment.NewLine &
"       SET CdGroupe=@CdGroupe," & Environment.NewLine &
"           NumOrdre=@NumOrdre," & Environment.NewLine &
"           Description=@Description," & Environment.NewLine &
"           Categorie=@Categorie," & Environment.NewLine &
"           Sexe=@Sexe," & Environment.NewLine &
"           NumLactationMin=@NumLactationMin," & Environment.NewLine &
"           NumLactationMax=@NumLactationMax," & Environment.NewLine &
"           AgeMinimum=@AgeMinimum," & Environment.NewLine &
"           AgeMaximum=@AgeMaximum" & Environment.NewLine &
"       WHERE IdSection=@IdSection;" & Environment.NewLine &
Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"       DELETE FROM ede.MANELV_SECTION" & Environment.NewLine &
"       WHERE IdSection=@IdSection;" & Environment.NewLine &
Environment.NewLine &
"END")

        End Sub

    End Class

End Namespace
