' Builds the SQL that moves the InterServices database from version 115 to 116: a new
' service-offer table with its index, foreign key, save and read procedures, and contract-type
' reference rows, then a link from article references to that table. FillSqlCommands passes each
' statement, in the order written, to the base class's Enqueue methods; nothing here runs SQL
' itself. The two private builders share no state but depend on order, because the second one's
' foreign key and usage-count procedure point at the table the first creates.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Mises à jour due 0115 au 0116
''' </summary>
Friend NotInheritable Class Version0115To0116Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
        ' 115 and 116 are the version step this updater covers; the other updaters here pass the
        ' next pairs in the same way.
        MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 115, 116)
    End Sub
    Protected Overrides Sub FillSqlCommands()
        ' Must stay first: the foreign key and the procedures queued by Maj_FAC_REFERENCE_ARTICLES
        ' reference dbo.FAC_OFFRE_SERVICE, which exists only once these commands have run.
        Create_FAC_OFFRE_SERVICE()
        Maj_FAC_REFERENCE_ARTICLES()
    End Sub

    Private Sub Create_FAC_OFFRE_SERVICE()

        ' The identity key starts at 1 and steps by 1, so callers never supply IdOffreService.
        ' Detail is the only nullable column, and TypeContrat holds a two-character code like
        ' those inserted into REF_DIVERS at the end of this method.
        EnqueueWithInfo("CREATE TABLE dbo.FAC_OFFRE_SERVICE (" & Environment.NewLine &
                         "  IdOffreService int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                         "  CdOrganisme char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  Intitule varchar(150) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  Detail varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine &
                         "  TypeContrat char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  CONSTRAINT FAC_OFFRE_SERVICE_pk PRIMARY KEY CLUSTERED (IdOffreService)" & Environment.NewLine &
                         "    WITH (" & Environment.NewLine &
                         "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                         "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                         ")" & Environment.NewLine &
                         "ON [PRIMARY]")
        ' Indexes CdOrganisme, the column filtered by sp_getcol_FAC_OFFRE_SERVICE_Organisme and
        ' checked by the foreign key to REF_ORGANISME below.
        EnqueueCreateIndex("dbo.FAC_OFFRE_SERVICE", "FAC_OFFRE_SERVICE_idx", "CdOrganisme", "PRIMARY")

        ' One save procedure switched by @MODE. 'I' inserts and writes the new identity back
        ' through the OUTPUT parameter via SCOPE_IDENTITY, ignoring any incoming @IdOffreService;
        ' on an empty table it returns 1. 'U' overwrites every column of the row with that id, and
        ' 'D' deletes it. Any other mode does nothing, and an unknown id under 'U' or 'D' affects
        ' no rows without raising an error. The three IF blocks are independent, but @MODE is a
        ' single character, so at most one matches.
        EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdOffreService int OUTPUT," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @Intitule varchar(150)," & Environment.NewLine &
                         "       @Detail varchar(250)," & Environment.NewLine &
                         "       @TypeContrat char(2)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "                   (CdOrganisme," & Environment.NewLine &
                         "                    Intitule," & Environment.NewLine &
                         "                    Detail," & Environment.NewLine &
                         "                    TypeContrat)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CdOrganisme," & Environment.NewLine &
                         "                    @Intitule," & Environment.NewLine &
                         "                    @Detail," & Environment.NewLine &
                         "                    @TypeContrat);" & Environment.NewLine &
                         "            SET @IdOffreService = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                Intitule=@Intitule," & Environment.NewLine &
                         "                Detail=@Detail," & Environment.NewLine &
                         "                TypeContrat=@TypeContrat" & Environment.NewLine &
                         "            WHERE IdOffreService = @IdOffreService;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "            WHERE IdOffreService = @IdOffreService;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

        ' Returns the full row for one id, or an empty result set when the id does not exist.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "       @IdOffreService int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "     WHERE IdOffreService=@IdOffreService" & Environment.NewLine &
                         "END")

        ' Lists one organisme's offers sorted by Intitule, using the CdOrganisme index created
        ' above.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_OFFRE_SERVICE_Organisme" & Environment.NewLine &
                         "       @CdOrganisme char(5)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "     WHERE CdOrganisme=@CdOrganisme" & Environment.NewLine &
                         "     ORDER BY Intitule ASC" & Environment.NewLine &
                         "END")

        ' There is no ORDER BY, so callers cannot rely on the order of the rows.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_OFFRE_SERVICE_All" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "END")

        ' Both rules are NO ACTION, so an organisme that still owns offers cannot be deleted. The
        ' key is added while the new table is still empty, so no existing row can fail the check.
        EnqueueCreateForeignKey("dbo.FAC_OFFRE_SERVICE", "FAC_OFFRE_SERVICE_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")

        ' Reference values under CodeRef 'TYCOOS'. Each ValRef is two characters, the width of
        ' TypeContrat, and Ordre 1 to 4 sets the order in which they are listed.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYCOOS','TR','Tacite reconduction',1);")
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYCOOS','DP','Durée préfixe',2);")
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYCOOS','NA','N/A',3);")
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TYCOOS','RF','Remise de la fiche communication',4);")

    End Sub

    ''' <summary>
    ''' Links article references to offers: a column, an index, a foreign key, the rewritten save
    ''' procedure that writes the new column, and a usage count for offers.
    ''' </summary>
    Private Sub Maj_FAC_REFERENCE_ARTICLES()

        ' The new int column holds an IdOffreService value. It is created before the index and the
        ' foreign key that name it.
        EnqueueCreateColumn("dbo", "FAC_REFERENCE_ARTICLES", "CdOffreService", "int", False)
        ' Supports the COUNT in sp_getused_FAC_OFFRE_SERVICE and the foreign-key lookup when an
        ' offer is deleted.
        EnqueueCreateIndex("dbo.FAC_REFERENCE_ARTICLES", "FAC_REFERENCE_ARTICLES_idx", "CdOffreService", "PRIMARY")
        ' With NO ACTION, deleting an offer that any article still references fails.
        ' sp_getused_FAC_OFFRE_SERVICE below lets a caller check for that first.
        EnqueueCreateForeignKey("dbo.FAC_REFERENCE_ARTICLES", "FAC_REFERENCE_ARTICLES_fk2", "CdOffreService", "dbo.FAC_OFFRE_SERVICE", "IdOffreService", "NO ACTION", "NO ACTION")

        ' @CdOffreService is a new last parameter, so every caller of this procedure must now pass
        ' it. 'U' and 'D' find the row by IdReference, CdCategorie and CdOrganisme together.
        ' Because 'U' sets those three columns to the same values it matches on, it can change
        ' only the other columns, never the key.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdReference varchar(10)," & Environment.NewLine &
                         "       @CdCategorie varchar(5)," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @LibReference varchar(50)," & Environment.NewLine &
                         "       @RefFournisseur varchar(20)," & Environment.NewLine &
                         "       @TypeSpecial varchar(4)," & Environment.NewLine &
                         "       @EstArticleCotisation bit," & Environment.NewLine &
                         "       @CdOffreService int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "                   (IdReference," & Environment.NewLine &
                         "                    CdCategorie," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    LibReference," & Environment.NewLine &
                         "                    RefFournisseur," & Environment.NewLine &
                         "                    TypeSpecial," & Environment.NewLine &
                         "                    EstArticleCotisation," & Environment.NewLine &
                         "                    CdOffreService)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@IdReference," & Environment.NewLine &
                         "                    @CdCategorie," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @LibReference," & Environment.NewLine &
                         "                    @RefFournisseur," & Environment.NewLine &
                         "                    @TypeSpecial," & Environment.NewLine &
                         "                    @EstArticleCotisation," & Environment.NewLine &
                         "                    @CdOffreService);" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "            SET IdReference=@IdReference," & Environment.NewLine &
                         "                CdCategorie=@CdCategorie," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                LibReference=@LibReference," & Environment.NewLine &
                         "                RefFournisseur=@RefFournisseur," & Environment.NewLine &
                         "                TypeSpecial=@TypeSpecial," & Environment.NewLine &
                         "                EstArticleCotisation=@EstArticleCotisation," & Environment.NewLine &
                         "                CdOffreService=@CdOffreService" & Environment.NewLine &
                         "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

        ' Returns one row with column NbUsed. Because it uses COUNT, the result is 0 rather than
        ' an empty set when no article uses the offer. A NULL argument also gives 0, since
        ' equality with NULL is never true.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getused_FAC_OFFRE_SERVICE" & Environment.NewLine &
                         "       @CdOffreService int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  DECLARE @Nb AS int;" & Environment.NewLine &
                         Environment.NewLine &
                         "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                         "           FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "           WHERE CdOffreService=@CdOffreService);" & Environment.NewLine &
                         Environment.NewLine &
                         "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

    End Sub

End Class
End Namespace
