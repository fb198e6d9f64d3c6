' Replaces the flags IsIpgCpbBovins and IsIpgOvins of FAC_PRESTATIONS with a single required IsIpg
' column, and rewrites Action_FAC_PRESTATIONS to read and write it. MajPrestation queues the work
' as one ordered sequence: add the column, derive its values from the old flags and the category,
' and turn the remaining NULLs into 0. It then makes the column NOT NULL, drops the old columns
' and replaces the procedure. Moving any step earlier breaks a later one.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0152To0153Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 152, 153)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Gestion des prestations
            MajPrestation()
        End Sub
#End Region

#Region "MAJ Prestation"
        Private Sub MajPrestation()
            ' Added as nullable so that existing rows can be filled first; the NOT NULL constraint
            ' only comes once every row has a value.
            EnqueueCreateColumn("dbo", "FAC_PRESTATIONS", "IsIpg", "bit", True)
            ' A row is flagged when either old flag equals 1. A NULL flag paired with a 0 leaves
            ' the condition unknown, so that row stays untouched here and is settled by the next
            ' statements.
            Enqueue("UPDATE dbo.FAC_PRESTATIONS SET IsIpg=1 WHERE ((IsIpgCpbBovins=1) OR (IsIpgOvins=1));")
            ' Category IPGPO also counts, whatever the old flags hold: a row with both flags at 0
            ' and CdCategorie 'IPGPO' becomes 1 here.
            Enqueue("UPDATE dbo.FAC_PRESTATIONS SET IsIpg=1 WHERE CdCategorie='IPGPO';")
            ' Every row not set above, such as one with both flags at 0 in category 'ECBOV', gets
            ' 0. Without this step, the ALTER COLUMN that follows would fail on the remaining
            ' NULLs.
            Enqueue("UPDATE dbo.FAC_PRESTATIONS SET IsIpg=0 WHERE IsIpg IS NULL;")
            Enqueue("ALTER TABLE dbo.FAC_PRESTATIONS ALTER COLUMN IsIpg bit NOT NULL;")
            ' The old flags are dropped only after their values have been copied into IsIpg,
            ' because the first UPDATE reads them.
            EnqueueDropColumn("dbo", "FAC_PRESTATIONS", "IsIpgCpbBovins", True)
            EnqueueDropColumn("dbo", "FAC_PRESTATIONS", "IsIpgOvins", True)

            ' @IsIpg has no default, so every call must supply it. In mode 'I', the new row's
            ' identity comes back through @IdPrestation via SCOPE_IDENTITY, which ignores
            ' identities produced by triggers. In 'U' and 'D', the same parameter is the input
            ' key, and an unknown id affects no rows. Any other mode does nothing.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_PRESTATIONS" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdPrestation int OUTPUT," & Environment.NewLine &
                            "       @CodePrestation varchar(10)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdCategorie varchar(5)," & Environment.NewLine &
                            "       @LibPrestation varchar(100)," & Environment.NewLine &
                            "       @LibForPrint varchar(100)," & Environment.NewLine &
                            "       @DtDebValidite datetime," & Environment.NewLine &
                            "       @DtFinValidite datetime," & Environment.NewLine &
                            "       @TypeSpecial varchar(4)," & Environment.NewLine &
                            "       @TauxRemisePrelAuto decimal(5,2)," & Environment.NewLine &
                            "       @IsIpg bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_PRESTATIONS" & Environment.NewLine &
                            "                   (CodePrestation," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    CdCategorie," & Environment.NewLine &
                            "                    LibPrestation," & Environment.NewLine &
                            "                    LibForPrint," & Environment.NewLine &
                            "                    DtDebValidite," & Environment.NewLine &
                            "                    DtFinValidite," & Environment.NewLine &
                            "                    TypeSpecial," & Environment.NewLine &
                            "                    TauxRemisePrelAuto," & Environment.NewLine &
                            "                    IsIpg)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CodePrestation," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @CdCategorie," & Environment.NewLine &
                            "                    @LibPrestation," & Environment.NewLine &
                            "                    @LibForPrint," & Environment.NewLine &
                            "                    @DtDebValidite," & Environment.NewLine &
                            "                    @DtFinValidite," & Environment.NewLine &
                            "                    @TypeSpecial," & Environment.NewLine &
                            "                    @TauxRemisePrelAuto," & Environment.NewLine &
                            "                    @IsIpg);" & Environment.NewLine &
                            "            SET @IdPrestation = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_PRESTATIONS" & Environment.NewLine &
                            "            SET CodePrestation=@CodePrestation," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdCategorie=@CdCategorie," & Environment.NewLine &
                            "                LibPrestation=@LibPrestation," & Environment.NewLine &
                            "                LibForPrint=@LibForPrint," & Environment.NewLine &
                            "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                            "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                            "                TypeSpecial=@TypeSpecial," & Environment.NewLine &
                            "                TauxRemisePrelAuto=@TauxRemisePrelAuto," & Environment.NewLine &
                            "                IsIpg=@IsIpg" & Environment.NewLine &
                            "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                            "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine &
                            "END")
        End Sub
#End Region

    End Class
End Namespace
