' Moves the database schema from version 51 to 52. It creates a detail table under
' FAC_TRANSFERT_DETTE_ATM, with a write procedure and three lookup procedures. FAC_BILAN_CVO rows
' are linked to that table through a new nullable column, with a rebuilt unique index, a foreign
' key and a rewritten action procedure, plus a view and lookup over the linked rows. A tariff
' date-check procedure is also rewritten. The constructor gives the base updater its worker, its
' checker and the versions 51 and 52, and FillSqlCommands queues the statements so that each
' object exists before anything that names it.
Option Explicit On
Option Strict On

Namespace Lordaren.InterServices.Data.Updates
  Friend NotInheritable Class Version0051To0052Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' The 51 and 52 passed to the base must agree with the pair under which
    ''' InterServicesDataUpdaterFactory builds this class, or the factory would hand out an updater
    ''' for the wrong step.
    ''' </summary>
    Public Sub New()
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 51, 52)
    End Sub

    ''' <summary>
    ''' Queue order is required: the detail table comes before its index and procedures, and the new
    ''' FAC_BILAN_CVO column comes before the index, foreign key, procedure and view that name it.
    ''' Each procedure and view is its own text, matching SQL Server's rule that CREATE or ALTER
    ''' PROCEDURE and CREATE VIEW must start their batch. The table's key is IDENTITY(1, 1), so ids
    ''' start at 1 and step by 1. Its NO ACTION foreign key refuses to delete a
    ''' FAC_TRANSFERT_DETTE_ATM row that still has detail rows. CdAnnee uses French_CI_AS, so
    ''' comparisons on it ignore case but not accents.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      ' ------------------------------------------------------------------------
      '  table FAC_TRANSFERT_DETTE_ATM_DETAIL
      ' ------------------------------------------------------------------------

      MyBase.EnqueueWithInfo("CREATE TABLE [dbo].[FAC_TRANSFERT_DETTE_ATM_DETAIL] (" & System.Environment.NewLine & _
        "  [IDBordTransDetteATMDetail] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine & _
        "  [CdTransfertDetteAtm] int NOT NULL," & System.Environment.NewLine & _
        "  [CdAnnee] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine & _
        "  CONSTRAINT [FAC_TRANSFERT_DETTE_ATM_DETAIL_pk] PRIMARY KEY CLUSTERED ([IDBordTransDetteATMDetail])," & System.Environment.NewLine & _
        "  CONSTRAINT [FAC_TRANSFERT_DETTE_ATM_DETAIL_fk] FOREIGN KEY ([CdTransfertDetteAtm])" & System.Environment.NewLine & _
        "  REFERENCES [dbo].[FAC_TRANSFERT_DETTE_ATM] ([IdTransfertDetteAtm])" & System.Environment.NewLine & _
        "  ON UPDATE NO ACTION" & System.Environment.NewLine & _
        "  ON DELETE NO ACTION" & System.Environment.NewLine & _
        ")" & System.Environment.NewLine & _
        "ON [PRIMARY]")

      ' Makes the pair (CdTransfertDetteAtm, CdAnnee) unique, so one parent holds at most one
      ' detail row per CdAnnee. An insert or update that repeats a pair fails with a duplicate-key
      ' error, and sp_getexists can return only 0 or 1.
      MyBase.EnqueueCreateUniqueIndex("FAC_TRANSFERT_DETTE_ATM_DETAIL", "FAC_TRANSFERT_DETTE_ATM_DETAIL_uq", "[CdTransfertDetteAtm], [CdAnnee]", "PRIMARY")

      ' The single write entry point, chosen by @MODE. 'I' inserts and returns the new id in
      ' @IDBordTransDetteATMDetail through SCOPE_IDENTITY, which ignores ids made by triggers in
      ' other scopes. 'U' rewrites both columns of the row with that id, and 'D' deletes it; in
      ' these modes the OUTPUT parameter is only read. Any other mode, NULL included, matches no
      ' branch and changes nothing. Deleting a row still referenced from FAC_BILAN_CVO is refused
      ' by FAC_BILAN_CVO_fk7, queued below.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
        "       @MODE char(1)," & System.Environment.NewLine & _
        "       @IDBordTransDetteATMDetail int OUTPUT," & System.Environment.NewLine & _
        "       @CdTransfertDetteAtm int," & System.Environment.NewLine & _
        "       @CdAnnee char(2)" & System.Environment.NewLine & _
        "AS" & System.Environment.NewLine & _
        "BEGIN" & System.Environment.NewLine & _
        "     IF (@MODE='I')" & System.Environment.NewLine & _
        "            BEGIN" & System.Environment.NewLine & _
        "            INSERT INTO dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
        "                   (CdTransfertDetteAtm," & System.Environment.NewLine & _
        "                    CdAnnee)" & System.Environment.NewLine & _
        "            VALUES" & System.Environment.NewLine & _
        "                   (@CdTransfertDetteAtm," & System.Environment.NewLine & _
        "                    @CdAnnee);" & System.Environment.NewLine & _
        "            SET @IDBordTransDetteATMDetail = SCOPE_IDENTITY();" & System.Environment.NewLine & _
        "            END" & System.Environment.NewLine & _
        System.Environment.NewLine & _
        "     IF (@MODE='U')" & System.Environment.NewLine & _
        "            UPDATE dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
        "            SET CdTransfertDetteAtm=@CdTransfertDetteAtm," & System.Environment.NewLine & _
        "                CdAnnee=@CdAnnee" & System.Environment.NewLine & _
        "            WHERE IDBordTransDetteATMDetail=@IDBordTransDetteATMDetail;" & System.Environment.NewLine & _
        System.Environment.NewLine & _
        "     IF (@MODE='D')" & System.Environment.NewLine & _
        "            DELETE FROM dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
        "            WHERE IDBordTransDetteATMDetail = @IDBordTransDetteATMDetail;" & System.Environment.NewLine & _
        System.Environment.NewLine & _
        "END")

      ' Returns all three columns of the row with that id, or an empty result if the id does not
      ' exist.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
        "       @IDBordTransDetteATMDetail int" & System.Environment.NewLine & _
        "AS" & System.Environment.NewLine & _
        "BEGIN" & System.Environment.NewLine & _
        "     SELECT *" & System.Environment.NewLine & _
        "     FROM dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
        "     WHERE IDBordTransDetteATMDetail=@IDBordTransDetteATMDetail" & System.Environment.NewLine & _
        "END")

      ' Lists every detail row of one parent, or an empty result for an unknown parent. CdAnnee is
      ' char(2), so DESC sorts it as text: '10' comes before '09', and values sort by their
      ' characters rather than as numbers.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
        "       @CdTransfertDetteAtm int" & System.Environment.NewLine & _
        "AS" & System.Environment.NewLine & _
        "BEGIN" & System.Environment.NewLine & _
        "     SELECT *" & System.Environment.NewLine & _
        "     FROM dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
        "     WHERE (CdTransfertDetteAtm=@CdTransfertDetteAtm) ORDER BY CdAnnee DESC" & System.Environment.NewLine & _
        "END")

      ' Returns a count instead of rows. Because of the unique index above, the result is 0 or 1.
      ' A caller can test it before an 'I' call to Action_FAC_TRANSFERT_DETTE_ATM_DETAIL instead
      ' of meeting the duplicate-key error.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
       "       @CdTransfertDetteAtm int," & System.Environment.NewLine & _
       "       @CdAnnee char(2)" & System.Environment.NewLine & _
       "AS" & System.Environment.NewLine & _
       "BEGIN" & System.Environment.NewLine & _
       "     SELECT COUNT(*)" & System.Environment.NewLine & _
       "     FROM dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL" & System.Environment.NewLine & _
       "     WHERE ((CdTransfertDetteAtm=@CdTransfertDetteAtm) AND (CdAnnee=@CdAnnee))" & System.Environment.NewLine & _
       "END")

      ' ------------------------------------------------------------------------
      '  table FAC_BILAN_CVO
      ' ------------------------------------------------------------------------

      MyBase.Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD CdBordTransDetteATMDetail int NULL;")

      ' Follows the ALTER TABLE that adds CdBordTransDetteATMDetail as NULL, so existing
      ' FAC_BILAN_CVO rows take NULL and need no default value. The unique index is dropped here
      ' and rebuilt with the new column appended. Rows that were distinct on the old key stay
      ' distinct when a column is added, so the rebuild does not turn existing distinct rows into
      ' duplicates.
      MyBase.EnqueueDropIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq", True)
      ' A SQL Server unique index treats NULLs as equal. Two rows with the same values in all
      ' seven columns, NULLs included, are rejected. Rows that differ only in
      ' CdBordTransDetteATMDetail are allowed.
      MyBase.EnqueueCreateUniqueIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq", "[CdFacture], [CdBordereau], [CdBordereauATM], [CdBordereauATMDetail], [CdTransfertDetteAtm], [CdComplCotisation], [CdBordTransDetteATMDetail]", "PRIMARY")
      ' Ties the new column to the detail table's id. NULL values are not checked, so unlinked
      ' bilan rows stay valid. Because of NO ACTION, a detail row still referenced here cannot be
      ' deleted.
      MyBase.EnqueueCreateForeignKey("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_fk7", "CdBordTransDetteATMDetail", "dbo.FAC_TRANSFERT_DETTE_ATM_DETAIL", "IDBordTransDetteATMDetail", "NO ACTION", "NO ACTION")

      ' Carries the new column: @CdBordTransDetteATMDetail sits between @CdComplCotisation and
      ' @BovinUbe, so callers that pass arguments by position must follow this order. It has no
      ' default, so every caller must supply it, and it must be NULL or an existing detail id, or
      ' FAC_BILAN_CVO_fk7 refuses the write. 'I' inserts and returns the id via SCOPE_IDENTITY.
      ' 'U' overwrites every column of the row with @IdBilanCvo, so passing NULL clears an
      ' existing link. 'D' deletes the row, and any other mode does nothing.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BILAN_CVO" & System.Environment.NewLine & _
        "       @MODE char(1)," & System.Environment.NewLine & _
        "       @IdBilanCvo int OUTPUT," & System.Environment.NewLine & _
        "       @CdFacture int," & System.Environment.NewLine & _
        "       @CdBordereau int," & System.Environment.NewLine & _
        "       @CdBordereauATM int," & System.Environment.NewLine & _
        "       @CdBordereauATMDetail int," & System.Environment.NewLine & _
        "       @CdTransfertDetteAtm int," & System.Environment.NewLine & _
        "       @CdComplCotisation int," & System.Environment.NewLine & _
        "       @CdBordTransDetteATMDetail int," & System.Environment.NewLine & _
        "       @BovinUbe decimal(8, 2)," & System.Environment.NewLine & _
        "       @BovinHT decimal(10, 2)," & System.Environment.NewLine & _
        "       @BovinTVA decimal(10, 2)," & System.Environment.NewLine & _
        "       @BovinTTC decimal(10, 2)," & System.Environment.NewLine & _
        "       @BovinNbPieces int," & System.Environment.NewLine & _
        "       @OvinUbe decimal(8, 2)," & System.Environment.NewLine & _
        "       @OvinHT decimal(10, 2)," & System.Environment.NewLine & _
        "       @OvinTVA decimal(10, 2)," & System.Environment.NewLine & _
        "       @OvinTTC decimal(10, 2)," & System.Environment.NewLine & _
        "       @OvinNbPieces int," & System.Environment.NewLine & _
        "       @CaprinUbe decimal(8, 2)," & System.Environment.NewLine & _
        "       @CaprinHT decimal(10, 2)," & System.Environment.NewLine & _
        "       @CaprinTVA decimal(10, 2)," & System.Environment.NewLine & _
        "       @CaprinTTC decimal(10, 2)," & System.Environment.NewLine & _
        "       @CaprinNbPieces int," & System.Environment.NewLine & _
        "       @ForfaitOCUbe decimal(8, 2)," & System.Environment.NewLine & _
        "       @ForfaitOCHT decimal(10, 2)," & System.Environment.NewLine & _
        "       @ForfaitOCTVA decimal(10, 2)," & System.Environment.NewLine & _
        "       @ForfaitOCTTC decimal(10, 2)," & System.Environment.NewLine & _
        "       @ForfaitOCNbPieces int," & System.Environment.NewLine & _
        "       @OvinCaprinUbe decimal(8, 2)," & System.Environment.NewLine & _
        "       @OvinCaprinHT decimal(10, 2)," & System.Environment.NewLine & _
        "       @OvinCaprinTVA decimal(10, 2)," & System.Environment.NewLine & _
        "       @OvinCaprinTTC decimal(10, 2)," & System.Environment.NewLine & _
        "       @OvinCaprinNbPieces int," & System.Environment.NewLine & _
        "       @EquinUbe decimal(8, 2)," & System.Environment.NewLine & _
        "       @EquinHT decimal(10, 2)," & System.Environment.NewLine & _
        "       @EquinTVA decimal(10, 2)," & System.Environment.NewLine & _
        "       @EquinTTC decimal(10, 2)," & System.Environment.NewLine & _
        "       @EquinNbPieces int," & System.Environment.NewLine & _
        "       @VolailleUbe decimal(8, 2)," & System.Environment.NewLine & _
        "       @VolailleHT decimal(10, 2)," & System.Environment.NewLine & _
        "       @VolailleTVA decimal(10, 2)," & System.Environment.NewLine & _
        "       @VolailleTTC decimal(10, 2)," & System.Environment.NewLine & _
        "       @VolailleNbPieces int" & System.Environment.NewLine & _
        "AS" & System.Environment.NewLine & _
        "BEGIN" & System.Environment.NewLine & _
        "     IF (@MODE='I')" & System.Environment.NewLine & _
        "            BEGIN" & System.Environment.NewLine & _
        "            INSERT INTO dbo.FAC_BILAN_CVO" & System.Environment.NewLine & _
        "                   (CdFacture," & System.Environment.NewLine & _
        "                    CdBordereau," & System.Environment.NewLine & _
        "                    CdBordereauATM," & System.Environment.NewLine & _
        "                    CdBordereauATMDetail," & System.Environment.NewLine & _
        "                    CdTransfertDetteAtm," & System.Environment.NewLine & _
        "                    CdComplCotisation," & System.Environment.NewLine & _
        "                    CdBordTransDetteATMDetail," & System.Environment.NewLine & _
        "                    BovinUbe," & System.Environment.NewLine & _
        "                    BovinHT," & System.Environment.NewLine & _
        "                    BovinTVA," & System.Environment.NewLine & _
        "                    BovinTTC," & System.Environment.NewLine & _
        "                    BovinNbPieces," & System.Environment.NewLine & _
        "                    OvinUbe," & System.Environment.NewLine & _
        "                    OvinHT," & System.Environment.NewLine & _
        "                    OvinTVA," & System.Environment.NewLine & _
        "                    OvinTTC," & System.Environment.NewLine & _
        "                    OvinNbPieces," & System.Environment.NewLine & _
        "                    CaprinUbe," & System.Environment.NewLine & _
        "                    CaprinHT," & System.Environment.NewLine & _
        "                    CaprinTVA," & System.Environment.NewLine & _
        "                    CaprinTTC," & System.Environment.NewLine & _
        "                    CaprinNbPieces," & System.Environment.NewLine & _
        "                    ForfaitOCUbe," & System.Environment.NewLine & _
        "                    ForfaitOCHT," & System.Environment.NewLine & _
        "                    ForfaitOCTVA," & System.Environment.NewLine & _
        "                    ForfaitOCTTC," & System.Environment.NewLine & _
        "                    ForfaitOCNbPieces," & System.Environment.NewLine & _
        "                    OvinCaprinUbe," & System.Environment.NewLine & _
        "                    OvinCaprinHT," & System.Environment.NewLine & _
        "                    OvinCaprinTVA," & System.Environment.NewLine & _
        "                    OvinCaprinTTC," & System.Environment.NewLine & _
        "                    OvinCaprinNbPieces," & System.Environment.NewLine & _
        "                    EquinUbe," & System.Environment.NewLine & _
        "                    EquinHT," & System.Environment.NewLine & _
        "                    EquinTVA," & System.Environment.NewLine & _
        "                    EquinTTC," & System.Environment.NewLine & _
        "                    EquinNbPieces," & System.Environment.NewLine & _
        "                    VolailleUbe," & System.Environment.NewLine & _
        "                    VolailleHT," & System.Environment.NewLine & _
        "                    VolailleTVA," & System.Environment.NewLine & _
        "                    VolailleTTC," & System.Environment.NewLine & _
        "                    VolailleNbPieces)" & System.Environment.NewLine & _
        "            VALUES" & System.Environment.NewLine & _
        "                   (@CdFacture," & System.Environment.NewLine & _
        "                    @CdBordereau," & System.Environment.NewLine & _
        "                    @CdBordereauATM," & System.Environment.NewLine & _
        "                    @CdBordereauATMDetail," & System.Environment.NewLine & _
        "                    @CdTransfertDetteAtm," & System.Environment.NewLine & _
        "                    @CdComplCotisation," & System.Environment.NewLine & _
        "                    @CdBordTransDetteATMDetail," & System.Environment.NewLine & _
        "                    @BovinUbe," & System.Environment.NewLine & _
        "                    @BovinHT," & System.Environment.NewLine & _
        "                    @BovinTVA," & System.Environment.NewLine & _
        "                    @BovinTTC," & System.Environment.NewLine & _
        "                    @BovinNbPieces," & System.Environment.NewLine & _
        "                    @OvinUbe," & System.Environment.NewLine & _
        "                    @OvinHT," & System.Environment.NewLine & _
        "                    @OvinTVA," & System.Environment.NewLine & _
        "                    @OvinTTC," & System.Environment.NewLine & _
        "                    @OvinNbPieces," & System.Environment.NewLine & _
        "                    @CaprinUbe," & System.Environment.NewLine & _
        "                    @CaprinHT," & System.Environment.NewLine & _
        "                    @CaprinTVA," & System.Environment.NewLine & _
        "                    @CaprinTTC," & System.Environment.NewLine & _
        "                    @CaprinNbPieces," & System.Environment.NewLine & _
        "                    @ForfaitOCUbe," & System.Environment.NewLine & _
        "                    @ForfaitOCHT," & System.Environment.NewLine & _
        "                    @ForfaitOCTVA," & System.Environment.NewLine & _
        "                    @ForfaitOCTTC," & System.Environment.NewLine & _
        "                    @ForfaitOCNbPieces," & System.Environment.NewLine & _
        "                    @OvinCaprinUbe," & System.Environment.NewLine & _
        "                    @OvinCaprinHT," & System.Environment.NewLine & _
        "                    @OvinCaprinTVA," & System.Environment.NewLine & _
        "                    @OvinCaprinTTC," & System.Environment.NewLine & _
        "                    @OvinCaprinNbPieces," & System.Environment.NewLine & _
        "                    @EquinUbe," & System.Environment.NewLine & _
        "                    @EquinHT," & System.Environment.NewLine & _
        "                    @EquinTVA," & System.Environment.NewLine & _
        "                    @EquinTTC," & System.Environment.NewLine & _
        "                    @EquinNbPieces," & System.Environment.NewLine & _
        "                    @VolailleUbe," & System.Environment.NewLine & _
        "                    @VolailleHT," & System.Environment.NewLine & _
        "                    @VolailleTVA," & System.Environment.NewLine & _
        "                    @VolailleTTC," & System.Environment.NewLine & _
        "                    @VolailleNbPieces);" & System.Environment.NewLine & _
        "            SET @IdBilanCvo = SCOPE_IDENTITY();" & System.Environment.NewLine & _
        "            END" & System.Environment.NewLine & _
        System.Environment.NewLine & _
        "     IF (@MODE='U')" & System.Environment.NewLine & _
        "            UPDATE dbo.FAC_BILAN_CVO" & System.Environment.NewLine & _
        "            SET CdFacture=@CdFacture," & System.Environment.NewLine & _
        "                CdBordereau=@CdBordereau," & System.Environment.NewLine & _
        "                CdBordereauATM=@CdBordereauATM," & System.Environment.NewLine & _
        "                CdBordereauATMDetail=@CdBordereauATMDetail," & System.Environment.NewLine & _
        "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & System.Environment.NewLine & _
        "                CdComplCotisation=@CdComplCotisation," & System.Environment.NewLine & _
        "                CdBordTransDetteATMDetail=@CdBordTransDetteATMDetail," & System.Environment.NewLine & _
        "                BovinUbe=@BovinUbe," & System.Environment.NewLine & _
        "                BovinHT=@BovinHT," & System.Environment.NewLine & _
        "                BovinTVA=@BovinTVA," & System.Environment.NewLine & _
        "                BovinTTC=@BovinTTC," & System.Environment.NewLine & _
        "                BovinNbPieces=@BovinNbPieces," & System.Environment.NewLine & _
        "                OvinUbe=@OvinUbe," & System.Environment.NewLine & _
        "                OvinHT=@OvinHT," & System.Environment.NewLine & _
        "                OvinTVA=@OvinTVA," & System.Environment.NewLine & _
        "                OvinTTC=@OvinTTC," & System.Environment.NewLine & _
        "                OvinNbPieces=@OvinNbPieces," & System.Environment.NewLine & _
        "                CaprinUbe=@CaprinUbe," & System.Environment.NewLine & _
        "                CaprinHT=@CaprinHT," & System.Environment.NewLine & _
        "                CaprinTVA=@CaprinTVA," & System.Environment.NewLine & _
        "                CaprinTTC=@CaprinTTC," & System.Environment.NewLine & _
        "                CaprinNbPieces=@CaprinNbPieces," & System.Environment.NewLine & _
        "                ForfaitOCUbe=@ForfaitOCUbe," & System.Environment.NewLine & _
        "                ForfaitOCHT=@ForfaitOCHT," & System.Environment.NewLine & _
        "                ForfaitOCTVA=@ForfaitOCTVA," & System.Environment.NewLine & _
        "                ForfaitOCTTC=@ForfaitOCTTC," & System.Environment.NewLine & _
        "                ForfaitOCNbPieces=@ForfaitOCNbPieces," & System.Environment.NewLine & _
        "                OvinCaprinUbe=@OvinCaprinUbe," & System.Environment.NewLine & _
        "                OvinCaprinHT=@OvinCaprinHT," & System.Environment.NewLine & _
        "                OvinCaprinTVA=@OvinCaprinTVA," & System.Environment.NewLine & _
        "                OvinCaprinTTC=@OvinCaprinTTC," & System.Environment.NewLine & _
        "                OvinCaprinNbPieces=@OvinCaprinNbPieces," & System.Environment.NewLine & _
        "                EquinUbe=@EquinUbe," & System.Environment.NewLine & _
        "                EquinHT=@EquinHT," & System.Environment.NewLine & _
        "                EquinTVA=@EquinTVA," & System.Environment.NewLine & _
        "                EquinTTC=@EquinTTC," & System.Environment.NewLine & _
        "                EquinNbPieces=@EquinNbPieces," & System.Environment.NewLine & _
        "                VolailleUbe=@VolailleUbe," & System.Environment.NewLine & _
        "                VolailleHT=@VolailleHT," & System.Environment.NewLine & _
        "                VolailleTVA=@VolailleTVA," & System.Environment.NewLine & _
        "                VolailleTTC=@VolailleTTC," & System.Environment.NewLine & _
        "                VolailleNbPieces=@VolailleNbPieces" & System.Environment.NewLine & _
        "            WHERE IdBilanCvo=@IdBilanCvo;" & System.Environment.NewLine & _
        System.Environment.NewLine & _
        "     IF (@MODE='D')" & System.Environment.NewLine & _
        "            DELETE FROM dbo.FAC_BILAN_CVO" & System.Environment.NewLine & _
        "            WHERE IdBilanCvo = @IdBilanCvo;" & System.Environment.NewLine & _
        System.Environment.NewLine & _
        "END")

      ' Exposes only bilan rows linked to a detail row, with their Ube, HT, TVA, TTC and NbPieces
      ' columns. WITH SCHEMABINDING requires the two-part name dbo.FAC_BILAN_CVO and an explicit
      ' column list, with no SELECT *. While the view exists, it blocks dropping FAC_BILAN_CVO or
      ' altering the columns it names, so a later update that changes them must drop or alter this
      ' view first.
      MyBase.EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_BordereauTransDetteATMDetail" & System.Environment.NewLine & _
        "WITH SCHEMABINDING" & System.Environment.NewLine & _
        "AS" & System.Environment.NewLine & _
        "  SELECT IdBilanCvo," & System.Environment.NewLine & _
        "         CdBordTransDetteATMDetail," & System.Environment.NewLine & _
        "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & System.Environment.NewLine & _
        "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & System.Environment.NewLine & _
        "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & System.Environment.NewLine & _
        "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & System.Environment.NewLine & _
        "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & System.Environment.NewLine & _
        "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & System.Environment.NewLine & _
        "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & System.Environment.NewLine & _
        "  FROM dbo.FAC_BILAN_CVO" & System.Environment.NewLine & _
        "  WHERE CdBordTransDetteATMDetail IS NOT NULL;")

      ' Reads through the view, so rows whose link is NULL are never returned. Several rows can
      ' match one detail id, because the unique index only forbids repeats across all seven key
      ' columns together.
      MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_V_FAC_BILAN_CVO_BordereauTransDetteATMDetail" & System.Environment.NewLine & _
        "       @CdBordTransDetteATMDetail int" & System.Environment.NewLine & _
        "AS" & System.Environment.NewLine & _
        "BEGIN" & System.Environment.NewLine & _
        "     SELECT *" & System.Environment.NewLine & _
        "     FROM dbo.V_FAC_BILAN_CVO_BordereauTransDetteATMDetail" & System.Environment.NewLine & _
        "     WHERE CdBordTransDetteATMDetail=@CdBordTransDetteATMDetail" & System.Environment.NewLine & _
        "END")

      ' Counts FAC_ARTICLE rows for @CdTarifArticle, joined to their FAC_FACTURE row, whose
      ' DtValeur falls outside the validity period. When @DtFinValidite is NULL the period has no
      ' end, so only values before @DtDebValidite count; otherwise values after @DtFinValidite
      ' count too. The comparisons are strict, so a DtValeur equal to either bound is inside the
      ' period and not counted. Articles whose CdFacture matches no FAC_FACTURE row drop out of
      ' the inner join and are never counted.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getIncoherentDtFact_FAC_TARIF_ARTICLE" & System.Environment.NewLine & _
        "       @CdTarifArticle int," & System.Environment.NewLine & _
        "       @DtDebValidite datetime," & System.Environment.NewLine & _
        "       @DtFinValidite datetime" & System.Environment.NewLine & _
        "AS" & System.Environment.NewLine & _
        "BEGIN" & System.Environment.NewLine & _
        "     IF (@DtFinValidite is Null)" & System.Environment.NewLine & _
        "          BEGIN" & System.Environment.NewLine & _
        "               SELECT COUNT(*)" & System.Environment.NewLine & _
        "               FROM dbo.FAC_ARTICLE INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_ARTICLE.CdFacture = dbo.FAC_FACTURE.IdFacture" & System.Environment.NewLine & _
        "               WHERE ((CdTarifArticle=@CdTarifArticle) AND (DtValeur<@DtDebValidite))" & System.Environment.NewLine & _
        "          END" & System.Environment.NewLine & _
        "     ELSE" & System.Environment.NewLine & _
        "          BEGIN" & System.Environment.NewLine & _
        "               SELECT COUNT(*)" & System.Environment.NewLine & _
        "               FROM dbo.FAC_ARTICLE INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_ARTICLE.CdFacture = dbo.FAC_FACTURE.IdFacture" & System.Environment.NewLine & _
        "               WHERE ((CdTarifArticle=@CdTarifArticle) AND (DtValeur<@DtDebValidite)) OR ((CdTarifArticle=@CdTarifArticle) AND (DtValeur>@DtFinValidite))" & System.Environment.NewLine & _
        "          END" & System.Environment.NewLine & _
        "END")

    End Sub

  End Class
End Namespace
