' Adds a Courriel column to progs.AUTH_USERS, makes AllowedOrganismes a non-null varchar(255),
' then redefines progs.Action_AUTH_USERS so its insert and update write the new column. The column
' changes are queued ahead of the procedure because SQL Server checks the columns of an existing
' table when the procedure is altered, and the body names Courriel.
Imports GallaTor.Data.SQLServer

Namespace Lordaren.Elevage.Data.Updates
  ''' <summary>
  ''' Sealed and visible only inside its assembly; it adds only the constructor and the queued
  ''' commands to its base.
  ''' </summary>
  Friend NotInheritable Class Version0030To0031Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' Hands the base updater a new worker, a new checker and the numbers 30 and 31.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 30, 31)
    End Sub

    Protected Overrides Sub FillSqlCommands()
      ' The column is varchar(100), the same width as the procedure's @Courriel parameter, so any
      ' value the procedure accepts fits without truncation.
      EnqueueCreateColumn("progs", "AUTH_USERS", "Courriel", "varchar(100)", False, False, "'mail@site.com'")
      ' Setting NOT NULL fails on SQL Server if any existing row holds NULL in AllowedOrganismes.
      ' The 255 width matches @AllowedOrganismes.
      Enqueue("ALTER TABLE progs.AUTH_USERS ALTER COLUMN AllowedOrganismes varchar(255) NOT NULL;")

      ' @MODE picks the action. 'I' inserts a row and sets @IdUser from SCOPE_IDENTITY, ignoring
      ' any value passed in. 'U' overwrites every column of the row with that @IdUser, 'D' deletes
      ' that row, and any other value does nothing. The three IF tests are independent, but a
      ' char(1) mode matches at most one. @Courriel has no default, so every caller must now
      ' supply it.
      EnqueueWithInfo("ALTER PROCEDURE progs.Action_AUTH_USERS" & Environment.NewLine _
                      & "       @MODE char(1)," & Environment.NewLine _
                      & "       @IdUser int OUTPUT," & Environment.NewLine _
                      & "       @Active char(1)," & Environment.NewLine _
                      & "       @WindowsIdentity varchar(50)," & Environment.NewLine _
                      & "       @Domaine varchar(20)," & Environment.NewLine _
                      & "       @NomCourt varchar(10)," & Environment.NewLine _
                      & "       @Nom varchar(30)," & Environment.NewLine _
                      & "       @Prenom varchar(30)," & Environment.NewLine _
                      & "       @CdOrganisme char(5)," & Environment.NewLine _
                      & "       @AllowedOrganismes varchar(255)," & Environment.NewLine _
                      & "       @Courriel varchar(100)" & Environment.NewLine _
                      & "AS" & Environment.NewLine _
                      & "BEGIN" & Environment.NewLine _
                      & Environment.NewLine _
                      & "       IF (@MODE='I')" & Environment.NewLine _
                      & "       BEGIN" & Environment.NewLine _
                      & "            INSERT INTO progs.AUTH_USERS" & Environment.NewLine _
                      & "                   (Active," & Environment.NewLine _
                      & "                    WindowsIdentity," & Environment.NewLine _
                      & "                    Domaine," & Environment.NewLine _
                      & "                    NomCourt," & Environment.NewLine _
                      & "                    Nom," & Environment.NewLine _
                      & "                    Prenom," & Environment.NewLine _
                      & "                    CdOrganisme," & Environment.NewLine _
                      & "                    AllowedOrganismes," & Environment.NewLine _
                      & "                    Courriel)" & Environment.NewLine _
                      & "            VALUES" & Environment.NewLine _
                      & "                   (@Active," & Environment.NewLine _
                      & "                    @WindowsIdentity," & Environment.NewLine _
                      & "                    @Domaine," & Environment.NewLine _
                      & "                    @NomCourt," & Environment.NewLine _
                      & "                    @Nom," & Environment.NewLine _
                      & "                    @Prenom," & Environment.NewLine _
                      & "                    @CdOrganisme," & Environment.NewLine _
                      & "                    @AllowedOrganismes," & Environment.NewLine _
                      & "                    @Courriel);" & Environment.NewLine _
                      & "            SET @IdUser = SCOPE_IDENTITY();" & Environment.NewLine _
                      & "       END" & Environment.NewLine _
                      & Environment.NewLine _
                      & "       IF (@MODE='U')" & Environment.NewLine _
                      & "            UPDATE progs.AUTH_USERS" & Environment.NewLine _
                      & "            SET Active=@Active," & Environment.NewLine _
                      & "                WindowsIdentity=@WindowsIdentity," & Environment.NewLine _
                      & "                Domaine=@Domaine," & Environment.NewLine _
                      & "                NomCourt=@NomCourt," & Environment.NewLine _
                      & "                Nom=@Nom," & Environment.NewLine _
                      & "                Prenom=@Prenom," & Environment.NewLine _
                      & "                CdOrganisme=@CdOrganisme," & Environment.NewLine _
                      & "                AllowedOrganismes=@AllowedOrganismes," & Environment.NewLine _
                      & "                Courriel=@Courriel" & Environment.NewLine _
                      & "            WHERE IdUser=@IdUser;" & Environment.NewLine _
                      & Environment.NewLine _
                      & "       IF (@MODE='D')" & Environment.NewLine _
                      & "            DELETE FROM progs.AUTH_USERS" & Environment.NewLine _
                      & "            WHERE IdUser=@IdUser;" & Environment.NewLine _
                      & Environment.NewLine _
                      & "END")
    End Sub

  End Class

End Namespace
