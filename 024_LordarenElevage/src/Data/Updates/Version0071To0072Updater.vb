' Queues three commands for this step, in order: create the column, fill it for one existing user,
' then redefine progs.Action_AUTH_USERS with the extra parameter. Both the UPDATE and the
' procedure name the new column, so they must run after it exists. Once the step has run, every
' caller of the procedure has to pass the new value as well.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Moves the schema from 71 to 72 by adding IdentifiantBellemex to progs.AUTH_USERS and to its
    ''' action procedure.
    ''' </summary>
    Friend NotInheritable Class Version0071To0072Updater
        Inherits BaseSqlServerUpdater

#Region "Constructors"

        Public Sub New()
            ' 71 and 72 link this step to the updater ending at 71 and to the one starting at 72.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 71, 72)
        End Sub

#End Region

#Region "BaseSqlServerUpdater implementation"

        ''' <summary>
        ''' All the work of this step is queued by the single call below.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Maj_AUTH_USERS()
        End Sub

        ''' <summary>
        ''' Ajout d'information pour l'authentification Bellemex : 
        ''' modification de la procédure progs.Action_AUTH_USERS, ajout du nouveau champ 
        ''' progs.AUTH_USERS.IdentifiantBellemex.
        ''' </summary>
        Private Sub Maj_AUTH_USERS()
            ' varchar(20) matches the @IdentifiantBellemex parameter defined below, so any value
            ' the procedure accepts fits the column.
            EnqueueCreateColumn("progs", "AUTH_USERS", "IdentifiantBellemex", "varchar(20)", True)
            ' Fills the new column only for rows whose Nom equals this one literal. Every other
            ' existing user keeps whatever the column creation left, and if no row matches, the
            ' statement changes nothing. Several users sharing that Nom would all receive the same
            ' identifier, since the WHERE does not narrow further.
            Enqueue("UPDATE progs.AUTH_USERS SET IdentifiantBellemex='durandp12x' WHERE Nom='DURAND';")
            ' @IdentifiantBellemex has no default, so existing callers must add it. A longer string
            ' passed to this varchar(20) parameter is cut to 20 characters without error. U with
            ' an @IdUser that matches no row updates nothing, and any @MODE besides I, U or D is
            ' ignored.
            EnqueueWithInfo("ALTER PROCEDURE progs.Action_AUTH_USERS" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdUser int OUTPUT," & Environment.NewLine &
                "       @Active char(1)," & Environment.NewLine &
                "       @WindowsIdentity varchar(50)," & Environment.NewLine &
                "       @Domaine varchar(20)," & Environment.NewLine &
                "       @NomCourt varchar(10)," & Environment.NewLine &
                "       @Nom varchar(30)," & Environment.NewLine &
                "       @Prenom varchar(30)," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @AllowedOrganismes varchar(255)," & Environment.NewLine &
                "       @Courriel varchar(100)," & Environment.NewLine &
                "       @IdentifiantBellemex varchar(20)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "       IF (@MODE='I')" & Environment.NewLine &
                "       BEGIN" & Environment.NewLine &
                "            INSERT INTO progs.AUTH_USERS" & Environment.NewLine &
                "                   (Active," & Environment.NewLine &
                "                    WindowsIdentity," & Environment.NewLine &
                "                    Domaine," & Environment.NewLine &
                "                    NomCourt," & Environment.NewLine &
                "                    Nom," & Environment.NewLine &
                "                    Prenom," & Environment.NewLine &
                "                    CdOrganisme," & Environment.NewLine &
                "                    AllowedOrganismes," & Environment.NewLine &
                "                    Courriel," & Environment.NewLine &
                "                    IdentifiantBellemex)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@Active," & Environment.NewLine &
                "                    @WindowsIdentity," & Environment.NewLine &
                "                    @Domaine," & Environment.NewLine &
                "                    @NomCourt," & Environment.NewLine &
                "                    @Nom," & Environment.NewLine &
                "                    @Prenom," & Environment.NewLine &
                "                    @CdOrganisme," & Environment.NewLine &
                "                    @AllowedOrganismes," & Environment.NewLine &
                "                    @Courriel," & Environment.NewLine &
                "                    @IdentifiantBellemex);" & Environment.NewLine &
                "            SET @IdUser = SCOPE_IDENTITY();" & Environment.NewLine &
                "       END" & Environment.NewLine &
                "       IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE progs.AUTH_USERS" & Environment.NewLine &
                "            SET Active=@Active," & Environment.NewLine &
                "                WindowsIdentity=@WindowsIdentity," & Environment.NewLine &
                "                Domaine=@Domaine," & Environment.NewLine &
                "                NomCourt=@NomCourt," & Environment.NewLine &
                "                Nom=@Nom," & Environment.NewLine &
                "                Prenom=@Prenom," & Environment.NewLine &
                "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                AllowedOrganismes=@AllowedOrganismes," & Environment.NewLine &
                "                Courriel=@Courriel," & Environment.NewLine &
                "                IdentifiantBellemex=@IdentifiantBellemex" & Environment.NewLine &
                "            WHERE IdUser=@IdUser;" & Environment.NewLine &
                "       IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM progs.AUTH_USERS" & Environment.NewLine &
                "            WHERE IdUser=@IdUser;" & Environment.NewLine &
                "END")
        End Sub

#End Region

    End Class

End Namespace
