' Adds a five-character prefix column to FAC_CATEGORIE_PRESTATIONS and rewrites
' Action_FAC_CATEGORIE_PRESTATIONS so that inserts and updates carry it. It then fills the column
' with 'IPG' for four categories of organisme CAIAE. Finally it adds a DT_INIT_PREL_BELLEMEX row
' to REF_PARAM. That insert relies on the table created in step 148 to 149 and on the RefBoolean
' column added in step 149 to 150.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0151To0152Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 151, 152)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Ajout d'un prefixe de dossier Bellemex pour les catégories de prestation
            MajCategoriePrestation()

            ' Ajout du paramètre de gestion de la date d'initialisation de la gestion des prélèvement automatiques via Bellemex
            AddParam()
        End Sub
#End Region

#Region "Ajout du champ 'PrefixeCategorieBellemex' dans 'FAC_CATEGORIE_PRESTATIONS'"
        ''' <summary>
        ''' Queues its statements in a fixed order: first the new column, then the procedure that
        ''' writes it, then the values for existing rows. The later statements name the column, so
        ''' it must come first.
        ''' </summary>
        Private Sub MajCategoriePrestation()
            ' Without this column, altering the procedure below would fail, because SQL Server
            ' resolves the column names of an existing table when it compiles the procedure.
            EnqueueCreateColumn("dbo", "FAC_CATEGORIE_PRESTATIONS", "PrefixeCategorieBellemex", "varchar(5)", True)

            ' The new parameter has no default, so every caller must now pass
            ' @PrefixeCategorieBellemex. @MODE 'I', 'U' or 'D' selects insert, update or delete;
            ' any other value does nothing. Update and delete match on IdCategorie plus
            ' CdOrganisme. When that pair does not exist, they affect no rows and raise no error.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdCategorie varchar(5)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @LibCategorie varchar(30)," & Environment.NewLine &
                            "       @EstTypeSpecial bit," & Environment.NewLine &
                            "       @PrefixeCategorieBellemex varchar(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "                   (IdCategorie," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    LibCategorie," & Environment.NewLine &
                            "                    EstTypeSpecial," & Environment.NewLine &
                            "                    PrefixeCategorieBellemex)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@IdCategorie," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @LibCategorie," & Environment.NewLine &
                            "                    @EstTypeSpecial," & Environment.NewLine &
                            "                    @PrefixeCategorieBellemex);" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "            SET IDCategorie=@IDCategorie," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                LibCategorie=@LibCategorie," & Environment.NewLine &
                            "                EstTypeSpecial=@EstTypeSpecial," & Environment.NewLine &
                            "                PrefixeCategorieBellemex=@PrefixeCategorieBellemex" & Environment.NewLine &
                            "            WHERE (IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "            WHERE (IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                            "END")

            ' Only four categories of CdOrganisme 'CAIAE' get the prefix: ECBOV, IPGBO, IPGOC and
            ' IPGPO all receive 'IPG'. A pair absent from the table updates nothing, and every
            ' other row keeps the value the column received on creation.
            Enqueue("UPDATE dbo.FAC_CATEGORIE_PRESTATIONS SET PrefixeCategorieBellemex='IPG' WHERE (IdCategorie='ECBOV' AND CdOrganisme='CAIAE');")
            Enqueue("UPDATE dbo.FAC_CATEGORIE_PRESTATIONS SET PrefixeCategorieBellemex='IPG' WHERE (IdCategorie='IPGBO' AND CdOrganisme='CAIAE');")
            Enqueue("UPDATE dbo.FAC_CATEGORIE_PRESTATIONS SET PrefixeCategorieBellemex='IPG' WHERE (IdCategorie='IPGOC' AND CdOrganisme='CAIAE');")
            Enqueue("UPDATE dbo.FAC_CATEGORIE_PRESTATIONS SET PrefixeCategorieBellemex='IPG' WHERE (IdCategorie='IPGPO' AND CdOrganisme='CAIAE');")
        End Sub
#End Region

#Region "Ajout d'un nouveau paramètre"
        ''' <summary>
        ''' Adds one REF_PARAM row whose value columns are all NULL except RefBoolean, which is set
        ''' to 0. CodeRef is the primary key, so running this insert a second time fails on a
        ''' duplicate key.
        ''' </summary>
        Private Sub AddParam()
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, RefBoolean, Commentaire) " &
                    "VALUES ('DT_INIT_PREL_BELLEMEX',NULL, NULL, NULL, 0, 'Date d''initialisation de la gestion des prélèvements automatique sous BELLEMEX.');")
        End Sub
#End Region

    End Class
End Namespace
