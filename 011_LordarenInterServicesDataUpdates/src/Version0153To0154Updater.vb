Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Step 153 to 154. It replaces the IsIpg flag with a Groupe code and registers the group codes
    ''' in REF_DIVERS.
    ''' </summary>
    Friend NotInheritable Class Version0153To0154Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        ''' <summary>
        ''' The base class receives a new worker from InterServicesDataWorker.NewInstance, a new
        ''' InterServicesDataChecker, and the numbers 153 and 154. When a later step is added, its
        ''' constructor should start from 154 so that the version numbers keep chaining.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 153, 154)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Gestion des prestations
            MajPrestation()

            ' Ajout de paramètres de Référence
            MajRefDivers()
        End Sub
#End Region

#Region "MAJ Prestation"
        Private Sub MajPrestation()
            ' Ajout du champ groupe dans la table Prestation
            EnqueueCreateColumn("dbo", "FAC_PRESTATIONS", "Groupe", "varchar(4)", True)
            ' Only IPG prestations get a group here. Rows with IsIpg = 0 are not touched, and
            ' nothing in this step assigns the 'CL' group to any prestation.
            Enqueue("UPDATE dbo.FAC_PRESTATIONS SET Groupe='IPG' WHERE IsIpg=1;")

            ' Suppression de l'ancien champ IsIpg
            EnqueueDropColumn("dbo", "FAC_PRESTATIONS", "IsIpg", True)

            ' Modification de la procédure SQL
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
                            "       @Groupe varchar(4)" & Environment.NewLine &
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
                            "                    Groupe)" & Environment.NewLine &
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
                            "                    @Groupe);" & Environment.NewLine &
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
                            "                Groupe=@Groupe" & Environment.NewLine &
                            "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                            "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine &
                            "END")
        End Sub
#End Region

#Region "MAJ REF_DIVERS"
        ''' <summary>
        ''' Group codes for FAC_PRESTATIONS.Groupe, listed by Ordre. Each ValRef must fit within
        ''' Groupe's four characters.
        ''' </summary>
        Private Sub MajRefDivers()
            ' FillSqlCommands calls MajRefDivers second, so these rows are queued after the
            ' FAC_PRESTATIONS changes. The ValRef 'IPG' is the same literal that MajPrestation
            ' writes into Groupe, so the prestations migrated from IsIpg = 1 point to this entry.
            ' It is 3 characters long, which fits the varchar(4) column. It takes Ordre 1, so it
            ' is listed first under CodeRef 'GRPRES'.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) " &
                    "VALUES ('GRPRES', 'IPG', 'Prestations IPG', 1);")
            ' The second 'GRPRES' entry has Ordre 2, so it follows 'IPG'. Its ValRef 'CL' is 2
            ' characters long, within Groupe's four. These inserts give only CodeRef, ValRef,
            ' LibRef and Ordre, so any other REF_DIVERS column takes its default or NULL. If
            ' another group code is added, it should use the next Ordre and the same CodeRef
            ' 'GRPRES'.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) " &
                    "VALUES ('GRPRES', 'CL', 'Prestations CL', 2);")
        End Sub
#End Region

    End Class
End Namespace
