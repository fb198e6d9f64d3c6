' Moves an SQL Server database schema from version 46 to 47 by listing DDL statements for the base
' updater to run. The work is in two blocks. First, FAC_BILAN_CVO gets a nullable link to
' FAC_BORDEREAU_ATM_DETAIL, with a widened unique index, a foreign key, a rewritten action
' procedure, and a view and reader over the linked rows. Second, FAC_BORDEREAU_ATM_DETAIL loses
' three columns and gains CdAnnee, with a new unique key and matching procedures. Statements are
' enqueued in dependency order, so any reordering must keep each object's prerequisites ahead of
' it.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Sealed and Friend, so it can only be reached from inside this assembly and cannot be extended;
''' all its behaviour is the single override below plus what BaseSqlServerUpdater supplies.
''' </summary>
Friend NotInheritable Class Version0046To0047Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so the update's data access, checking and version range are fixed here
    ''' rather than chosen by the caller.
    ''' </summary>
    Public Sub New()
        ' Passes a fresh worker instance, a new checker, and the version pair 46 and 47, which
        ' matches the step named by the class.
        MyBase.New(InterServicesDataWorker.NewInstance(),
                   New InterServicesDataChecker(), 46, 47)
    End Sub

    ''' <summary>
    ''' Builds the whole script for this step through Enqueue calls; nothing runs here, and each
    ''' statement relies on those queued before it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' The column is nullable, so existing rows stay valid without a value, and rows with no
        ' detail link keep working.
        Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD CdBordereauATMDetail int NULL;")
        ' The old unique index is dropped before being re-created under the same name. A name
        ' clash would otherwise stop the create below.
        EnqueueDropIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq", True)
        ' The new key adds CdBordereauATMDetail as a fourth column. SQL Server unique indexes
        ' treat NULLs as equal, so two rows of (10, 5, 7, NULL) still collide, while (10, 5, 7, 1)
        ' and (10, 5, 7, 2) can coexist.
        EnqueueCreateUniqueIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq",
                                 "[CdFacture], [CdBordereau], [CdBordereauATM], [CdBordereauATMDetail]",
                                 "PRIMARY")
        ' Links each non-null CdBordereauATMDetail to a detail row. Because both actions are NO
        ' ACTION, deleting or rekeying a referenced detail row fails while any bilan row still
        ' points at it.
        EnqueueCreateForeignKey("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_fk4",
                                "CdBordereauATMDetail", "dbo.FAC_BORDEREAU_ATM_DETAIL", "IDBordereauATMDetail",
                                "NO ACTION", "NO ACTION")

        ' Rewrites the action procedure so it carries the new column. @MODE 'I' inserts and
        ' returns the new key through @IdBilanCvo, 'U' overwrites every column of the row with
        ' that key, and 'D' deletes it; any other mode changes nothing. Callers must now pass
        ' @CdBordereauATMDetail, even as NULL, because the parameter has no default.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BILAN_CVO" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IdBilanCvo int OUTPUT," & Environment.NewLine &
                        "       @CdFacture int," & Environment.NewLine &
                        "       @CdBordereau int," & Environment.NewLine &
                        "       @CdBordereauATM int," & Environment.NewLine &
                        "       @CdBordereauATMDetail int," & Environment.NewLine &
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
                        "       @MixteUbe decimal(8, 2)," & Environment.NewLine &
                        "       @MixteHT decimal(10, 2)," & Environment.NewLine &
                        "       @MixteTVA decimal(10, 2)," & Environment.NewLine &
                        "       @MixteTTC decimal(10, 2)," & Environment.NewLine &
                        "       @MixteNbPieces int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     IF (@MODE='I')" & Environment.NewLine &
                        "            BEGIN" & Environment.NewLine &
                        "            INSERT INTO dbo.FAC_BILAN_CVO" & Environment.NewLine &
                        "                   (CdFacture," & Environment.NewLine &
                        "                    CdBordereau," & Environment.NewLine &
                        "                    CdBordereauATM," & Environment.NewLine &
                        "                    CdBordereauATMDetail," & Environment.NewLine &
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
                        "                    MixteUbe," & Environment.NewLine &
                        "                    MixteHT," & Environment.NewLine &
                        "                    MixteTVA," & Environment.NewLine &
                        "                    MixteTTC," & Environment.NewLine &
                        "                    MixteNbPieces)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@CdFacture," & Environment.NewLine &
                        "                    @CdBordereau," & Environment.NewLine &
                        "                    @CdBordereauATM," & Environment.NewLine &
                        "                    @CdBordereauATMDetail," & Environment.NewLine &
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
                        "                    @MixteUbe," & Environment.NewLine &
                        "                    @MixteHT," & Environment.NewLine &
                        "                    @MixteTVA," & Environment.NewLine &
                        "                    @MixteTTC," & Environment.NewLine &
                        "                    @MixteNbPieces);" & Environment.NewLine &
                        "            SET @IdBilanCvo = SCOPE_IDENTITY();" & Environment.NewLine &
                        "            END" & Environment.NewLine & Environment.NewLine &
                        "     IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE dbo.FAC_BILAN_CVO" & Environment.NewLine &
                        "            SET CdFacture=@CdFacture," & Environment.NewLine &
                        "                CdBordereau=@CdBordereau," & Environment.NewLine &
                        "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
                        "                CdBordereauATMDetail=@CdBordereauATMDetail," & Environment.NewLine &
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
                        "                MixteUbe=@MixteUbe," & Environment.NewLine &
                        "                MixteHT=@MixteHT," & Environment.NewLine &
                        "                MixteTVA=@MixteTVA," & Environment.NewLine &
                        "                MixteTTC=@MixteTTC," & Environment.NewLine &
                        "                MixteNbPieces=@MixteNbPieces" & Environment.NewLine &
                        "            WHERE IdBilanCvo=@IdBilanCvo;" & Environment.NewLine & Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                        "            WHERE IdBilanCvo = @IdBilanCvo;" & Environment.NewLine & Environment.NewLine &
                        "END")

        ' SCHEMABINDING requires the two-part table name and an explicit column list. While the
        ' view exists, SQL Server refuses to drop or alter the listed FAC_BILAN_CVO columns, so
        ' later updates touching them must drop the view first. The filter exposes only bilan rows
        ' linked to a detail.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_BordereauATMDetail" & Environment.NewLine &
                        "WITH SCHEMABINDING" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "  SELECT IdBilanCvo," & Environment.NewLine &
                        "         CdBordereauATMDetail," & Environment.NewLine &
                        "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                        "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                        "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                        "         MixteUbe, MixteHT, MixteTVA, MixteTTC, MixteNbPieces" & Environment.NewLine &
                        "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                        "  WHERE CdBordereauATMDetail IS NOT NULL;")
        ' Returns the bilan rows for one detail key through the view. A NULL argument matches
        ' nothing, since comparing with NULL is never true, so unlinked rows cannot be read
        ' through this procedure.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_V_FAC_BILAN_CVO_BordereauATMDetail" & Environment.NewLine &
                        "       @CdBordereauATMDetail int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT *" & Environment.NewLine &
                        "     FROM dbo.V_FAC_BILAN_CVO_BordereauATMDetail" & Environment.NewLine &
                        "     WHERE CdBordereauATMDetail=@CdBordereauATMDetail" & Environment.NewLine &
                        "END")

        ' Dropped before the columns below, because SQL Server refuses to drop a column an index
        ' still uses, and because the name is reused for the new key further down.
        EnqueueDropIndex("dbo.FAC_BORDEREAU_ATM_DETAIL", "FAC_BORDEREAU_ATM_DETAIL_uq", True)
        ' These three drops remove the old value columns entirely. The action and listing
        ' procedures below no longer reference them, and they must not do so again.
        EnqueueDropColumn("dbo", "FAC_BORDEREAU_ATM_DETAIL", "Version", False)
        EnqueueDropColumn("dbo", "FAC_BORDEREAU_ATM_DETAIL", "TypeValeur", False)
        EnqueueDropColumn("dbo", "FAC_BORDEREAU_ATM_DETAIL", "Valeur", False)
        ' Declared NOT NULL with no default. Every insert through the action procedure must
        ' therefore supply @CdAnnee, and that procedure's signature enforces it.
        Enqueue("ALTER TABLE dbo.FAC_BORDEREAU_ATM_DETAIL ADD CdAnnee char(2) NOT NULL;")
        ' Makes (CdBordereauATM, CdAnnee) unique. A bordereau can have one detail row per
        ' two-character year code; inserting the same pair twice fails.
        EnqueueCreateUniqueIndex("dbo.FAC_BORDEREAU_ATM_DETAIL", "FAC_BORDEREAU_ATM_DETAIL_uq",
                                 "[CdBordereauATM], [CdAnnee]",
                                 "PRIMARY")

        ' Reduced to the surviving columns. 'I' returns the new key in @IDBordereauATMDetail
        ' through SCOPE_IDENTITY, which ignores identities generated in other scopes such as
        ' triggers. 'U' and 'D' locate the row by that key. A 'U' that moves a row onto an
        ' existing (CdBordereauATM, CdAnnee) pair is rejected by the unique index, and a 'D' is
        ' rejected by the new foreign key while bilan rows still reference the row.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU_ATM_DETAIL" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IDBordereauATMDetail int OUTPUT," & Environment.NewLine &
                        "       @CdBordereauATM int," & Environment.NewLine &
                        "       @CdAnnee char(2)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     IF (@MODE='I')" & Environment.NewLine &
                        "            BEGIN" & Environment.NewLine &
                        "            INSERT INTO dbo.FAC_BORDEREAU_ATM_DETAIL" & Environment.NewLine &
                        "                   (CdBordereauATM," & Environment.NewLine &
                        "                    CdAnnee)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@CdBordereauATM," & Environment.NewLine &
                        "                    @CdAnnee);" & Environment.NewLine &
                        "            SET @IDBordereauATMDetail = SCOPE_IDENTITY();" & Environment.NewLine &
                        "            END" & Environment.NewLine & Environment.NewLine &
                        "     IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE dbo.FAC_BORDEREAU_ATM_DETAIL" & Environment.NewLine &
                        "            SET CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
                        "                CdAnnee=@CdAnnee" & Environment.NewLine &
                        "            WHERE IDBordereauATMDetail=@IDBordereauATMDetail;" & Environment.NewLine & Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_BORDEREAU_ATM_DETAIL" & Environment.NewLine &
                        "            WHERE IDBordereauATMDetail = @IDBordereauATMDetail;" & Environment.NewLine & Environment.NewLine &
                        "END")

        ' Lists the detail rows of one bordereau, newest year code first. CdAnnee sorts as text,
        ' which matches numeric order for two-digit codes: '10' comes before '09', and '09' before
        ' '08'.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_ATM_DETAIL" & Environment.NewLine &
                        "       @CdBordereauATM int" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT *" & Environment.NewLine &
                        "     FROM dbo.FAC_BORDEREAU_ATM_DETAIL" & Environment.NewLine &
                        "     WHERE (CdBordereauATM=@CdBordereauATM) ORDER BY CdAnnee DESC" & Environment.NewLine &
                        "END")
        ' Because of the unique index on the same two columns, the count is always 0 or 1. Callers
        ' can use it to check for a pair before an 'I' call instead of relying on the insert
        ' failing.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_BORDEREAU_ATM_DETAIL" & Environment.NewLine &
                        "       @CdBordereauATM int," & Environment.NewLine &
                        "       @CdAnnee char(2)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     SELECT COUNT(*)" & Environment.NewLine &
                        "     FROM dbo.FAC_BORDEREAU_ATM_DETAIL" & Environment.NewLine &
                        "     WHERE ((CdBordereauATM=@CdBordereauATM) AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
                        "END")
    End Sub

End Class
End Namespace
