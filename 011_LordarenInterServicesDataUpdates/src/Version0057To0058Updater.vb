' Moves the database schema from version 57 to 58 by queuing SQL for the base updater, which is
' given the version pair in the constructor. The queue first alters the procedure that counts a
' tariff's invoice articles whose DtValeur falls before its start date or, when an end date is
' supplied, after that end date. It then drops V_FAC_BORDEREAU, adds the non-null MontantTotal and
' NbPaiements columns to FAC_BORDEREAU with a default of 0, alters Action_FAC_BORDEREAU to insert
' and update them, and recreates the view. The view and procedure name the new columns, so they
' must come after the column additions. Deleting the COMODE 'SQCS' row before inserting it again
' leaves a single row.
Imports Lordaren.Core
Imports Lordaren.Core.DataBase.Utils
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Updater to mise à jour db to version 0058.
    ''' </summary>
    Friend NotInheritable Class Version0057To0058Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' New updater instance. 
        ''' </summary>
        Public Sub New()
            ' Builds the step from a new data worker and checker and the version pair 57 and 58
            ' that it moves between, which is the starting version of the 58-to-59 updater.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 57, 58)
        End Sub

        ''' <summary>
        ''' Fill Sql Commands with 1) Update schema to 58 version      
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            'Modification de la Procedure sp_getIncoherentDtFact_FAC_TARIF_ARTICLE
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getIncoherentDtFact_FAC_TARIF_ARTICLE" & System.Environment.NewLine &
                            "       @CdTarifArticle int," & System.Environment.NewLine &
                            "       @DtDebValidite datetime," & System.Environment.NewLine &
                            "       @DtFinValidite datetime" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine &
                            "     IF (@DtFinValidite is Null)" & System.Environment.NewLine &
                            "          BEGIN" & System.Environment.NewLine &
                            "               SELECT COUNT(*)" & System.Environment.NewLine &
                            "               FROM dbo.FAC_ARTICLE INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_ARTICLE.CdFacture = dbo.FAC_FACTURE.IdFacture" & System.Environment.NewLine &
                            "               WHERE ((CdTarifArticle=@CdTarifArticle) AND (DtValeur<@DtDebValidite))" & System.Environment.NewLine &
                            "          END" & System.Environment.NewLine &
                            "     ELSE" & System.Environment.NewLine &
                            "          BEGIN" & System.Environment.NewLine &
                            "               SELECT COUNT(*)" & System.Environment.NewLine &
                            "               FROM dbo.FAC_ARTICLE INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_ARTICLE.CdFacture = dbo.FAC_FACTURE.IdFacture" & System.Environment.NewLine &
                            "               WHERE ((CdTarifArticle=@CdTarifArticle) AND (DtValeur<@DtDebValidite)) OR ((CdTarifArticle=@CdTarifArticle) AND (DtValeur>@DtFinValidite))" & System.Environment.NewLine &
                            "          END" & System.Environment.NewLine &
                            "END")

            'DROP VIEW V_FAC_BORDEREAU
            EnqueueDropView("dbo.V_FAC_BORDEREAU", True)

            'ADD COLUMN FAC_BORDEREAU.MontantTotal
            EnqueueCreateColumn("dbo", "FAC_BORDEREAU", "MontantTotal", "decimal(10,2)", False, False, "0")

            'ADD COLUMN FAC_BORDEREAU.NbPaiements
            EnqueueCreateColumn("dbo", "FAC_BORDEREAU", "NbPaiements", "int", False, False, "0")

            ' Modification de la Procedure Action_FAC_BORDEREAU
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" & System.Environment.NewLine &
                            "       @MODE char(1)," & System.Environment.NewLine &
                            "       @IdBordereau int OUTPUT," & System.Environment.NewLine &
                            "       @AnneeCompta char(2)," & System.Environment.NewLine &
                            "       @TypeBordereau char(1)," & System.Environment.NewLine &
                            "       @NumOrdre smallint," & System.Environment.NewLine &
                            "       @DtEmission datetime," & System.Environment.NewLine &
                            "       @DtValidation datetime," & System.Environment.NewLine &
                            "       @CdOrganisme char(5)," & System.Environment.NewLine &
                            "       @CdTypeCotisation int," & System.Environment.NewLine &
                            "       @CdBordereauATM int," & System.Environment.NewLine &
                            "       @ModeTri char(1)," & System.Environment.NewLine &
                            "       @DtEnvoiFichierCompta datetime," & System.Environment.NewLine &
                            "       @UserEnvoiFichierCompta varchar(50)," & System.Environment.NewLine &
                            "       @MontantTotal decimal(10,2)," & System.Environment.NewLine &
                            "       @NbPaiements int" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine &
                            "     IF (@MODE='I')" & System.Environment.NewLine &
                            "            BEGIN" & System.Environment.NewLine &
                            "            INSERT INTO dbo.FAC_BORDEREAU" & System.Environment.NewLine &
                            "                   (AnneeCompta," & System.Environment.NewLine &
                            "                    NumOrdre," & System.Environment.NewLine &
                            "                    TypeBordereau," & System.Environment.NewLine &
                            "                    DtEmission," & System.Environment.NewLine &
                            "                    DtValidation," & System.Environment.NewLine &
                            "                    CdOrganisme," & System.Environment.NewLine &
                            "                    CdTypeCotisation," & System.Environment.NewLine &
                            "                    CdBordereauATM," & System.Environment.NewLine &
                            "                    ModeTri," & System.Environment.NewLine &
                            "                    DtEnvoiFichierCompta," & System.Environment.NewLine &
                            "                    UserEnvoiFichierCompta," & System.Environment.NewLine &
                            "                    MontantTotal," & System.Environment.NewLine &
                            "                    NbPaiements)" & System.Environment.NewLine &
                            "            VALUES" & System.Environment.NewLine &
                            "                   (@AnneeCompta," & System.Environment.NewLine &
                            "                    @NumOrdre," & System.Environment.NewLine &
                            "                    @TypeBordereau," & System.Environment.NewLine &
                            "                    @DtEmission," & System.Environment.NewLine &
                            "                    @DtValidation," & System.Environment.NewLine &
                            "                    @CdOrganisme," & System.Environment.NewLine &
                            "                    @CdTypeCotisation," & System.Environment.NewLine &
                            "                    @CdBordereauATM," & System.Environment.NewLine &
                            "                    @ModeTri," & System.Environment.NewLine &
                            "                    @DtEnvoiFichierCompta," & System.Environment.NewLine &
                            "                    @UserEnvoiFichierCompta," & System.Environment.NewLine &
                            "                    @MontantTotal," & System.Environment.NewLine &
                            "                    @NbPaiements);" & System.Environment.NewLine &
                            "            SET @IdBordereau = SCOPE_IDENTITY();" & System.Environment.NewLine &
                            "            END" & System.Environment.NewLine & System.Environment.NewLine &
                            "     IF (@MODE='U')" & System.Environment.NewLine &
                            "            UPDATE dbo.FAC_BORDEREAU" & System.Environment.NewLine &
                            "            SET AnneeCompta=@AnneeCompta," & System.Environment.NewLine &
                            "                NumOrdre=@NumOrdre," & System.Environment.NewLine &
                            "                TypeBordereau=@TypeBordereau," & System.Environment.NewLine &
                            "                DtEmission=@DtEmission," & System.Environment.NewLine &
                            "                DtValidation=@DtValidation," & System.Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                            "                CdTypeCotisation=@CdTypeCotisation," & System.Environment.NewLine &
                            "                CdBordereauATM=@CdBordereauATM," & System.Environment.NewLine &
                            "                ModeTri=@ModeTri," & System.Environment.NewLine &
                            "                DtEnvoiFichierCompta=@DtEnvoiFichierCompta," & System.Environment.NewLine &
                            "                UserEnvoiFichierCompta=@UserEnvoiFichierCompta," & System.Environment.NewLine &
                            "                MontantTotal=@MontantTotal," & System.Environment.NewLine &
                            "                NbPaiements=@NbPaiements" & System.Environment.NewLine &
                            "            WHERE IdBordereau=@IdBordereau;" & System.Environment.NewLine & System.Environment.NewLine &
                            "     IF (@MODE='D')" & System.Environment.NewLine &
                            "            DELETE FROM dbo.FAC_BORDEREAU" & System.Environment.NewLine &
                            "            WHERE IdBordereau = @IdBordereau;" & System.Environment.NewLine & System.Environment.NewLine &
                            "END")

            'Recréation de la vue V_FAC_BORDEREAU
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BORDEREAU" & System.Environment.NewLine &
                            "WITH SCHEMABINDING" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "  SELECT b.IdBordereau," & System.Environment.NewLine &
                            "         b.AnneeCompta," & System.Environment.NewLine &
                            "         b.NumOrdre," & System.Environment.NewLine &
                            "         b.CdOrganisme," & System.Environment.NewLine &
                            "         b.TypeBordereau," & System.Environment.NewLine &
                            "         RefFATYPA.LibRef AS LibTypeBordereau," & System.Environment.NewLine &
                            "         b.DtEmission," & System.Environment.NewLine &
                            "         b.DtValidation," & System.Environment.NewLine &
                            "         ty.IdTypeCotisation," & System.Environment.NewLine &
                            "         ty.Libelle," & System.Environment.NewLine &
                            "         ty.CdCampagne," & System.Environment.NewLine &
                            "         b.CdBordereauATM," & System.Environment.NewLine &
                            "         b.ModeTri," & System.Environment.NewLine &
                            "         b.MontantTotal," & System.Environment.NewLine &
                            "         b.NbPaiements" & System.Environment.NewLine &
                            "FROM (dbo.FAC_BORDEREAU b" & System.Environment.NewLine &
                            "INNER JOIN dbo.FAC_TYPE_COTISATION ty ON b.CdTypeCotisation = ty.IdTypeCotisation)" & System.Environment.NewLine &
                            "INNER JOIN (SELECT ValRef, LibRef FROM dbo.REF_DIVERS WHERE CodeRef='FATYPA') AS RefFATYPA ON b.TypeBordereau = RefFATYPA.ValRef;")

            ' Ajout de la REF_DIVERS COSSTY 'COV2','Cotisation ATM Volaille (bis)'
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COV2','Cotisation ATM Volaille (bis)');")

            ' Suppression de la REF_DIVERS COMODE 'SQCS'
            Enqueue("DELETE FROM dbo.REF_DIVERS WHERE ((CodeRef='COMODE') AND (ValRef LIKE 'SQCS'));")

            ' Ajout de la REF_DIVERS COMODE 'SQCS','Moyenne Suivi APCA N-1 (Part Caisse Solidarité)'
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','SQCS','Moyenne Suivi APCA N-1 (Part Caisse Solidarité)');")
        End Sub
    End Class
End Namespace
