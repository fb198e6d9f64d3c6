Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Brings the schema from version 95 to 96 by queuing SQL in FillSqlCommands. Statements are
    ''' queued in the order of the calls below, and later ones depend on earlier ones.
    ''' </summary>
    Friend NotInheritable Class Version0095To0096Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Each instance gets a worker from InterServicesDataWorker.NewInstance and its own new
        ''' InterServicesDataChecker. Both are handed to the base class together with the version
        ''' pair, and FillSqlCommands below supplies the statements for that pair.
        ''' </summary>
        Public Sub New()
            ' 95 and 96 are the starting and resulting version numbers. 96 is also where
            ' Version0096To0097Updater starts, so the two must stay in step.
            MyBase.New(
                      InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       95,
                       96)
        End Sub

        ''' <summary>
        ''' Reference rows come first, then the new lookup procedure, then the debt-transfer
        ''' rebuild, whose steps rely on their own order.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            'SF-09/2024 : dette ATM transférée
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','DT','Transféré ATM');")
            ' 'DT' under both FASTAC and FASTAL marks a transferred debt. The 97-to-98 step adds
            ' 'DP' under the same two codes, so code reading these values must expect both.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','DT','Dette transférée ATM');")
            ' The lookup procedure only reads dbo.FAC_TYPE_COTISATION, which neither the
            ' REF_DIVERS inserts above nor the rebuild below changes, so its place between them
            ' carries no data dependency. The two inserts above have no existence check. Queuing
            ' this step again against the same database adds the FASTAC and FASTAL 'DT' rows a
            ' second time unless a key on REF_DIVERS rejects them.
            MAJ_TYPE_COTISATION()
            ' The rebuild adds the Campagne column before the ALTER of
            ' Action_FAC_TRANSFERT_DETTE_ATM that writes it, because SQL Server rejects a
            ' procedure naming a column missing from an existing table. The rewritten procedure
            ' numbers a new transfer as the highest NumOrdre among transfers with the same
            ' AnneeCompta whose organisation has the given CodeComptabilite, plus one. With
            ' existing numbers 1 to 4 the new row gets 5. With none, the NULL from MAX becomes 0,
            ' giving 1.
            MAJ_TRANS_DETTE_ATM()
        End Sub

        Private Sub MAJ_TYPE_COTISATION()
            ' Espece is matched with LIKE and the other three parameters with equality. Passing
            ' '%' for @Espece returns every species for that campaign and pair of organisations,
            ' while a value without wildcards matches only that exact code. A NULL in any
            ' parameter matches no row.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TYPE_COTISATION_CampagneEspeceOrganismePrest" & Environment.NewLine &
                  "       @CdCampagne char(2)," & Environment.NewLine &
                  "       @CdOrganisme char(5)," & Environment.NewLine &
                  "       @Espece varchar(2)," & Environment.NewLine &
                  "       @CdOrganismePrest char(5)" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     SELECT *" & Environment.NewLine &
                  "     FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                  "     WHERE ((CdCampagne=@CdCampagne) AND (CdOrganisme=@CdOrganisme) AND (Espece like @Espece) AND (CdOrganismePrest=@CdOrganismePrest));" & Environment.NewLine &
                  "END")
        End Sub

        ''' <summary>
        ''' Moves each debt transfer's campaign from its detail rows onto the transfer, and replaces
        ''' the detail table with FAC_TRANSFERT_DETTE_ATM_ENVOI, which holds a DtEnvoi and a user
        ''' per row. The order is: add and fill Campagne; delete the FAC_BILAN_CVO rows tied to
        ''' detail rows, then remove the key, index, view and column that held that link; rewrite
        ''' Action_FAC_BILAN_CVO; empty the detail table, drop its four procedures, then drop the
        ''' table; rewrite Action_FAC_TRANSFERT_DETTE_ATM; create the new table, its index and its
        ''' procedures. TRUNCATE TABLE fails while any foreign key references the table, so such
        ''' keys must be gone before the truncate.
        ''' </summary>
        Private Sub MAJ_TRANS_DETTE_ATM()
            ' Any transfer the UPDATE below does not reach, one with no detail row, keeps the
            ' value the column is created with, whose default is 'XX'.
            EnqueueCreateColumn("dbo", "FAC_TRANSFERT_DETTE_ATM", "Campagne", "char(2)", False, False, "'XX'")
            ' When a transfer has several detail rows, UPDATE ... FROM takes CdAnnee from one of
            ' them with no defined choice. Rows with differing CdAnnee therefore give an
            ' unpredictable campaign. This must run before the detail table is truncated further
            ' down, after which the data is gone.
            Enqueue("UPDATE dbo.FAC_TRANSFERT_DETTE_ATM SET Campagne=det.CdAnnee FROM dbo.FAC_TRANSFERT_DETTE_ATM tr INNER JOIN dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL det ON (tr.IdTransfertDetteAtm = det.CdTransfertDetteAtm);")

            'SF-10/2024
            Enqueue("DELETE FROM dbo.FAC_BILAN_CVO WHERE CdBordTransDetteATMDetail IS NOT NULL;")
            ' The DELETE above removes every row with CdBordTransDetteATMDetail set, so none
            ' survives the column drop without its link. The constraint, index and view go before
            ' the column, because SQL Server refuses to drop a column still used by a constraint
            ' or an index.
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO DROP CONSTRAINT FAC_BILAN_CVO_fk7;")
            ' The rebuilt index reuses the name FAC_BILAN_CVO_uq, so the old one must be dropped
            ' first or the create fails on the existing name. Creating a unique index also fails
            ' if rows already repeat a combination of its key columns, which would halt the step
            ' at that statement. After the DELETE above, only rows with a NULL detail link remain,
            ' and any two of them that repeat the six codes would cause that halt.
            EnqueueDropIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq", False)
            ' The rebuilt unique key leaves out CdBordTransDetteATMDetail. An insert or update
            ' through Action_FAC_BILAN_CVO that repeats an existing combination of these six codes
            ' fails. A SQL Server unique index treats NULLs as equal, so NULLs in the same columns
            ' also collide.
            EnqueueCreateUniqueIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq", "CdFacture, CdBordereau, CdBordereauATM, CdBordereauATMDetail, CdTransfertDetteAtm, CdComplCotisation", "PRIMARY")
            ' Dropped before the column so the view is not left referring to a column that no
            ' longer exists.
            EnqueueDropView("dbo.V_FAC_BILAN_CVO_BordereauTransDetteATMDetail", False)
            ' Must come before the detail table itself is dropped further down.
            EnqueueDropColumn("dbo", "FAC_BILAN_CVO", "CdBordTransDetteATMDetail", False)

            ' The parameter list no longer has the detail code, so a caller still passing
            ' @CdBordTransDetteATMDetail gets an error for an unknown parameter. Mode 'I' returns
            ' the new id through SCOPE_IDENTITY, 'U' and 'D' act on @IdBilanCvo, and any other
            ' mode does nothing without error. Ube values are decimal(8,2), up to 999999.99, and
            ' amounts are decimal(10,2), up to 99999999.99. Larger values raise an arithmetic
            ' overflow.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BILAN_CVO" & Environment.NewLine &
                  "       @MODE char(1)," & Environment.NewLine &
                  "       @IdBilanCvo int OUTPUT," & Environment.NewLine &
                  "       @CdFacture int," & Environment.NewLine &
                  "       @CdBordereau int," & Environment.NewLine &
                  "       @CdBordereauATM int," & Environment.NewLine &
                  "       @CdBordereauATMDetail int," & Environment.NewLine &
                  "       @CdTransfertDetteAtm int," & Environment.NewLine &
                  "       @CdComplCotisation int," & Environment.NewLine &
                  "       @BovinUbe decimal(8, 2)," & Environment.NewLine &
                  "       @BovinHT decimal(10, 2)," & Environment.NewLine &
                  "       @BovinTVA decimal(10, 2)," & Environment.NewLine &
                  "       @BovinTTC decimal(10, 2)," & Environment.NewLine &
                  "       @BovinNbPieces int," & Environment.NewLine &
                  "       @OvinUbe decimal(8, 2)," & Environment.NewLine &
                  "       @OvinHT decimal(10, 2)," & Environment.NewLine &
                  "       @OvinTVA decimal(10, 2)," & Environment.NewLine &
                  "       @OvinTTC decimal(10, 2)," & Environment.NewLine &
                  "       @OvinNbPieces int," & Environment.NewLine &
                  "       @CaprinUbe decimal(8, 2)," & Environment.NewLine &
                  "       @CaprinHT decimal(10, 2)," & Environment.NewLine &
                  "       @CaprinTVA decimal(10, 2)," & Environment.NewLine &
                  "       @CaprinTTC decimal(10, 2)," & Environment.NewLine &
                  "       @CaprinNbPieces int," & Environment.NewLine &
                  "       @ForfaitOCUbe decimal(8, 2)," & Environment.NewLine &
                  "       @ForfaitOCHT decimal(10, 2)," & Environment.NewLine &
                  "       @ForfaitOCTVA decimal(10, 2)," & Environment.NewLine &
                  "       @ForfaitOCTTC decimal(10, 2)," & Environment.NewLine &
                  "       @ForfaitOCNbPieces int," & Environment.NewLine &
                  "       @OvinCaprinUbe decimal(8, 2)," & Environment.NewLine &
                  "       @OvinCaprinHT decimal(10, 2)," & Environment.NewLine &
                  "       @OvinCaprinTVA decimal(10, 2)," & Environment.NewLine &
                  "       @OvinCaprinTTC decimal(10, 2)," & Environment.NewLine &
                  "       @OvinCaprinNbPieces int," & Environment.NewLine &
                  "       @EquinUbe decimal(8, 2)," & Environment.NewLine &
                  "       @EquinHT decimal(10, 2)," & Environment.NewLine &
                  "       @EquinTVA decimal(10, 2)," & Environment.NewLine &
                  "       @EquinTTC decimal(10, 2)," & Environment.NewLine &
                  "       @EquinNbPieces int," & Environment.NewLine &
                  "       @VolailleUbe decimal(8, 2)," & Environment.NewLine &
                  "       @VolailleHT decimal(10, 2)," & Environment.NewLine &
                  "       @VolailleTVA decimal(10, 2)," & Environment.NewLine &
                  "       @VolailleTTC decimal(10, 2)," & Environment.NewLine &
                  "       @VolailleNbPieces int" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     IF (@MODE='I')" & Environment.NewLine &
                  "            BEGIN" & Environment.NewLine &
                  "            INSERT INTO dbo.FAC_BILAN_CVO" & Environment.NewLine &
                  "                   (CdFacture," & Environment.NewLine &
                  "                    CdBordereau," & Environment.NewLine &
                  "                    CdBordereauATM," & Environment.NewLine &
                  "                    CdBordereauATMDetail," & Environment.NewLine &
                  "                    CdTransfertDetteAtm," & Environment.NewLine &
                  "                    CdComplCotisation," & Environment.NewLine &
                  "                    BovinUbe," & Environment.NewLine &
                  "                    BovinHT," & Environment.NewLine &
                  "                    BovinTVA," & Environment.NewLine &
                  "                    BovinTTC," & Environment.NewLine &
                  "                    BovinNbPieces," & Environment.NewLine &
                  "                    OvinUbe," & Environment.NewLine &
                  "                    OvinHT," & Environment.NewLine &
                  "                    OvinTVA," & Environment.NewLine &
                  "                    OvinTTC," & Environment.NewLine &
                  "                    OvinNbPieces," & Environment.NewLine &
                  "                    CaprinUbe," & Environment.NewLine &
                  "                    CaprinHT," & Environment.NewLine &
                  "                    CaprinTVA," & Environment.NewLine &
                  "                    CaprinTTC," & Environment.NewLine &
                  "                    CaprinNbPieces," & Environment.NewLine &
                  "                    ForfaitOCUbe," & Environment.NewLine &
                  "                    ForfaitOCHT," & Environment.NewLine &
                  "                    ForfaitOCTVA," & Environment.NewLine &
                  "                    ForfaitOCTTC," & Environment.NewLine &
                  "                    ForfaitOCNbPieces," & Environment.NewLine &
                  "                    OvinCaprinUbe," & Environment.NewLine &
                  "                    OvinCaprinHT," & Environment.NewLine &
                  "                    OvinCaprinTVA," & Environment.NewLine &
                  "                    OvinCaprinTTC," & Environment.NewLine &
                  "                    OvinCaprinNbPieces," & Environment.NewLine &
                  "                    EquinUbe," & Environment.NewLine &
                  "                    EquinHT," & Environment.NewLine &
                  "                    EquinTVA," & Environment.NewLine &
                  "                    EquinTTC," & Environment.NewLine &
                  "                    EquinNbPieces," & Environment.NewLine &
                  "                    VolailleUbe," & Environment.NewLine &
                  "                    VolailleHT," & Environment.NewLine &
                  "                    VolailleTVA," & Environment.NewLine &
                  "                    VolailleTTC," & Environment.NewLine &
                  "                    VolailleNbPieces)" & Environment.NewLine &
                  "            VALUES" & Environment.NewLine &
                  "                   (@CdFacture," & Environment.NewLine &
                  "                    @CdBordereau," & Environment.NewLine &
                  "                    @CdBordereauATM," & Environment.NewLine &
                  "                    @CdBordereauATMDetail," & Environment.NewLine &
                  "                    @CdTransfertDetteAtm," & Environment.NewLine &
                  "                    @CdComplCotisation," & Environment.NewLine &
                  "                    @BovinUbe," & Environment.NewLine &
                  "                    @BovinHT," & Environment.NewLine &
                  "                    @BovinTVA," & Environment.NewLine &
                  "                    @BovinTTC," & Environment.NewLine &
                  "                    @BovinNbPieces," & Environment.NewLine &
                  "                    @OvinUbe," & Environment.NewLine &
                  "                    @OvinHT," & Environment.NewLine &
                  "                    @OvinTVA," & Environment.NewLine &
                  "                    @OvinTTC," & Environment.NewLine &
                  "                    @OvinNbPieces," & Environment.NewLine &
                  "                    @CaprinUbe," & Environment.NewLine &
                  "                    @CaprinHT," & Environment.NewLine &
                  "                    @CaprinTVA," & Environment.NewLine &
                  "                    @CaprinTTC," & Environment.NewLine &
                  "                    @CaprinNbPieces," & Environment.NewLine &
                  "                    @ForfaitOCUbe," & Environment.NewLine &
                  "                    @ForfaitOCHT," & Environment.NewLine &
                  "                    @ForfaitOCTVA," & Environment.NewLine &
                  "                    @ForfaitOCTTC," & Environment.NewLine &
                  "                    @ForfaitOCNbPieces," & Environment.NewLine &
                  "                    @OvinCaprinUbe," & Environment.NewLine &
                  "                    @OvinCaprinHT," & Environment.NewLine &
                  "                    @OvinCaprinTVA," & Environment.NewLine &
                  "                    @OvinCaprinTTC," & Environment.NewLine &
                  "                    @OvinCaprinNbPieces," & Environment.NewLine &
                  "                    @EquinUbe," & Environment.NewLine &
                  "                    @EquinHT," & Environment.NewLine &
                  "                    @EquinTVA," & Environment.NewLine &
                  "                    @EquinTTC," & Environment.NewLine &
                  "                    @EquinNbPieces," & Environment.NewLine &
                  "                    @VolailleUbe," & Environment.NewLine &
                  "                    @VolailleHT," & Environment.NewLine &
                  "                    @VolailleTVA," & Environment.NewLine &
                  "                    @VolailleTTC," & Environment.NewLine &
                  "                    @VolailleNbPieces);" & Environment.NewLine &
                  "            SET @IdBilanCvo = SCOPE_IDENTITY();" & Environment.NewLine &
                  "            END" & Environment.NewLine &
                  Environment.NewLine &
                  "     IF (@MODE='U')" & Environment.NewLine &
                  "            UPDATE dbo.FAC_BILAN_CVO" & Environment.NewLine &
                  "            SET CdFacture=@CdFacture," & Environment.NewLine &
                  "                CdBordereau=@CdBordereau," & Environment.NewLine &
                  "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
                  "                CdBordereauATMDetail=@CdBordereauATMDetail," & Environment.NewLine &
                  "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine &
                  "                CdComplCotisation=@CdComplCotisation," & Environment.NewLine &
                  "                BovinUbe=@BovinUbe," & Environment.NewLine &
                  "                BovinHT=@BovinHT," & Environment.NewLine &
                  "                BovinTVA=@BovinTVA," & Environment.NewLine &
                  "                BovinTTC=@BovinTTC," & Environment.NewLine &
                  "                BovinNbPieces=@BovinNbPieces," & Environment.NewLine &
                  "                OvinUbe=@OvinUbe," & Environment.NewLine &
                  "                OvinHT=@OvinHT," & Environment.NewLine &
                  "                OvinTVA=@OvinTVA," & Environment.NewLine &
                  "                OvinTTC=@OvinTTC," & Environment.NewLine &
                  "                OvinNbPieces=@OvinNbPieces," & Environment.NewLine &
                  "                CaprinUbe=@CaprinUbe," & Environment.NewLine &
                  "                CaprinHT=@CaprinHT," & Environment.NewLine &
                  "                CaprinTVA=@CaprinTVA," & Environment.NewLine &
                  "                CaprinTTC=@CaprinTTC," & Environment.NewLine &
                  "                CaprinNbPieces=@CaprinNbPieces," & Environment.NewLine &
                  "                ForfaitOCUbe=@ForfaitOCUbe," & Environment.NewLine &
                  "                ForfaitOCHT=@ForfaitOCHT," & Environment.NewLine &
                  "                ForfaitOCTVA=@ForfaitOCTVA," & Environment.NewLine &
                  "                ForfaitOCTTC=@ForfaitOCTTC," & Environment.NewLine &
                  "                ForfaitOCNbPieces=@ForfaitOCNbPieces," & Environment.NewLine &
                  "                OvinCaprinUbe=@OvinCaprinUbe," & Environment.NewLine &
                  "                OvinCaprinHT=@OvinCaprinHT," & Environment.NewLine &
                  "                OvinCaprinTVA=@OvinCaprinTVA," & Environment.NewLine &
                  "                OvinCaprinTTC=@OvinCaprinTTC," & Environment.NewLine &
                  "                OvinCaprinNbPieces=@OvinCaprinNbPieces," & Environment.NewLine &
                  "                EquinUbe=@EquinUbe," & Environment.NewLine &
                  "                EquinHT=@EquinHT," & Environment.NewLine &
                  "                EquinTVA=@EquinTVA," & Environment.NewLine &
                  "                EquinTTC=@EquinTTC," & Environment.NewLine &
                  "                EquinNbPieces=@EquinNbPieces," & Environment.NewLine &
                  "                VolailleUbe=@VolailleUbe," & Environment.NewLine &
                  "                VolailleHT=@VolailleHT," & Environment.NewLine &
                  "                VolailleTVA=@VolailleTVA," & Environment.NewLine &
                  "                VolailleTTC=@VolailleTTC," & Environment.NewLine &
                  "                VolailleNbPieces=@VolailleNbPieces" & Environment.NewLine &
                  "            WHERE IdBilanCvo=@IdBilanCvo;" & Environment.NewLine &
                  Environment.NewLine &
                  "     IF (@MODE='D')" & Environment.NewLine &
                  "            DELETE FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                  "            WHERE IdBilanCvo = @IdBilanCvo;" & Environment.NewLine &
                  Environment.NewLine &
                  "END")

            '' 1-Truncate table FAC_TRANSFERT_DETTE_ATM_DETAIL
            EnqueueTruncateTable("dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL")

            '' 2-Delete procédure Action_FAC_TRANSFERT_DETTE_ATM_DETAIL
            EnqueueDropProcedure("dbo.Action_FAC_TRANSFERT_DETTE_ATM_DETAIL", False)
            '' 3-Delete procédure sp_get_FAC_TRANSFERT_DETTE_ATM_DETAIL
            EnqueueDropProcedure("dbo.sp_get_FAC_TRANSFERT_DETTE_ATM_DETAIL", False)
            '' 4-Delete procédure sp_getcol_FAC_TRANSFERT_DETTE_ATM_DETAIL
            EnqueueDropProcedure("dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM_DETAIL", False)
            '' 5-Delete procédure sp_getexists_FAC_TRANSFERT_DETTE_ATM_DETAIL
            EnqueueDropProcedure("dbo.sp_getexists_FAC_TRANSFERT_DETTE_ATM_DETAIL", False)
            '' 6-Delete table FAC_TRANSFERT_DETTE_ATM_DETAIL
            EnqueueDropTable("dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL", False)

            '' 7-ALTER PROCEDURE dbo.Action_FAC_TRANSFERT_DETTE_ATM
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                  "       @MODE char(1)," & Environment.NewLine &
                  "       @CdComptabilite varchar(3)," & Environment.NewLine &
                  "       @IdTransfertDetteAtm int OUTPUT," & Environment.NewLine &
                  "       @CdOrganisme char(5)," & Environment.NewLine &
                  "       @AnneeCompta char(2)," & Environment.NewLine &
                  "       @DtCreation datetime," & Environment.NewLine &
                  "       @DtValidation datetime," & Environment.NewLine &
                  "       @Description varchar(255)," & Environment.NewLine &
                  "       @Campagne char(2)" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     IF (@MODE='I')" & Environment.NewLine &
                  "            BEGIN" & Environment.NewLine &
                  Environment.NewLine &
                  "     " & vbTab & vbTab & "DECLARE @NextNum tinyint;" & Environment.NewLine &
                  "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(b.NumOrdre)" & Environment.NewLine &
                  "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_TRANSFERT_DETTE_ATM b" & Environment.NewLine &
                  "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                  "     " & vbTab & vbTab & vbTab & "              WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                  "               " & vbTab & "             )" & Environment.NewLine &
                  "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                  Environment.NewLine &
                  "            INSERT INTO dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                  "                   (CdOrganisme," & Environment.NewLine &
                  "                    AnneeCompta," & Environment.NewLine &
                  "                    DtCreation," & Environment.NewLine &
                  "                    DtValidation," & Environment.NewLine &
                  "                    Description," & Environment.NewLine &
                  "                    NumOrdre," & Environment.NewLine &
                  "                    Campagne)" & Environment.NewLine &
                  "            VALUES" & Environment.NewLine &
                  "                   (@CdOrganisme," & Environment.NewLine &
                  "                    @AnneeCompta," & Environment.NewLine &
                  "                    @DtCreation," & Environment.NewLine &
                  "                    @DtValidation," & Environment.NewLine &
                  "                    @Description," & Environment.NewLine &
                  "                    @NextNum + 1," & Environment.NewLine &
                  "                    @Campagne);" & Environment.NewLine &
                  "            SET @IdTransfertDetteAtm = SCOPE_IDENTITY();" & Environment.NewLine &
                  "            END" & Environment.NewLine &
                  Environment.NewLine &
                  "     IF (@MODE='U')" & Environment.NewLine &
                  "            UPDATE dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                  "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                  "                AnneeCompta=@AnneeCompta," & Environment.NewLine &
                  "                DtCreation=@DtCreation," & Environment.NewLine &
                  "                DtValidation=@DtValidation," & Environment.NewLine &
                  "                Description=@Description," & Environment.NewLine &
                  "                Campagne=@Campagne" & Environment.NewLine &
                  "            WHERE IdTransfertDetteAtm=@IdTransfertDetteAtm;" & Environment.NewLine &
                  Environment.NewLine &
                  "     IF (@MODE='D')" & Environment.NewLine &
                  "            DELETE FROM dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                  "            WHERE IdTransfertDetteAtm = @IdTransfertDetteAtm;" & Environment.NewLine &
                  Environment.NewLine &
                  "END")

            '' 8-Create dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI
            EnqueueWithInfo("CREATE TABLE dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI (" & Environment.NewLine &
                  "  IDBordTransDetteATMEnvoi int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                  "  CdTransfertDetteAtm int NOT NULL," & Environment.NewLine &
                  "  DtEnvoi datetime NOT NULL," & Environment.NewLine &
                  "  UserEnvoi varchar(50) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                  "  CONSTRAINT FAC_TRANSFERT_DETTE_ATM_ENVOI_pk PRIMARY KEY CLUSTERED (IDBordTransDetteATMEnvoi)" & Environment.NewLine &
                  "    WITH (" & Environment.NewLine &
                  "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                  "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                  "  CONSTRAINT FAC_TRANSFERT_DETTE_ATM_ENVOI_fk FOREIGN KEY (CdTransfertDetteAtm)" & Environment.NewLine &
                  "  REFERENCES dbo.FAC_TRANSFERT_DETTE_ATM (IdTransfertDetteAtm)" & Environment.NewLine &
                  "  ON UPDATE NO ACTION" & Environment.NewLine &
                  "  ON DELETE NO ACTION" & Environment.NewLine &
                  ")" & Environment.NewLine &
                  "ON [PRIMARY]")

            '' 9-Create unique index FAC_TRANSFERT_DETTE_ATM_ENVOI_uq
            EnqueueCreateUniqueIndex("dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI", "FAC_TRANSFERT_DETTE_ATM_ENVOI_uq", "CdTransfertDetteAtm, DtEnvoi", "PRIMARY")

            '' 10-Create procédure Action_FAC_TRANSFERT_DETTE_ATM_ENVOI
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "       @MODE char(1)," & Environment.NewLine &
                  "       @IDBordTransDetteATMEnvoi int OUTPUT," & Environment.NewLine &
                  "       @CdTransfertDetteAtm int," & Environment.NewLine &
                  "       @DtEnvoi datetime," & Environment.NewLine &
                  "       @UserEnvoi varchar(50)" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     IF (@MODE='I')" & Environment.NewLine &
                  "            BEGIN" & Environment.NewLine &
                  "            INSERT INTO dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "                   (CdTransfertDetteAtm," & Environment.NewLine &
                  "                    DtEnvoi," & Environment.NewLine &
                  "                    UserEnvoi)" & Environment.NewLine &
                  "            VALUES" & Environment.NewLine &
                  "                   (@CdTransfertDetteAtm," & Environment.NewLine &
                  "                    @DtEnvoi," & Environment.NewLine &
                  "                    @UserEnvoi);" & Environment.NewLine &
                  "            SET @IDBordTransDetteATMEnvoi = SCOPE_IDENTITY();" & Environment.NewLine &
                  "            END" & Environment.NewLine &
                  Environment.NewLine &
                  "     IF (@MODE='U')" & Environment.NewLine &
                  "            UPDATE dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "            SET CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine &
                  "                DtEnvoi=@DtEnvoi," & Environment.NewLine &
                  "                UserEnvoi=@UserEnvoi" & Environment.NewLine &
                  "            WHERE IDBordTransDetteATMEnvoi=@IDBordTransDetteATMEnvoi;" & Environment.NewLine &
                  Environment.NewLine &
                  "     IF (@MODE='D')" & Environment.NewLine &
                  "            DELETE FROM dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "            WHERE IDBordTransDetteATMEnvoi = @IDBordTransDetteATMEnvoi;" & Environment.NewLine &
                  Environment.NewLine &
                  "END")

            '' 11-Create procédure sp_get_FAC_TRANSFERT_DETTE_ATM_ENVOI
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "       @IDBordTransDetteATMEnvoi int" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     SELECT *" & Environment.NewLine &
                  "     FROM dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "     WHERE IDBordTransDetteATMEnvoi=@IDBordTransDetteATMEnvoi" & Environment.NewLine &
                  "END")

            '' 12-Create procédure sp_getcol_FAC_TRANSFERT_DETTE_ATM_ENVOI
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "       @CdTransfertDetteAtm int" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     SELECT *" & Environment.NewLine &
                  "     FROM dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "     WHERE (CdTransfertDetteAtm=@CdTransfertDetteAtm) ORDER BY DtEnvoi DESC" & Environment.NewLine &
                  "END")

            '' 13-Create procédure sp_getexists_FAC_TRANSFERT_DETTE_ATM_ENVOI
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "       @CdTransfertDetteAtm int," & Environment.NewLine &
                  "       @DtEnvoi datetime" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     SELECT COUNT(*)" & Environment.NewLine &
                  "     FROM dbo.FAC_TRANSFERT_DETTE_ATM_ENVOI" & Environment.NewLine &
                  "     WHERE ((CdTransfertDetteAtm=@CdTransfertDetteAtm) AND (DtEnvoi=@DtEnvoi))" & Environment.NewLine &
                  "END")

        End Sub

    End Class

End Namespace
