Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' Upgrade step that takes the schema from version 47 to 48.
  ''' </summary>
  Friend NotInheritable Class Version0047To0048Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' The two numbers are the source and target schema versions of this step.
    ''' </summary>
    Public Sub New()
      ' Each updater gets its own worker from InterServicesDataWorker.NewInstance() and its own
      ' InterServicesDataChecker, and both go to the base class together with the version pair.
      ' The commands queued by FillSqlCommands assume the step-47 schema: they alter tables,
      ' columns and procedures that are expected to exist already, such as FAC_BILAN_CVO,
      ' FAC_COMPL_COTISATION, FAC_COMPTES and Action_FAC_TARIF_ARTICLE.
      MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 47, 48)
    End Sub

    ''' <summary>
    ''' Commands run in the order they are queued. Later steps rely on columns, tables and data
    ''' created by earlier ones.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      ' Bordereau CVO ATM se raccroche aux complements de cotisations (use case 2 factures en N+1 : 1 compl + 1 facture cotis) ---------

      Me.Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD CdTransfertDetteAtm int NULL;")
      ' Nullable, so existing levy summary rows need no value.
      Me.Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD CdComplCotisation int NULL;")
      ' The unique index is dropped and recreated, rather than altered, so that it covers the two
      ' new columns. The columns must already exist when it is rebuilt.
      Me.EnqueueDropIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq", True)
      ' SQL Server treats NULLs as equal values in a unique index. Two rows with the same
      ' CdFacture and nulls in all the other key columns therefore collide. A levy summary stays
      ' unique per combination of invoice, slip, slip detail, debt transfer and supplement.
      Me.EnqueueCreateUniqueIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq", "[CdFacture], [CdBordereau], [CdBordereauATM], [CdBordereauATMDetail], [CdTransfertDetteAtm], [CdComplCotisation]", "PRIMARY")

      ' The procedure must be altered after the two columns are added, because references to
      ' columns of an existing table are checked when the procedure is compiled. Only modes I, U
      ' and D do anything; any other mode returns without effect. @IdBilanCvo is set from
      ' SCOPE_IDENTITY only on insert and is the row key for update and delete.
      Me.EnqueueWithInfo(
      "ALTER PROCEDURE dbo.Action_FAC_BILAN_CVO" & System.Environment.NewLine &
      "       @MODE char(1)," & System.Environment.NewLine &
      "       @IdBilanCvo int OUTPUT," & System.Environment.NewLine &
      "       @CdFacture int," & System.Environment.NewLine &
      "       @CdBordereau int," & System.Environment.NewLine &
      "       @CdBordereauATM int," & System.Environment.NewLine &
      "       @CdBordereauATMDetail int," & System.Environment.NewLine &
      "       @CdTransfertDetteAtm int," & System.Environment.NewLine &
      "       @CdComplCotisation int," & System.Environment.NewLine &
      "       @BovinUbe decimal(8, 2)," & System.Environment.NewLine &
      "       @BovinHT decimal(10, 2)," & System.Environment.NewLine &
      "       @BovinTVA decimal(10, 2)," & System.Environment.NewLine &
      "       @BovinTTC decimal(10, 2)," & System.Environment.NewLine &
      "       @BovinNbPieces int," & System.Environment.NewLine &
      "       @OvinUbe decimal(8, 2)," & System.Environment.NewLine &
      "       @OvinHT decimal(10, 2)," & System.Environment.NewLine &
      "       @OvinTVA decimal(10, 2)," & System.Environment.NewLine &
      "       @OvinTTC decimal(10, 2)," & System.Environment.NewLine &
      "       @OvinNbPieces int," & System.Environment.NewLine &
      "       @CaprinUbe decimal(8, 2)," & System.Environment.NewLine &
      "       @CaprinHT decimal(10, 2)," & System.Environment.NewLine &
      "       @CaprinTVA decimal(10, 2)," & System.Environment.NewLine &
      "       @CaprinTTC decimal(10, 2)," & System.Environment.NewLine &
      "       @CaprinNbPieces int," & System.Environment.NewLine &
      "       @MixteUbe decimal(8, 2)," & System.Environment.NewLine &
      "       @MixteHT decimal(10, 2)," & System.Environment.NewLine &
      "       @MixteTVA decimal(10, 2)," & System.Environment.NewLine &
      "       @MixteTTC decimal(10, 2)," & System.Environment.NewLine &
      "       @MixteNbPieces int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     IF (@MODE='I')" & System.Environment.NewLine &
      "            BEGIN" & System.Environment.NewLine &
      "            INSERT INTO dbo.FAC_BILAN_CVO" & System.Environment.NewLine &
      "                   (CdFacture," & System.Environment.NewLine &
      "                    CdBordereau," & System.Environment.NewLine &
      "                    CdBordereauATM," & System.Environment.NewLine &
      "                    CdBordereauATMDetail," & System.Environment.NewLine &
      "                    CdTransfertDetteAtm," & System.Environment.NewLine &
      "                    CdComplCotisation," & System.Environment.NewLine &
      "                    BovinUbe," & System.Environment.NewLine &
      "                    BovinHT," & System.Environment.NewLine &
      "                    BovinTVA," & System.Environment.NewLine &
      "                    BovinTTC," & System.Environment.NewLine &
      "                    BovinNbPieces," & System.Environment.NewLine &
      "                    OvinUbe," & System.Environment.NewLine &
      "                    OvinHT," & System.Environment.NewLine &
      "                    OvinTVA," & System.Environment.NewLine &
      "                    OvinTTC," & System.Environment.NewLine &
      "                    OvinNbPieces," & System.Environment.NewLine &
      "                    CaprinUbe," & System.Environment.NewLine &
      "                    CaprinHT," & System.Environment.NewLine &
      "                    CaprinTVA," & System.Environment.NewLine &
      "                    CaprinTTC," & System.Environment.NewLine &
      "                    CaprinNbPieces," & System.Environment.NewLine &
      "                    MixteUbe," & System.Environment.NewLine &
      "                    MixteHT," & System.Environment.NewLine &
      "                    MixteTVA," & System.Environment.NewLine &
      "                    MixteTTC," & System.Environment.NewLine &
      "                    MixteNbPieces)" & System.Environment.NewLine &
      "            VALUES" & System.Environment.NewLine &
      "                   (@CdFacture," & System.Environment.NewLine &
      "                    @CdBordereau," & System.Environment.NewLine &
      "                    @CdBordereauATM," & System.Environment.NewLine &
      "                    @CdBordereauATMDetail," & System.Environment.NewLine &
      "                    @CdTransfertDetteAtm," & System.Environment.NewLine &
      "                    @CdComplCotisation," & System.Environment.NewLine &
      "                    @BovinUbe," & System.Environment.NewLine &
      "                    @BovinHT," & System.Environment.NewLine &
      "                    @BovinTVA," & System.Environment.NewLine &
      "                    @BovinTTC," & System.Environment.NewLine &
      "                    @BovinNbPieces," & System.Environment.NewLine &
      "                    @OvinUbe," & System.Environment.NewLine &
      "                    @OvinHT," & System.Environment.NewLine &
      "                    @OvinTVA," & System.Environment.NewLine &
      "                    @OvinTTC," & System.Environment.NewLine &
      "                    @OvinNbPieces," & System.Environment.NewLine &
      "                    @CaprinUbe," & System.Environment.NewLine &
      "                    @CaprinHT," & System.Environment.NewLine &
      "                    @CaprinTVA," & System.Environment.NewLine &
      "                    @CaprinTTC," & System.Environment.NewLine &
      "                    @CaprinNbPieces," & System.Environment.NewLine &
      "                    @MixteUbe," & System.Environment.NewLine &
      "                    @MixteHT," & System.Environment.NewLine &
      "                    @MixteTVA," & System.Environment.NewLine &
      "                    @MixteTTC," & System.Environment.NewLine &
      "                    @MixteNbPieces);" & System.Environment.NewLine &
      "            SET @IdBilanCvo = SCOPE_IDENTITY();" & System.Environment.NewLine &
      "            END" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='U')" & System.Environment.NewLine &
      "            UPDATE dbo.FAC_BILAN_CVO" & System.Environment.NewLine &
      "            SET CdFacture=@CdFacture," & System.Environment.NewLine &
      "                CdBordereau=@CdBordereau," & System.Environment.NewLine &
      "                CdBordereauATM=@CdBordereauATM," & System.Environment.NewLine &
      "                CdBordereauATMDetail=@CdBordereauATMDetail," & System.Environment.NewLine &
      "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & System.Environment.NewLine &
      "                CdComplCotisation=@CdComplCotisation," & System.Environment.NewLine &
      "                BovinUbe=@BovinUbe," & System.Environment.NewLine &
      "                BovinHT=@BovinHT," & System.Environment.NewLine &
      "                BovinTVA=@BovinTVA," & System.Environment.NewLine &
      "                BovinTTC=@BovinTTC," & System.Environment.NewLine &
      "                BovinNbPieces=@BovinNbPieces," & System.Environment.NewLine &
      "                OvinUbe=@OvinUbe," & System.Environment.NewLine &
      "                OvinHT=@OvinHT," & System.Environment.NewLine &
      "                OvinTVA=@OvinTVA," & System.Environment.NewLine &
      "                OvinTTC=@OvinTTC," & System.Environment.NewLine &
      "                OvinNbPieces=@OvinNbPieces," & System.Environment.NewLine &
      "                CaprinUbe=@CaprinUbe," & System.Environment.NewLine &
      "                CaprinHT=@CaprinHT," & System.Environment.NewLine &
      "                CaprinTVA=@CaprinTVA," & System.Environment.NewLine &
      "                CaprinTTC=@CaprinTTC," & System.Environment.NewLine &
      "                CaprinNbPieces=@CaprinNbPieces," & System.Environment.NewLine &
      "                MixteUbe=@MixteUbe," & System.Environment.NewLine &
      "                MixteHT=@MixteHT," & System.Environment.NewLine &
      "                MixteTVA=@MixteTVA," & System.Environment.NewLine &
      "                MixteTTC=@MixteTTC," & System.Environment.NewLine &
      "                MixteNbPieces=@MixteNbPieces" & System.Environment.NewLine &
      "            WHERE IdBilanCvo=@IdBilanCvo;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='D')" & System.Environment.NewLine &
      "            DELETE FROM dbo.FAC_BILAN_CVO" & System.Environment.NewLine &
      "            WHERE IdBilanCvo = @IdBilanCvo;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' WITH SCHEMABINDING ties the view to these columns of FAC_BILAN_CVO. Altering or dropping
      ' any of them fails until the view is dropped. Only rows attached to a debt transfer are
      ' visible.
      Me.EnqueueWithInfo(
      "CREATE VIEW dbo.V_FAC_BILAN_CVO_TransfertDetteAtm" & System.Environment.NewLine &
      "WITH SCHEMABINDING" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "  SELECT IdBilanCvo," & System.Environment.NewLine &
      "         CdTransfertDetteAtm," & System.Environment.NewLine &
      "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & System.Environment.NewLine &
      "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & System.Environment.NewLine &
      "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & System.Environment.NewLine &
      "         MixteUbe, MixteHT, MixteTVA, MixteTTC, MixteNbPieces" & System.Environment.NewLine &
      "  FROM dbo.FAC_BILAN_CVO" & System.Environment.NewLine &
      "  WHERE CdTransfertDetteAtm IS NOT NULL;")

      ' SELECT * returns the columns defined in the view. Adding a column to FAC_BILAN_CVO does
      ' not change this result.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_get_V_FAC_BILAN_CVO_TransfertDetteAtm" & System.Environment.NewLine &
      "       @CdTransfertDetteAtm int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.V_FAC_BILAN_CVO_TransfertDetteAtm" & System.Environment.NewLine &
      "     WHERE CdTransfertDetteAtm=@CdTransfertDetteAtm" & System.Environment.NewLine &
      "END")

      ' Schema-bound view of the levy summary rows that belong to a contribution supplement. The
      ' listed columns cannot be changed while it exists.
      Me.EnqueueWithInfo(
      "CREATE VIEW dbo.V_FAC_BILAN_CVO_ComplementCotisation" & System.Environment.NewLine &
      "WITH SCHEMABINDING" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "  SELECT IdBilanCvo," & System.Environment.NewLine &
      "         CdComplCotisation," & System.Environment.NewLine &
      "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & System.Environment.NewLine &
      "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & System.Environment.NewLine &
      "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & System.Environment.NewLine &
      "         MixteUbe, MixteHT, MixteTVA, MixteTTC, MixteNbPieces" & System.Environment.NewLine &
      "  FROM dbo.FAC_BILAN_CVO" & System.Environment.NewLine &
      "  WHERE CdComplCotisation IS NOT NULL;")

      ' Returns the summary rows of one supplement. An id with no rows gives an empty result.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_get_V_FAC_BILAN_CVO_ComplementCotisation" & System.Environment.NewLine &
      "       @CdComplCotisation int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.V_FAC_BILAN_CVO_ComplementCotisation" & System.Environment.NewLine &
      "     WHERE CdComplCotisation=@CdComplCotisation" & System.Environment.NewLine &
      "END")

      ' One debt transfer record per organisme and accounting year, enforced by the unique index
      ' below. DtValidation stays null until the transfer is validated.
      Me.EnqueueWithInfo(
      "CREATE TABLE [dbo].[FAC_TRANSFERT_DETTE_ATM] (" & System.Environment.NewLine &
      "  [IdTransfertDetteAtm] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine &
      "  [CdOrganisme] char(5) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
      "  [AnneeCompta] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
      "  [DtCreation] datetime NOT NULL," & System.Environment.NewLine &
      "  [DtValidation] datetime NULL," & System.Environment.NewLine &
      "  [Description] varchar(255) COLLATE French_CI_AS NULL" & System.Environment.NewLine &
      ")" & System.Environment.NewLine &
      "ON [PRIMARY]")
      ' The identity column is the key that the levy summaries and supplements refer to.
      Me.EnqueueCreatePrimaryKey("dbo.FAC_TRANSFERT_DETTE_ATM", "FAC_TRANSFERT_DETTE_ATM_pk", "IdTransfertDetteAtm", "PRIMARY")
      ' A second transfer for the same organisme and year is rejected by this index.
      Me.EnqueueCreateUniqueIndex("dbo.FAC_TRANSFERT_DETTE_ATM", "FAC_TRANSFERT_DETTE_ATM_uq", "CdOrganisme, AnneeCompta", "PRIMARY")
      ' NO ACTION means a transfer cannot be deleted while levy summary rows still point to it.
      Me.EnqueueCreateForeignKey("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_fk5", "CdTransfertDetteAtm", "dbo.FAC_TRANSFERT_DETTE_ATM", "IdTransfertDetteAtm", "NO ACTION", "NO ACTION")

      ' Only modes I, U and D act. The output id is set only on insert.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.Action_FAC_TRANSFERT_DETTE_ATM" & System.Environment.NewLine &
      "       @MODE char(1)," & System.Environment.NewLine &
      "       @IdTransfertDetteAtm int OUTPUT," & System.Environment.NewLine &
      "       @CdOrganisme char(5)," & System.Environment.NewLine &
      "       @AnneeCompta char(2)," & System.Environment.NewLine &
      "       @DtCreation datetime," & System.Environment.NewLine &
      "       @DtValidation datetime," & System.Environment.NewLine &
      "       @Description varchar(255)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     IF (@MODE='I')" & System.Environment.NewLine &
      "            BEGIN" & System.Environment.NewLine &
      "            INSERT INTO dbo.FAC_TRANSFERT_DETTE_ATM" & System.Environment.NewLine &
      "                   (CdOrganisme," & System.Environment.NewLine &
      "                    AnneeCompta," & System.Environment.NewLine &
      "                    DtCreation," & System.Environment.NewLine &
      "                    DtValidation," & System.Environment.NewLine &
      "                    Description)" & System.Environment.NewLine &
      "            VALUES" & System.Environment.NewLine &
      "                   (@CdOrganisme," & System.Environment.NewLine &
      "                    @AnneeCompta," & System.Environment.NewLine &
      "                    @DtCreation," & System.Environment.NewLine &
      "                    @DtValidation," & System.Environment.NewLine &
      "                    @Description);" & System.Environment.NewLine &
      "            SET @IdTransfertDetteAtm = SCOPE_IDENTITY();" & System.Environment.NewLine &
      "            END" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='U')" & System.Environment.NewLine &
      "            UPDATE dbo.FAC_TRANSFERT_DETTE_ATM" & System.Environment.NewLine &
      "            SET CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
      "                AnneeCompta=@AnneeCompta," & System.Environment.NewLine &
      "                DtCreation=@DtCreation," & System.Environment.NewLine &
      "                DtValidation=@DtValidation," & System.Environment.NewLine &
      "                Description=@Description" & System.Environment.NewLine &
      "            WHERE IdTransfertDetteAtm=@IdTransfertDetteAtm;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='D')" & System.Environment.NewLine &
      "            DELETE FROM dbo.FAC_TRANSFERT_DETTE_ATM" & System.Environment.NewLine &
      "            WHERE IdTransfertDetteAtm = @IdTransfertDetteAtm;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Fetches one transfer by id; an unknown id gives an empty result.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_get_FAC_TRANSFERT_DETTE_ATM_Id" & System.Environment.NewLine &
      "       @IdTransfertDetteAtm int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_TRANSFERT_DETTE_ATM" & System.Environment.NewLine &
      "     WHERE IdTransfertDetteAtm=@IdTransfertDetteAtm" & System.Environment.NewLine &
      "END")

      ' Returns at most one row because of the unique index on organisme and year.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_get_FAC_TRANSFERT_DETTE_ATM_OrgaAnnee" & System.Environment.NewLine &
      "       @CdOrganisme char(5)," & System.Environment.NewLine &
      "       @AnneeCompta char(2)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_TRANSFERT_DETTE_ATM" & System.Environment.NewLine &
      "     WHERE ((CdOrganisme=@CdOrganisme) AND (AnneeCompta=@AnneeCompta))" & System.Environment.NewLine &
      "END")

      ' All transfers of an organisme, most recent accounting year first. The year is a char(2)
      ' value, so ordering is textual.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM" & System.Environment.NewLine &
      "       @CdOrganisme char(5)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_TRANSFERT_DETTE_ATM" & System.Environment.NewLine &
      "     WHERE CdOrganisme=@CdOrganisme" & System.Environment.NewLine &
      "     ORDER BY AnneeCompta DESC" & System.Environment.NewLine &
      "END")

      ' The invoice-supplement view is dropped here and recreated further down. The recreated
      ' version selects the new CdTransfertDetteAtm column of FAC_COMPL_COTISATION.
      Me.EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", False)
      ' The column is nullable, so existing supplements stay valid and are treated as not
      ' transferred.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD CdTransfertDetteAtm int NULL;")
      ' Indexes the supplement lookup by transfer, which the bordereau procedure below joins on.
      Me.EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx5", "CdTransfertDetteAtm", "PRIMARY")
      ' NO ACTION means a transfer cannot be deleted while supplements are still attached to it.
      Me.EnqueueCreateForeignKey("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_fk3", "CdTransfertDetteAtm", "dbo.FAC_TRANSFERT_DETTE_ATM", "IdTransfertDetteAtm", "NO ACTION", "NO ACTION")
      ' A supplement cannot be deleted while levy summary rows still reference it.
      Me.EnqueueCreateForeignKey("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_fk6", "CdComplCotisation", "dbo.FAC_COMPL_COTISATION", "IdComplCotisation", "NO ACTION", "NO ACTION")

      ' DtCreation is not a parameter. Inserts stamp it with the server's GETDATE(), and updates
      ' leave it unchanged. The new CdTransfertDetteAtm column is written in both insert and
      ' update mode, so an update that passes null detaches the supplement from its transfer.
      Me.EnqueueWithInfo(
      "ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & System.Environment.NewLine &
      "       @MODE char(1)," & System.Environment.NewLine &
      "       @IdComplCotisation int OUTPUT," & System.Environment.NewLine &
      "       @CpTiers char(2)," & System.Environment.NewLine &
      "       @NumTiers char(8)," & System.Environment.NewLine &
      "       @TypeTiers int," & System.Environment.NewLine &
      "       @CdAnnee char(2)," & System.Environment.NewLine &
      "       @CdOrganisme char(5)," & System.Environment.NewLine &
      "       @CdTypeCotisation int," & System.Environment.NewLine &
      "       @TypeFacture char(1)," & System.Environment.NewLine &
      "       @Commentaire varchar(255)," & System.Environment.NewLine &
      "       @Categorie varchar(4)," & System.Environment.NewLine &
      "       @AdhNotifElectronique bit," & System.Environment.NewLine &
      "       @SectCL varchar(3)," & System.Environment.NewLine &
      "       @DtEditLivreBovin datetime," & System.Environment.NewLine &
      "       @NbBovins decimal(6,2)," & System.Environment.NewLine &
      "       @NbPagesLivreBovin tinyint," & System.Environment.NewLine &
      "       @NbMvtPapier int," & System.Environment.NewLine &
      "       @NbMvtElectronique int," & System.Environment.NewLine &
      "       @NbMvtIgnore int," & System.Environment.NewLine &
      "       @AvecRemise bit," & System.Environment.NewLine &
      "       @QuantiteRemise decimal(8,2)," & System.Environment.NewLine &
      "       @AvecRemiseNotifElectronique bit," & System.Environment.NewLine &
      "       @AvecPartASDA bit," & System.Environment.NewLine &
      "       @AvecPartGDS bit," & System.Environment.NewLine &
      "       @AvecPartFDSEA bit," & System.Environment.NewLine &
      "       @AvecPartEDE bit," & System.Environment.NewLine &
      "       @AvecPartCaisseSolidarite bit," & System.Environment.NewLine &
      "       @AvecRemboursementN98 bit," & System.Environment.NewLine &
      "       @NbTotalN98 decimal(3,0)," & System.Environment.NewLine &
      "       @NbRemboursementN98 decimal(3,0)," & System.Environment.NewLine &
      "       @AvecCvoBovins bit," & System.Environment.NewLine &
      "       @UbeVache decimal(6,2)," & System.Environment.NewLine &
      "       @UbeAutreBovins decimal(6,2)," & System.Environment.NewLine &
      "       @AvecForfaitBovins bit," & System.Environment.NewLine &
      "       @AvecNbBovins bit," & System.Environment.NewLine &
      "       @AvecForfaitOC bit," & System.Environment.NewLine &
      "       @AvecForfaitCvoOC bit," & System.Environment.NewLine &
      "       @AvecCvoOvins bit," & System.Environment.NewLine &
      "       @AvecCvoCaprins bit," & System.Environment.NewLine &
      "       @AnneeRecensementOC varchar(4)," & System.Environment.NewLine &
      "       @OvinsLaitReproducteurs decimal(4,0)," & System.Environment.NewLine &
      "       @OvinsViandeReproducteurs decimal(4,0)," & System.Environment.NewLine &
      "       @CaprinsLaitReproducteurs decimal(4,0)," & System.Environment.NewLine &
      "       @CaprinsViandeReproducteurs decimal(4,0)," & System.Environment.NewLine &
      "       @OvinsEngraissesAnneePassee decimal(4,0)," & System.Environment.NewLine &
      "       @CaprinsEngraissesAnneePassee decimal(4,0)," & System.Environment.NewLine &
      "       @DtValeur datetime," & System.Environment.NewLine &
      "       @NumDetenteur varchar(12)," & System.Environment.NewLine &
      "       @ModeNbBovins varchar(4)," & System.Environment.NewLine &
      "       @AvecAboNotifElec bit," & System.Environment.NewLine &
      "       @EstAboEstElevageBovin bit," & System.Environment.NewLine &
      "       @EstAboEstElevageOvin bit," & System.Environment.NewLine &
      "       @EstAboSiteNeutreBovin bit," & System.Environment.NewLine &
      "       @EstAboSiteNeutreOvin bit," & System.Environment.NewLine &
      "       @EstAboFTP bit," & System.Environment.NewLine &
      "       @AvecAboCPB bit," & System.Environment.NewLine &
      "       @AvecDocCircOC bit," & System.Environment.NewLine &
      "       @NbDocCircOC int," & System.Environment.NewLine &
      "       @CdTransfertDetteAtm int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     IF (@MODE='I')" & System.Environment.NewLine &
      "            BEGIN" & System.Environment.NewLine &
      "            INSERT INTO dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
      "                   (CpTiers," & System.Environment.NewLine &
      "                    NumTiers," & System.Environment.NewLine &
      "                    TypeTiers," & System.Environment.NewLine &
      "                    CdAnnee," & System.Environment.NewLine &
      "                    CdOrganisme," & System.Environment.NewLine &
      "                    CdTypeCotisation," & System.Environment.NewLine &
      "                    TypeFacture," & System.Environment.NewLine &
      "                    DtCreation," & System.Environment.NewLine &
      "                    Commentaire," & System.Environment.NewLine &
      "                    Categorie," & System.Environment.NewLine &
      "                    AdhNotifElectronique," & System.Environment.NewLine &
      "                    SectCL," & System.Environment.NewLine &
      "                    DtEditLivreBovin," & System.Environment.NewLine &
      "                    NbBovins," & System.Environment.NewLine &
      "                    NbPagesLivreBovin," & System.Environment.NewLine &
      "                    NbMvtPapier," & System.Environment.NewLine &
      "                    NbMvtElectronique," & System.Environment.NewLine &
      "                    NbMvtIgnore," & System.Environment.NewLine &
      "                    AvecRemise," & System.Environment.NewLine &
      "                    QuantiteRemise," & System.Environment.NewLine &
      "                    AvecRemiseNotifElectronique," & System.Environment.NewLine &
      "                    AvecPartASDA," & System.Environment.NewLine &
      "                    AvecPartGDS," & System.Environment.NewLine &
      "                    AvecPartFDSEA," & System.Environment.NewLine &
      "                    AvecPartEDE," & System.Environment.NewLine &
      "                    AvecPartCaisseSolidarite," & System.Environment.NewLine &
      "                    AvecRemboursementN98," & System.Environment.NewLine &
      "                    NbTotalN98," & System.Environment.NewLine &
      "                    NbRemboursementN98," & System.Environment.NewLine &
      "                    AvecCvoBovins," & System.Environment.NewLine &
      "                    UbeVache," & System.Environment.NewLine &
      "                    UbeAutreBovins," & System.Environment.NewLine &
      "                    AvecForfaitBovins," & System.Environment.NewLine &
      "                    AvecNbBovins," & System.Environment.NewLine &
      "                    AvecForfaitOC," & System.Environment.NewLine &
      "                    AvecForfaitCvoOC," & System.Environment.NewLine &
      "                    AvecCvoOvins," & System.Environment.NewLine &
      "                    AvecCvoCaprins," & System.Environment.NewLine &
      "                    AnneeRecensementOC," & System.Environment.NewLine &
      "                    OvinsLaitReproducteurs," & System.Environment.NewLine &
      "                    OvinsViandeReproducteurs," & System.Environment.NewLine &
      "                    CaprinsLaitReproducteurs," & System.Environment.NewLine &
      "                    CaprinsViandeReproducteurs," & System.Environment.NewLine &
      "                    OvinsEngraissesAnneePassee," & System.Environment.NewLine &
      "                    CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
      "                    DtValeur," & System.Environment.NewLine &
      "                    NumDetenteur," & System.Environment.NewLine &
      "                    ModeNbBovins," & System.Environment.NewLine &
      "                    AvecAboNotifElec," & System.Environment.NewLine &
      "                    EstAboEstElevageBovin," & System.Environment.NewLine &
      "                    EstAboEstElevageOvin," & System.Environment.NewLine &
      "                    EstAboSiteNeutreBovin," & System.Environment.NewLine &
      "                    EstAboSiteNeutreOvin," & System.Environment.NewLine &
      "                    EstAboFTP," & System.Environment.NewLine &
      "                    AvecAboCPB," & System.Environment.NewLine &
      "                    AvecDocCircOC," & System.Environment.NewLine &
      "                    NbDocCircOC," & System.Environment.NewLine &
      "                    CdTransfertDetteAtm)" & System.Environment.NewLine &
      "            VALUES" & System.Environment.NewLine &
      "                   (@CpTiers," & System.Environment.NewLine &
      "                    @NumTiers," & System.Environment.NewLine &
      "                    @TypeTiers," & System.Environment.NewLine &
      "                    @CdAnnee," & System.Environment.NewLine &
      "                    @CdOrganisme," & System.Environment.NewLine &
      "                    @CdTypeCotisation," & System.Environment.NewLine &
      "                    @TypeFacture," & System.Environment.NewLine &
      "                    GETDATE()," & System.Environment.NewLine &
      "                    @Commentaire," & System.Environment.NewLine &
      "                    @Categorie," & System.Environment.NewLine &
      "                    @AdhNotifElectronique," & System.Environment.NewLine &
      "                    @SectCL," & System.Environment.NewLine &
      "                    @DtEditLivreBovin," & System.Environment.NewLine &
      "                    @NbBovins," & System.Environment.NewLine &
      "                    @NbPagesLivreBovin," & System.Environment.NewLine &
      "                    @NbMvtPapier," & System.Environment.NewLine &
      "                    @NbMvtElectronique," & System.Environment.NewLine &
      "                    @NbMvtIgnore," & System.Environment.NewLine &
      "                    @AvecRemise," & System.Environment.NewLine &
      "                    @QuantiteRemise," & System.Environment.NewLine &
      "                    @AvecRemiseNotifElectronique," & System.Environment.NewLine &
      "                    @AvecPartASDA," & System.Environment.NewLine &
      "                    @AvecPartGDS," & System.Environment.NewLine &
      "                    @AvecPartFDSEA," & System.Environment.NewLine &
      "                    @AvecPartEDE," & System.Environment.NewLine &
      "                    @AvecPartCaisseSolidarite," & System.Environment.NewLine &
      "                    @AvecRemboursementN98," & System.Environment.NewLine &
      "                    @NbTotalN98," & System.Environment.NewLine &
      "                    @NbRemboursementN98," & System.Environment.NewLine &
      "                    @AvecCvoBovins," & System.Environment.NewLine &
      "                    @UbeVache," & System.Environment.NewLine &
      "                    @UbeAutreBovins," & System.Environment.NewLine &
      "                    @AvecForfaitBovins," & System.Environment.NewLine &
      "                    @AvecNbBovins," & System.Environment.NewLine &
      "                    @AvecForfaitOC," & System.Environment.NewLine &
      "                    @AvecForfaitCvoOC," & System.Environment.NewLine &
      "                    @AvecCvoOvins," & System.Environment.NewLine &
      "                    @AvecCvoCaprins," & System.Environment.NewLine &
      "                    @AnneeRecensementOC," & System.Environment.NewLine &
      "                    @OvinsLaitReproducteurs," & System.Environment.NewLine &
      "                    @OvinsViandeReproducteurs," & System.Environment.NewLine &
      "                    @CaprinsLaitReproducteurs," & System.Environment.NewLine &
      "                    @CaprinsViandeReproducteurs," & System.Environment.NewLine &
      "                    @OvinsEngraissesAnneePassee," & System.Environment.NewLine &
      "                    @CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
      "                    @DtValeur," & System.Environment.NewLine &
      "                    @NumDetenteur," & System.Environment.NewLine &
      "                    @ModeNbBovins," & System.Environment.NewLine &
      "                    @AvecAboNotifElec," & System.Environment.NewLine &
      "                    @EstAboEstElevageBovin," & System.Environment.NewLine &
      "                    @EstAboEstElevageOvin," & System.Environment.NewLine &
      "                    @EstAboSiteNeutreBovin," & System.Environment.NewLine &
      "                    @EstAboSiteNeutreOvin," & System.Environment.NewLine &
      "                    @EstAboFTP," & System.Environment.NewLine &
      "                    @AvecAboCPB," & System.Environment.NewLine &
      "                    @AvecDocCircOC," & System.Environment.NewLine &
      "                    @NbDocCircOC," & System.Environment.NewLine &
      "                    @CdTransfertDetteAtm);" & System.Environment.NewLine &
      "            SET @IdComplCotisation = SCOPE_IDENTITY();" & System.Environment.NewLine &
      "            END" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='U')" & System.Environment.NewLine &
      "            UPDATE dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
      "            SET CpTiers=@CpTiers," & System.Environment.NewLine &
      "                NumTiers=@NumTiers," & System.Environment.NewLine &
      "                TypeTiers=@TypeTiers," & System.Environment.NewLine &
      "                CdAnnee=@CdAnnee," & System.Environment.NewLine &
      "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
      "                CdTypeCotisation=@CdTypeCotisation," & System.Environment.NewLine &
      "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
      "                Commentaire=@Commentaire," & System.Environment.NewLine &
      "                Categorie=@Categorie," & System.Environment.NewLine &
      "                AdhNotifElectronique=@AdhNotifElectronique," & System.Environment.NewLine &
      "                SectCL=@SectCL," & System.Environment.NewLine &
      "                DtEditLivreBovin=@DtEditLivreBovin," & System.Environment.NewLine &
      "                NbBovins=@NbBovins," & System.Environment.NewLine &
      "                NbPagesLivreBovin=@NbPagesLivreBovin," & System.Environment.NewLine &
      "                NbMvtPapier=@NbMvtPapier," & System.Environment.NewLine &
      "                NbMvtElectronique=@NbMvtElectronique," & System.Environment.NewLine &
      "                NbMvtIgnore=@NbMvtIgnore," & System.Environment.NewLine &
      "                AvecRemise=@AvecRemise," & System.Environment.NewLine &
      "                QuantiteRemise=@QuantiteRemise," & System.Environment.NewLine &
      "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & System.Environment.NewLine &
      "                AvecPartASDA=@AvecPartASDA," & System.Environment.NewLine &
      "                AvecPartGDS=@AvecPartGDS," & System.Environment.NewLine &
      "                AvecPartFDSEA=@AvecPartFDSEA," & System.Environment.NewLine &
      "                AvecPartEDE=@AvecPartEDE," & System.Environment.NewLine &
      "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & System.Environment.NewLine &
      "                AvecRemboursementN98=@AvecRemboursementN98," & System.Environment.NewLine &
      "                NbTotalN98=@NbTotalN98," & System.Environment.NewLine &
      "                NbRemboursementN98=@NbRemboursementN98," & System.Environment.NewLine &
      "                AvecCvoBovins=@AvecCvoBovins," & System.Environment.NewLine &
      "                UbeVache=@UbeVache," & System.Environment.NewLine &
      "                UbeAutreBovins=@UbeAutreBovins," & System.Environment.NewLine &
      "                AvecForfaitBovins=@AvecForfaitBovins," & System.Environment.NewLine &
      "                AvecNbBovins=@AvecNbBovins," & System.Environment.NewLine &
      "                AvecForfaitOC=@AvecForfaitOC," & System.Environment.NewLine &
      "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & System.Environment.NewLine &
      "                AvecCvoOvins=@AvecCvoOvins," & System.Environment.NewLine &
      "                AvecCvoCaprins=@AvecCvoCaprins," & System.Environment.NewLine &
      "                AnneeRecensementOC=@AnneeRecensementOC," & System.Environment.NewLine &
      "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & System.Environment.NewLine &
      "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & System.Environment.NewLine &
      "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & System.Environment.NewLine &
      "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & System.Environment.NewLine &
      "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & System.Environment.NewLine &
      "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
      "                DtValeur=@DtValeur," & System.Environment.NewLine &
      "                NumDetenteur=@NumDetenteur," & System.Environment.NewLine &
      "                ModeNbBovins=@ModeNbBovins," & System.Environment.NewLine &
      "                AvecAboNotifElec=@AvecAboNotifElec," & System.Environment.NewLine &
      "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & System.Environment.NewLine &
      "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & System.Environment.NewLine &
      "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & System.Environment.NewLine &
      "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & System.Environment.NewLine &
      "                EstAboFTP=@EstAboFTP," & System.Environment.NewLine &
      "                AvecAboCPB=@AvecAboCPB," & System.Environment.NewLine &
      "                AvecDocCircOC=@AvecDocCircOC," & System.Environment.NewLine &
      "                NbDocCircOC=@NbDocCircOC," & System.Environment.NewLine &
      "                CdTransfertDetteAtm=@CdTransfertDetteAtm" & System.Environment.NewLine &
      "            WHERE IdComplCotisation=@IdComplCotisation;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='D')" & System.Environment.NewLine &
      "            DELETE FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
      "            WHERE IdComplCotisation = @IdComplCotisation;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Recreated to expose CdTransfertDetteAtm from the supplement. The inner join means only
      ' invoices that have a contribution supplement appear. TauxNotifElectronique is electronic
      ' movements divided by paper plus electronic movements, with nulls counted as 0. For
      ' example, 3 paper and 1 electronic give 0.25. A total of 0 yields 0 instead of dividing by
      ' zero. Both counts are converted to decimal(5,0), so a count above 99999 raises an
      ' arithmetic overflow error.
      Me.EnqueueWithInfo(
      "CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & System.Environment.NewLine &
      "WITH SCHEMABINDING" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "  SELECT f.IdFacture," & System.Environment.NewLine &
      "         f.TypeTiers," & System.Environment.NewLine &
      "         f.CpTiers," & System.Environment.NewLine &
      "         f.NumTiers," & System.Environment.NewLine &
      "         f.NumDetenteur," & System.Environment.NewLine &
      "         f.TypeFacture," & System.Environment.NewLine &
      "         f.Annee," & System.Environment.NewLine &
      "         f.NumOrdre," & System.Environment.NewLine &
      "         f.Civilite," & System.Environment.NewLine &
      "         f.Nom," & System.Environment.NewLine &
      "         f.Adresse," & System.Environment.NewLine &
      "         f.Adresse2," & System.Environment.NewLine &
      "         f.CodePostal," & System.Environment.NewLine &
      "         f.Ville," & System.Environment.NewLine &
      "         f.CdOrganisme," & System.Environment.NewLine &
      "         f.DtCreation," & System.Environment.NewLine &
      "         f.UserCreation," & System.Environment.NewLine &
      "         f.OrigineCreation," & System.Environment.NewLine &
      "         f.DtMiseEnFact," & System.Environment.NewLine &
      "         f.CdDemandeFact," & System.Environment.NewLine &
      "         f.DtLimitePaiement," & System.Environment.NewLine &
      "         f.DtTitre," & System.Environment.NewLine &
      "         f.NumTitre," & System.Environment.NewLine &
      "         f.AnneeTitre," & System.Environment.NewLine &
      "         f.Annule," & System.Environment.NewLine &
      "         f.DtValeur," & System.Environment.NewLine &
      "         f.Statut," & System.Environment.NewLine &
      "         f.DtAnnulation," & System.Environment.NewLine &
      "         f.MotifAnnulation," & System.Environment.NewLine &
      "         f.UserAnnulation," & System.Environment.NewLine &
      "         f.Observations," & System.Environment.NewLine &
      "         f.SectCL," & System.Environment.NewLine &
      "         f.MoisCL," & System.Environment.NewLine &
      "         f.DtRealisationPrestation," & System.Environment.NewLine &
      "         f.CdCommande," & System.Environment.NewLine &
      "         f.CdComplCotisation," & System.Environment.NewLine &
      "         f.CdPrestation," & System.Environment.NewLine &
      "         f.CdLotPaiements," & System.Environment.NewLine &
      "         f.OrdreLotPaiements," & System.Environment.NewLine &
      "         f.CodePrestation," & System.Environment.NewLine &
      "         f.CategoriePrestation," & System.Environment.NewLine &
      "         f.LibPrestation," & System.Environment.NewLine &
      "         f.LibTypeFacture," & System.Environment.NewLine &
      "         f.LibOrigineCreation," & System.Environment.NewLine &
      "         f.LibStatutLong," & System.Environment.NewLine &
      "         f.LibStatutCourt," & System.Environment.NewLine &
      "         f.CodeComptabilite," & System.Environment.NewLine &
      "         f.LibOrganismeNomCourt," & System.Environment.NewLine &
      "         f.LibOrganismeNomLong," & System.Environment.NewLine &
      "         f.NbArticles," & System.Environment.NewLine &
      "         f.BrutHT," & System.Environment.NewLine &
      "         f.BrutTVA," & System.Environment.NewLine &
      "         f.BrutTTC," & System.Environment.NewLine &
      "         f.RemiseHT," & System.Environment.NewLine &
      "         f.RemiseTVA," & System.Environment.NewLine &
      "         f.RemiseTTC," & System.Environment.NewLine &
      "         f.NetHT," & System.Environment.NewLine &
      "         f.NetTVA," & System.Environment.NewLine &
      "         f.NetTTC," & System.Environment.NewLine &
      "         f.NbPaiements," & System.Environment.NewLine &
      "         f.DerniereDatePaiement," & System.Environment.NewLine &
      "         f.TotalPaye," & System.Environment.NewLine &
      "         f.ResteAPayer," & System.Environment.NewLine &
      "         f.DtRejetPrelevement," & System.Environment.NewLine &
      "         f.DtDerniereRelanceCompta," & System.Environment.NewLine &
      "         f.RangDerniereRelanceCompta," & System.Environment.NewLine &
      "         f.CdBordereauATM," & System.Environment.NewLine &
      "         c.CdTypeCotisation," & System.Environment.NewLine &
      "         c.Commentaire," & System.Environment.NewLine &
      "         c.Categorie," & System.Environment.NewLine &
      "         c.AdhNotifElectronique," & System.Environment.NewLine &
      "         c.DtEditLivreBovin," & System.Environment.NewLine &
      "         c.NbBovins," & System.Environment.NewLine &
      "         c.NbPagesLivreBovin," & System.Environment.NewLine &
      "         c.NbMvtPapier," & System.Environment.NewLine &
      "         c.NbMvtElectronique," & System.Environment.NewLine &
      "         c.NbMvtIgnore," & System.Environment.NewLine &
      "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & System.Environment.NewLine &
      "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & System.Environment.NewLine &
      "          WHEN 0" & System.Environment.NewLine &
      "          THEN 0" & System.Environment.NewLine &
      "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & System.Environment.NewLine &
      "          END) AS TauxNotifElectronique," & System.Environment.NewLine &
      "         c.AvecRemise," & System.Environment.NewLine &
      "         c.QuantiteRemise," & System.Environment.NewLine &
      "         c.AvecRemiseNotifElectronique," & System.Environment.NewLine &
      "         c.AvecPartASDA," & System.Environment.NewLine &
      "         c.AvecPartGDS," & System.Environment.NewLine &
      "         c.AvecPartFDSEA," & System.Environment.NewLine &
      "         c.AvecPartEDE," & System.Environment.NewLine &
      "         c.AvecPartCaisseSolidarite," & System.Environment.NewLine &
      "         c.AvecRemboursementN98," & System.Environment.NewLine &
      "         c.NbTotalN98," & System.Environment.NewLine &
      "         c.NbRemboursementN98," & System.Environment.NewLine &
      "         c.AvecCvoBovins," & System.Environment.NewLine &
      "         c.UbeVache," & System.Environment.NewLine &
      "         c.UbeAutreBovins," & System.Environment.NewLine &
      "         c.AvecForfaitBovins," & System.Environment.NewLine &
      "         c.AvecNbBovins," & System.Environment.NewLine &
      "         c.AvecForfaitOC," & System.Environment.NewLine &
      "         c.AvecForfaitCvoOC," & System.Environment.NewLine &
      "         c.AvecCvoOvins," & System.Environment.NewLine &
      "         c.AvecCvoCaprins," & System.Environment.NewLine &
      "         c.AnneeRecensementOC," & System.Environment.NewLine &
      "         c.OvinsLaitReproducteurs," & System.Environment.NewLine &
      "         c.OvinsViandeReproducteurs," & System.Environment.NewLine &
      "         c.CaprinsLaitReproducteurs," & System.Environment.NewLine &
      "         c.CaprinsViandeReproducteurs," & System.Environment.NewLine &
      "         c.OvinsEngraissesAnneePassee," & System.Environment.NewLine &
      "         c.CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
      "         c.ModeNbBovins," & System.Environment.NewLine &
      "         c.AvecAboNotifElec," & System.Environment.NewLine &
      "         c.EstAboEstElevageBovin," & System.Environment.NewLine &
      "         c.EstAboEstElevageOvin," & System.Environment.NewLine &
      "         c.EstAboSiteNeutreBovin," & System.Environment.NewLine &
      "         c.EstAboSiteNeutreOvin," & System.Environment.NewLine &
      "         c.EstAboFTP," & System.Environment.NewLine &
      "         c.AvecAboCPB," & System.Environment.NewLine &
      "         c.AvecDocCircOC," & System.Environment.NewLine &
      "         c.NbDocCircOC," & System.Environment.NewLine &
      "         c.CdTransfertDetteAtm" & System.Environment.NewLine &
      "  FROM dbo.V_FAC_FACTURE f" & System.Environment.NewLine &
      "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation;")

      ' Returns the levy summary rows of every supplement attached to the given transfer. A
      ' supplement with no summary row adds nothing.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Cotisation_BordereauTransfertDetteATM" & System.Environment.NewLine &
      "       @CdTransfertDetteAtm int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "     SELECT bil.*" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPL_COTISATION cot" & System.Environment.NewLine &
      "     INNER JOIN dbo.V_FAC_BILAN_CVO_ComplementCotisation bil" & System.Environment.NewLine &
      "     ON cot.IdComplCotisation = bil.CdComplCotisation" & System.Environment.NewLine &
      "     WHERE (cot.CdTransfertDetteAtm=@CdTransfertDetteAtm);" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Lists levy summaries for supplement invoices that can still be put into a debt transfer.
      ' The invoice must match the organisme and year, have no title number, have an amount left
      ' to pay above 0, not already belong to a transfer, and not be cancelled. The year parameter
      ' is compared against the invoice's Annee column. Rows come back in invoice order number.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Cotisation_TransfertDetteATM" & System.Environment.NewLine &
      "       @CdOrganisme char(5)," & System.Environment.NewLine &
      "       @AnneeTitre char(2)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "     SELECT bil.*" & System.Environment.NewLine &
      "     FROM dbo.V_FAC_FACTURE_COTISATION fa" & System.Environment.NewLine &
      "     INNER JOIN dbo.V_FAC_BILAN_CVO_Cotisation bil" & System.Environment.NewLine &
      "     ON fa.CdComplCotisation = bil.CdComplCotisation" & System.Environment.NewLine &
      "     WHERE ((fa.Annee=@AnneeTitre)" & System.Environment.NewLine &
      "        AND (fa.CdOrganisme=@CdOrganisme)" & System.Environment.NewLine &
      "        AND (fa.NumTitre IS NULL)" & System.Environment.NewLine &
      "        AND (fa.ResteAPayer>0)" & System.Environment.NewLine &
      "        AND (fa.CdTransfertDetteAtm IS NULL)" & System.Environment.NewLine &
      "        AND (fa.Annule=0))" & System.Environment.NewLine &
      "     ORDER BY fa.NumOrdre ASC;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Compte budgetaire ----------------------------------------------------------------------

      Me.EnqueueWithInfo(
      "CREATE TABLE [dbo].[FAC_COMPTE_BUDGETAIRE] (" & System.Environment.NewLine &
      "  [IdCompteBudgetaire] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine &
      "  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
      "  [NumCompte] varchar(10) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
      "  [Libelle] varchar(100) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
      "  [DtDebValidite] datetime NOT NULL," & System.Environment.NewLine &
      "  [DtFinValidite] datetime NULL" & System.Environment.NewLine &
      "  CONSTRAINT [FAC_COMPTE_BUDGETAIRE_pk] PRIMARY KEY CLUSTERED ([IdCompteBudgetaire])" & System.Environment.NewLine &
      ")" & System.Environment.NewLine &
      "ON [PRIMARY]")
      ' Supports the per-accounting-code lookups of active accounts.
      Me.EnqueueCreateIndex("dbo.FAC_COMPTE_BUDGETAIRE", "FAC_COMPTE_BUDGETAIRE_idx", "CdComptabilite", "PRIMARY")
      ' Every budget account must name an existing accounting code.
      Me.EnqueueCreateForeignKey("dbo.FAC_COMPTE_BUDGETAIRE", "FAC_COMPTE_BUDGETAIRE_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")
      ' NumCompte is indexed but not unique. The same number may appear again with another
      ' accounting code or another period, and only the overlap procedure checks the periods.
      Me.EnqueueCreateIndex("dbo.FAC_COMPTE_BUDGETAIRE", "FAC_COMPTE_BUDGETAIRE_idx2", "NumCompte", "PRIMARY")

      ' Only modes I, U and D act. @IdCompteBudgetaire is output on insert and the key otherwise.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.Action_FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "       @MODE char(1)," & System.Environment.NewLine &
      "       @IdCompteBudgetaire int OUTPUT," & System.Environment.NewLine &
      "       @CdComptabilite varchar(3)," & System.Environment.NewLine &
      "       @NumCompte varchar(10)," & System.Environment.NewLine &
      "       @Libelle varchar(100)," & System.Environment.NewLine &
      "       @DtDebValidite datetime," & System.Environment.NewLine &
      "       @DtFinValidite datetime" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     IF (@MODE='I')" & System.Environment.NewLine &
      "            BEGIN" & System.Environment.NewLine &
      "            INSERT INTO dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "                   (CdComptabilite," & System.Environment.NewLine &
      "                    NumCompte," & System.Environment.NewLine &
      "                    Libelle," & System.Environment.NewLine &
      "                    DtDebValidite," & System.Environment.NewLine &
      "                    DtFinValidite)" & System.Environment.NewLine &
      "            VALUES" & System.Environment.NewLine &
      "                   (@CdComptabilite," & System.Environment.NewLine &
      "                    @NumCompte," & System.Environment.NewLine &
      "                    @Libelle," & System.Environment.NewLine &
      "                    @DtDebValidite," & System.Environment.NewLine &
      "                    @DtFinValidite)" & System.Environment.NewLine &
      "            SET @IdCompteBudgetaire = SCOPE_IDENTITY();" & System.Environment.NewLine &
      "            END" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='U')" & System.Environment.NewLine &
      "            UPDATE dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "            SET CdComptabilite=@CdComptabilite," & System.Environment.NewLine &
      "                NumCompte=@NumCompte," & System.Environment.NewLine &
      "                Libelle=@Libelle," & System.Environment.NewLine &
      "                DtDebValidite=@DtDebValidite," & System.Environment.NewLine &
      "                DtFinValidite=@DtFinValidite" & System.Environment.NewLine &
      "            WHERE IdCompteBudgetaire=@IdCompteBudgetaire;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='D')" & System.Environment.NewLine &
      "            DELETE FROM dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "            WHERE IdCompteBudgetaire = @IdCompteBudgetaire;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Fetches one budget account by id; an unknown id gives an empty result.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_get_FAC_COMPTE_BUDGETAIRE_id" & System.Environment.NewLine &
      "       @IdCompteBudgetaire int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "     WHERE IdCompteBudgetaire=@IdCompteBudgetaire" & System.Environment.NewLine &
      "END")

      ' An account is active at @Dt when it started on or before @Dt and either has no end or ends
      ' on or after @Dt, so the end date is inclusive. If periods overlap, more than one row can
      ' come back.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_get_FAC_COMPTE_BUDGETAIRE_ActifNumComptabilite" & System.Environment.NewLine &
      "       @Dt datetime," & System.Environment.NewLine &
      "       @NumCompte varchar(10)," & System.Environment.NewLine &
      "       @CdComptabilite varchar(3)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND NumCompte=@NumCompte AND CdComptabilite=@CdComptabilite)" & System.Environment.NewLine &
      "END")

      ' Returns a count of other accounts with the same number and accounting code whose validity
      ' period meets the given one. Zero means there is no overlap. A null id becomes -1 so that a
      ' record not yet inserted excludes nothing, because identity values start at 1. End dates
      ' are inclusive. With a closed range of days 10 to 20, an existing period of days 18 to 30
      ' counts, and so does an open period starting on day 15. With an open-ended new period
      ' starting on day 10, any other period that starts on or after day 10, ends on or after day
      ' 10, or has no end counts.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getchevauchement_FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "       @IdCompteBudgetaire int," & System.Environment.NewLine &
      "       @DtDebValidite datetime," & System.Environment.NewLine &
      "       @DtFinValidite datetime," & System.Environment.NewLine &
      "       @CdComptabilite varchar(3)," & System.Environment.NewLine &
      "       @NumCompte varchar(10)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@IdCompteBudgetaire Is Null) SET @IdCompteBudgetaire=-1;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@DtFinValidite is Null)" & System.Environment.NewLine &
      "          BEGIN" & System.Environment.NewLine &
      "               SELECT count(*)" & System.Environment.NewLine &
      "               FROM dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "               WHERE ((IdCompteBudgetaire<>@IdCompteBudgetaire) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtDebValidite>=@DtDebValidite))" & System.Environment.NewLine &
      "                  OR ((IdCompteBudgetaire<>@IdCompteBudgetaire) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtFinValidite>=@DtDebValidite))" & System.Environment.NewLine &
      "                  OR ((IdCompteBudgetaire<>@IdCompteBudgetaire) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtFinValidite Is Null))" & System.Environment.NewLine &
      "          END" & System.Environment.NewLine &
      "     ELSE" & System.Environment.NewLine &
      "          BEGIN" & System.Environment.NewLine &
      "               SELECT count(*)" & System.Environment.NewLine &
      "               FROM dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "               WHERE ((IdCompteBudgetaire<>@IdCompteBudgetaire) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebValidite) )" & System.Environment.NewLine &
      "                  OR ((IdCompteBudgetaire<>@IdCompteBudgetaire) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite Is Null))" & System.Environment.NewLine &
      "          END" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Returns every budget account active at @Dt, across all accounting codes.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTE_BUDGETAIRE_Actif" & System.Environment.NewLine &
      "       @Dt datetime" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "     WHERE (((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt)))" & System.Environment.NewLine &
      "END")

      ' Active budget accounts at @Dt for a single accounting code.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTE_BUDGETAIRE_ActifComptabilite" & System.Environment.NewLine &
      "       @Dt datetime," & System.Environment.NewLine &
      "       @CdComptabilite varchar(3)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND CdComptabilite=@CdComptabilite)" & System.Environment.NewLine &
      "END")

      ' Every budget account regardless of validity, ordered by account number as text.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTE_BUDGETAIRE_All" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "     ORDER BY NumCompte ASC" & System.Environment.NewLine &
      "END")

      ' Compte analytique ----------------------------------------------------------------------

      Me.EnqueueWithInfo(
      "CREATE TABLE [dbo].[FAC_COMPTE_ANALYTIQUE] (" & System.Environment.NewLine &
      "  [IdCompteAnalytique] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine &
      "  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
      "  [NumCompte] varchar(20) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
      "  [Libelle] varchar(100) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
      "  [DtDebValidite] datetime NOT NULL," & System.Environment.NewLine &
      "  [DtFinValidite] datetime NULL" & System.Environment.NewLine &
      "  CONSTRAINT [FAC_COMPTE_ANALYTIQUE_pk] PRIMARY KEY CLUSTERED ([IdCompteAnalytique])" & System.Environment.NewLine &
      ")" & System.Environment.NewLine &
      "ON [PRIMARY]")
      ' Supports the per-accounting-code lookups of active analytic accounts.
      Me.EnqueueCreateIndex("dbo.FAC_COMPTE_ANALYTIQUE", "FAC_COMPTE_ANALYTIQUE_idx", "CdComptabilite", "PRIMARY")
      ' Every analytic account must name an existing accounting code.
      Me.EnqueueCreateForeignKey("dbo.FAC_COMPTE_ANALYTIQUE", "FAC_COMPTE_ANALYTIQUE_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")
      ' Analytic account numbers are not unique either; periods are checked by the overlap
      ' procedure, not by a constraint.
      Me.EnqueueCreateIndex("dbo.FAC_COMPTE_ANALYTIQUE", "FAC_COMPTE_ANALYTIQUE_idx2", "NumCompte", "PRIMARY")

      ' Only modes I, U and D act. @IdCompteAnalytique is output on insert and the key otherwise.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.Action_FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "       @MODE char(1)," & System.Environment.NewLine &
      "       @IdCompteAnalytique int OUTPUT," & System.Environment.NewLine &
      "       @CdComptabilite varchar(3)," & System.Environment.NewLine &
      "       @NumCompte varchar(20)," & System.Environment.NewLine &
      "       @Libelle varchar(100)," & System.Environment.NewLine &
      "       @DtDebValidite datetime," & System.Environment.NewLine &
      "       @DtFinValidite datetime" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     IF (@MODE='I')" & System.Environment.NewLine &
      "            BEGIN" & System.Environment.NewLine &
      "            INSERT INTO dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "                   (CdComptabilite," & System.Environment.NewLine &
      "                    NumCompte," & System.Environment.NewLine &
      "                    Libelle," & System.Environment.NewLine &
      "                    DtDebValidite," & System.Environment.NewLine &
      "                    DtFinValidite)" & System.Environment.NewLine &
      "            VALUES" & System.Environment.NewLine &
      "                   (@CdComptabilite," & System.Environment.NewLine &
      "                    @NumCompte," & System.Environment.NewLine &
      "                    @Libelle," & System.Environment.NewLine &
      "                    @DtDebValidite," & System.Environment.NewLine &
      "                    @DtFinValidite)" & System.Environment.NewLine &
      "            SET @IdCompteAnalytique = SCOPE_IDENTITY();" & System.Environment.NewLine &
      "            END" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='U')" & System.Environment.NewLine &
      "            UPDATE dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "            SET CdComptabilite=@CdComptabilite," & System.Environment.NewLine &
      "                NumCompte=@NumCompte," & System.Environment.NewLine &
      "                Libelle=@Libelle," & System.Environment.NewLine &
      "                DtDebValidite=@DtDebValidite," & System.Environment.NewLine &
      "                DtFinValidite=@DtFinValidite" & System.Environment.NewLine &
      "            WHERE IdCompteAnalytique=@IdCompteAnalytique;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='D')" & System.Environment.NewLine &
      "            DELETE FROM dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "            WHERE IdCompteAnalytique = @IdCompteAnalytique;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Fetches one analytic account by id; an unknown id gives an empty result.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_get_FAC_COMPTE_ANALYTIQUE_id" & System.Environment.NewLine &
      "       @IdCompteAnalytique int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "     WHERE IdCompteAnalytique=@IdCompteAnalytique" & System.Environment.NewLine &
      "END")

      ' Same inclusive active-at-date rule as for budget accounts. NumCompte is up to 20
      ' characters here.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_get_FAC_COMPTE_ANALYTIQUE_ActifNumComptabilite" & System.Environment.NewLine &
      "       @Dt datetime," & System.Environment.NewLine &
      "       @NumCompte varchar(20)," & System.Environment.NewLine &
      "       @CdComptabilite varchar(3)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND NumCompte=@NumCompte AND CdComptabilite=@CdComptabilite)" & System.Environment.NewLine &
      "END")

      ' Same overlap count as for budget accounts, applied to analytic accounts. A null id becomes
      ' -1 so that nothing is excluded when checking a new record.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getchevauchement_FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "       @IdCompteAnalytique int," & System.Environment.NewLine &
      "       @DtDebValidite datetime," & System.Environment.NewLine &
      "       @DtFinValidite datetime," & System.Environment.NewLine &
      "       @CdComptabilite varchar(3)," & System.Environment.NewLine &
      "       @NumCompte varchar(20)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@IdCompteAnalytique Is Null) SET @IdCompteAnalytique=-1;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@DtFinValidite is Null)" & System.Environment.NewLine &
      "          BEGIN" & System.Environment.NewLine &
      "               SELECT count(*)" & System.Environment.NewLine &
      "               FROM dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "               WHERE ((IdCompteAnalytique<>@IdCompteAnalytique) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtDebValidite>=@DtDebValidite))" & System.Environment.NewLine &
      "                  OR ((IdCompteAnalytique<>@IdCompteAnalytique) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtFinValidite>=@DtDebValidite))" & System.Environment.NewLine &
      "                  OR ((IdCompteAnalytique<>@IdCompteAnalytique) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtFinValidite Is Null))" & System.Environment.NewLine &
      "          END" & System.Environment.NewLine &
      "     ELSE" & System.Environment.NewLine &
      "          BEGIN" & System.Environment.NewLine &
      "               SELECT count(*)" & System.Environment.NewLine &
      "               FROM dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "               WHERE ((IdCompteAnalytique<>@IdCompteAnalytique) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebValidite) )" & System.Environment.NewLine &
      "                  OR ((IdCompteAnalytique<>@IdCompteAnalytique) AND (NumCompte=@NumCompte) AND (CdComptabilite=@CdComptabilite) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite Is Null))" & System.Environment.NewLine &
      "          END" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Every analytic account active at @Dt, across all accounting codes.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTE_ANALYTIQUE_Actif" & System.Environment.NewLine &
      "       @Dt datetime" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "     WHERE (((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt)))" & System.Environment.NewLine &
      "END")

      ' Active analytic accounts at @Dt for a single accounting code.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTE_ANALYTIQUE_ActifComptabilite" & System.Environment.NewLine &
      "       @Dt datetime," & System.Environment.NewLine &
      "       @CdComptabilite varchar(3)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND CdComptabilite=@CdComptabilite)" & System.Environment.NewLine &
      "END")

      ' Every analytic account regardless of validity, ordered by account number as text.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTE_ANALYTIQUE_All" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     SELECT *" & System.Environment.NewLine &
      "     FROM dbo.FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "     ORDER BY NumCompte ASC" & System.Environment.NewLine &
      "END")

      ' Facturation -----------------------------------------------------------------

      Me.Enqueue("ALTER TABLE dbo.FAC_COMPTES ADD CdCompteBudgetaire int NULL;")
      ' Added as nullable so that the column exists for the backfill; rows keep null until the
      ' mapping updates below.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPTES ADD CdCompteAnalytique int NULL;")

      ' Nullable, so tariffs accept the column before their accounts are copied over.
      Me.Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE ADD CdCompteBudgetaire int NULL;")
      ' Both new tariff columns have to exist before the UPDATE further down copies the budget and
      ' analytic ids into them from FAC_COMPTES through CdCompte. The indexes
      ' FAC_TARIF_ARTICLE_idx and idx2 and the foreign keys fk2 and fk3 are built on these columns
      ' later in the queue. At this point CdCompte is still present, so every existing tariff
      ' keeps its link to its old account until that copy has run.
      Me.Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE ADD CdCompteAnalytique int NULL;")

      ' Builds one budget account for each distinct pair of account number and accounting code,
      ' taken from the old per-organisme accounts. For example, if organismes A and B both map to
      ' accounting code X and both hold account 706, they produce a single row. Libelle is the
      ' alphabetically smallest label in the group, not the most recent one. The start date is the
      ' earliest one in the group, and every migrated row is left open-ended. An old account whose
      ' organisme has no matching REF_COMPTABILITE row is left out by the inner joins.
      Me.EnqueueWithInfo(
      "INSERT INTO dbo.FAC_COMPTE_BUDGETAIRE (CdComptabilite, NumCompte, Libelle, DtDebValidite, DtFinValidite)" & System.Environment.NewLine &
      "SELECT compta.IdComptabilite AS CdComptabilite, c.NumCompte, Min(c.Libelle) AS Libelle, MIN(c.DtDebValidite) AS DtDebValidite, NULL AS DtFinValidite" & System.Environment.NewLine &
      "FROM (dbo.FAC_COMPTES c INNER JOIN dbo.REF_ORGANISME orga ON c.CdOrganisme = orga.IdOrganisme) INNER JOIN dbo.REF_COMPTABILITE compta ON orga.CodeComptabilite = compta.IdComptabilite" & System.Environment.NewLine &
      "GROUP BY c.NumCompte, compta.IdComptabilite;")

      ' Only old accounts that carry an analytic reference produce an analytic account. Grouping
      ' works the same way as for budget accounts: one row per (reference, accounting code), the
      ' smallest label, the earliest start date, and an open end.
      Me.EnqueueWithInfo(
      "INSERT INTO dbo.FAC_COMPTE_ANALYTIQUE (CdComptabilite, NumCompte, Libelle, DtDebValidite, DtFinValidite)" & System.Environment.NewLine &
      "SELECT compta.IdComptabilite AS CdComptabilite, c.RefComptaAnalytique AS NumCompte, Min(c.Libelle) AS Libelle, MIN(c.DtDebValidite) AS DtDebValidite, NULL AS DtFinValidite" & System.Environment.NewLine &
      "FROM (dbo.FAC_COMPTES c INNER JOIN dbo.REF_ORGANISME orga ON c.CdOrganisme = orga.IdOrganisme) INNER JOIN dbo.REF_COMPTABILITE compta ON orga.CodeComptabilite = compta.IdComptabilite" & System.Environment.NewLine &
      "WHERE c.RefComptaAnalytique IS NOT NULL" & System.Environment.NewLine &
      "GROUP BY c.RefComptaAnalytique, compta.IdComptabilite;")

      ' Maps each old account back to its new budget account through organisme, then accounting
      ' code, then NumCompte. An organisme has a single CodeComptabilite and the insert above made
      ' one row per (NumCompte, accounting code), so each old account matches at most one new row.
      ' Accounts that were left out of the insert keep a null CdCompteBudgetaire.
      Me.EnqueueWithInfo(
      "UPDATE dbo.FAC_COMPTES" & System.Environment.NewLine &
      "SET dbo.FAC_COMPTES.CdCompteBudgetaire = RQ.IdCompteBudgetaire" & System.Environment.NewLine &
      "FROM dbo.FAC_COMPTES c" & System.Environment.NewLine &
      "INNER JOIN (SELECT sBu.IdCompteBudgetaire, sBu.NumCompte, orga.IdOrganisme" & System.Environment.NewLine &
      "            FROM dbo.FAC_COMPTE_BUDGETAIRE sBu INNER JOIN dbo.REF_ORGANISME orga ON sBu.CdComptabilite = orga.CodeComptabilite) AS RQ" & System.Environment.NewLine &
      "ON (c.CdOrganisme = RQ.IdOrganisme) AND (c.NumCompte = RQ.NumCompte);")

      ' Same mapping for analytic accounts, matched on RefComptaAnalytique. Old accounts with a
      ' null reference match nothing and stay null.
      Me.EnqueueWithInfo(
      "UPDATE dbo.FAC_COMPTES" & System.Environment.NewLine &
      "SET dbo.FAC_COMPTES.CdCompteAnalytique = RQ.IdCompteAnalytique" & System.Environment.NewLine &
      "FROM dbo.FAC_COMPTES c" & System.Environment.NewLine &
      "INNER JOIN (SELECT sBu.IdCompteAnalytique, sBu.NumCompte, orga.IdOrganisme" & System.Environment.NewLine &
      "            FROM dbo.FAC_COMPTE_ANALYTIQUE sBu INNER JOIN dbo.REF_ORGANISME orga ON sBu.CdComptabilite = orga.CodeComptabilite) AS RQ" & System.Environment.NewLine &
      "ON (c.CdOrganisme = RQ.IdOrganisme) AND (c.RefComptaAnalytique = RQ.NumCompte);")

      ' Tariffs take both new account ids through their old CdCompte link. This must run before
      ' CdCompte is dropped further down, because after that the link is gone. A tariff whose
      ' CdCompte is null, or points to an account that got no new id, ends up with nulls in both
      ' columns.
      Me.EnqueueWithInfo(
      "UPDATE dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "SET dbo.FAC_TARIF_ARTICLE.CdCompteBudgetaire = dbo.FAC_COMPTES.CdCompteBudgetaire," & System.Environment.NewLine &
      "    dbo.FAC_TARIF_ARTICLE.CdCompteAnalytique = dbo.FAC_COMPTES.CdCompteAnalytique" & System.Environment.NewLine &
      "FROM dbo.FAC_COMPTES" & System.Environment.NewLine &
      "INNER JOIN dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "ON dbo.FAC_COMPTES.IdCompte = dbo.FAC_TARIF_ARTICLE.CdCompte;")

      ' The names FAC_TARIF_ARTICLE_fk2 and FAC_TARIF_ARTICLE_idx are reused below for the budget
      ' account column. The old objects with those names must be removed before the new ones are
      ' created.
      Me.EnqueueDropForeignKey("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_fk2")
      ' Within a table, SQL Server allows only one index with a given name. This drop must
      ' therefore run before the CreateIndex just below it, which builds FAC_TARIF_ARTICLE_idx
      ' again on CdCompteBudgetaire. Between the two commands the table has no index of that name.
      Me.EnqueueDropIndex("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_idx", True)
      ' The old index name is reused for lookups of tariffs by budget account.
      Me.EnqueueCreateIndex("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_idx", "CdCompteBudgetaire", "PRIMARY")
      ' Supports lookups and usage counts of tariffs by analytic account.
      Me.EnqueueCreateIndex("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_idx2", "CdCompteAnalytique", "PRIMARY")
      ' Tariffs may leave the budget account null. A non-null value must exist in
      ' FAC_COMPTE_BUDGETAIRE.
      Me.EnqueueCreateForeignKey("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_fk2", "CdCompteBudgetaire", "dbo.FAC_COMPTE_BUDGETAIRE", "IdCompteBudgetaire", "NO ACTION", "NO ACTION")
      ' Tariffs may leave the analytic account null. A non-null value must exist in
      ' FAC_COMPTE_ANALYTIQUE.
      Me.EnqueueCreateForeignKey("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_fk3", "CdCompteAnalytique", "dbo.FAC_COMPTE_ANALYTIQUE", "IdCompteAnalytique", "NO ACTION", "NO ACTION")

      ' DROP COLUMN fails while any index or constraint still references the column. It also has
      ' to come after the copy into the new account columns, which reads CdCompte.
      Me.Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE DROP COLUMN CdCompte;")

      ' The tariff procedure now takes the budget and analytic account ids in place of the dropped
      ' account id. Callers still passing the old parameter fail.
      Me.EnqueueWithInfo(
      "ALTER PROCEDURE dbo.Action_FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "       @MODE char(1)," & System.Environment.NewLine &
      "       @IdTarifArticle int OUTPUT," & System.Environment.NewLine &
      "       @CdOrganisme char(5)," & System.Environment.NewLine &
      "       @Libelle varchar(50)," & System.Environment.NewLine &
      "       @MontantUnitHT decimal(10,4)," & System.Environment.NewLine &
      "       @TauxTVA decimal(4,3)," & System.Environment.NewLine &
      "       @DtDebValidite datetime," & System.Environment.NewLine &
      "       @DtFinValidite datetime," & System.Environment.NewLine &
      "       @CdCategorie varchar(5)," & System.Environment.NewLine &
      "       @CdReference varchar(10)," & System.Environment.NewLine &
      "       @Remisable bit," & System.Environment.NewLine &
      "       @CdCompteBudgetaire int," & System.Environment.NewLine &
      "       @CdCompteAnalytique int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     IF (@MODE='I')" & System.Environment.NewLine &
      "            BEGIN" & System.Environment.NewLine &
      "            INSERT INTO dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "                   (CdOrganisme," & System.Environment.NewLine &
      "                    Libelle," & System.Environment.NewLine &
      "                    MontantUnitHT," & System.Environment.NewLine &
      "                    TauxTVA," & System.Environment.NewLine &
      "                    DtDebValidite," & System.Environment.NewLine &
      "                    DtFinValidite," & System.Environment.NewLine &
      "                    CdCategorie," & System.Environment.NewLine &
      "                    CdReference," & System.Environment.NewLine &
      "                    Remisable," & System.Environment.NewLine &
      "                    CdCompteBudgetaire," & System.Environment.NewLine &
      "                    CdCompteAnalytique)" & System.Environment.NewLine &
      "            VALUES" & System.Environment.NewLine &
      "                   (@CdOrganisme," & System.Environment.NewLine &
      "                    @Libelle," & System.Environment.NewLine &
      "                    @MontantUnitHT," & System.Environment.NewLine &
      "                    @TauxTVA," & System.Environment.NewLine &
      "                    @DtDebValidite," & System.Environment.NewLine &
      "                    @DtFinValidite," & System.Environment.NewLine &
      "                    @CdCategorie," & System.Environment.NewLine &
      "                    @CdReference," & System.Environment.NewLine &
      "                    @Remisable," & System.Environment.NewLine &
      "                    @CdCompteBudgetaire," & System.Environment.NewLine &
      "                    @CdCompteAnalytique);" & System.Environment.NewLine &
      "            SET @IdTarifArticle = SCOPE_IDENTITY();" & System.Environment.NewLine &
      "            END" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='U')" & System.Environment.NewLine &
      "            UPDATE dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "            SET CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
      "                Libelle=@Libelle," & System.Environment.NewLine &
      "                MontantUnitHT=@MontantUnitHT," & System.Environment.NewLine &
      "                TauxTVA=@TauxTVA," & System.Environment.NewLine &
      "                DtDebValidite=@DtDebValidite," & System.Environment.NewLine &
      "                DtFinValidite=@DtFinValidite," & System.Environment.NewLine &
      "                CdCategorie=@CdCategorie," & System.Environment.NewLine &
      "                CdReference=@CdReference," & System.Environment.NewLine &
      "                Remisable=@Remisable," & System.Environment.NewLine &
      "                CdCompteBudgetaire=@CdCompteBudgetaire," & System.Environment.NewLine &
      "                CdCompteAnalytique=@CdCompteAnalytique" & System.Environment.NewLine &
      "            WHERE IdTarifArticle=@IdTarifArticle;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='D')" & System.Environment.NewLine &
      "            DELETE FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "            WHERE IdTarifArticle = @IdTarifArticle;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Counts tariffs on the given budget account that fall outside the given validity bounds,
      ' returned as a single NbIncoherent value. With no end date, it counts tariffs starting
      ' before the start date. With an end date, it also counts any tariff on the account that
      ' is open-ended or ends after that end date.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getIncoherent_FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "       @CdCompteBudgetaire int," & System.Environment.NewLine &
      "       @DtDebValidite datetime," & System.Environment.NewLine &
      "       @DtFinValidite datetime" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "     DECLARE @Nb AS int;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@DtFinValidite is Null)" & System.Environment.NewLine &
      "          BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "               SET @Nb = (SELECT COUNT(*)" & System.Environment.NewLine &
      "               FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "               WHERE ((CdCompteBudgetaire=@CdCompteBudgetaire) AND (DtDebValidite<@DtDebValidite)))" & System.Environment.NewLine & System.Environment.NewLine &
      "          END" & System.Environment.NewLine &
      "     ELSE" & System.Environment.NewLine &
      "          BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "               SET @Nb = (SELECT COUNT(*)" & System.Environment.NewLine &
      "               FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "               WHERE ((CdCompteBudgetaire=@CdCompteBudgetaire) AND (DtDebValidite<@DtDebValidite)) OR ((CdCompteBudgetaire=@CdCompteBudgetaire) AND ((DtFinValidite IS NULL) OR (DtFinValidite>@DtFinValidite))))" & System.Environment.NewLine & System.Environment.NewLine &
      "          END" & System.Environment.NewLine & System.Environment.NewLine &
      "     SELECT @Nb AS NbIncoherent;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' A non-zero NbUsed means the account is still referenced by tariffs. Because the foreign
      ' key uses NO ACTION, deleting such an account would be rejected.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getUsed_FAC_COMPTE_BUDGETAIRE" & System.Environment.NewLine &
      "       @CdCompteBudgetaire int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "  DECLARE @Nb AS int;" & System.Environment.NewLine & System.Environment.NewLine &
      "  SET @Nb=(SELECT COUNT(*)" & System.Environment.NewLine &
      "           FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "           WHERE CdCompteBudgetaire=@CdCompteBudgetaire);" & System.Environment.NewLine & System.Environment.NewLine &
      "  SELECT @Nb AS NbUsed;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' Same count as for budget accounts, applied to the analytic account column of the tariffs.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getIncoherent_FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "       @CdCompteAnalytique int," & System.Environment.NewLine &
      "       @DtDebValidite datetime," & System.Environment.NewLine &
      "       @DtFinValidite datetime" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "     DECLARE @Nb AS int;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@DtFinValidite is Null)" & System.Environment.NewLine &
      "          BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "               SET @Nb = (SELECT COUNT(*)" & System.Environment.NewLine &
      "               FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "               WHERE ((CdCompteAnalytique=@CdCompteAnalytique) AND (DtDebValidite<@DtDebValidite)))" & System.Environment.NewLine & System.Environment.NewLine &
      "          END" & System.Environment.NewLine &
      "     ELSE" & System.Environment.NewLine &
      "          BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "               SET @Nb = (SELECT COUNT(*)" & System.Environment.NewLine &
      "               FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "               WHERE ((CdCompteAnalytique=@CdCompteAnalytique) AND (DtDebValidite<@DtDebValidite)) OR ((CdCompteAnalytique=@CdCompteAnalytique) AND ((DtFinValidite IS NULL) OR (DtFinValidite>@DtFinValidite))))" & System.Environment.NewLine & System.Environment.NewLine &
      "          END" & System.Environment.NewLine & System.Environment.NewLine &
      "     SELECT @Nb AS NbIncoherent;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' A non-zero NbUsed means tariffs still reference this analytic account. The NO ACTION
      ' foreign key would reject its deletion.
      Me.EnqueueWithInfo(
      "CREATE PROCEDURE dbo.sp_getUsed_FAC_COMPTE_ANALYTIQUE" & System.Environment.NewLine &
      "       @CdCompteAnalytique int" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
      "  DECLARE @Nb AS int;" & System.Environment.NewLine & System.Environment.NewLine &
      "  SET @Nb=(SELECT COUNT(*)" & System.Environment.NewLine &
      "           FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
      "           WHERE CdCompteAnalytique=@CdCompteAnalytique);" & System.Environment.NewLine & System.Environment.NewLine &
      "  SELECT @Nb AS NbUsed;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")

      ' The old account procedures go before their table is dropped.
      Me.EnqueueDropProcedure("dbo.Action_FAC_COMPTES", False)
      ' The replacement lookups, sp_get_FAC_COMPTE_BUDGETAIRE_ActifNumComptabilite and its
      ' analytic counterpart, are created above. They filter on NumCompte and CdComptabilite, not
      ' on an organisme.
      Me.EnqueueDropProcedure("dbo.sp_get_FAC_COMPTES_ActifNumOrganisme", False)
      ' By-id lookups for the new tables are sp_get_FAC_COMPTE_BUDGETAIRE_id and
      ' sp_get_FAC_COMPTE_ANALYTIQUE_id, created earlier in this step.
      Me.EnqueueDropProcedure("dbo.sp_get_FAC_COMPTES_id", False)
      ' Overlap counting for the new tables is done by the two sp_getchevauchement procedures
      ' created above. Their id parameter is treated as -1 when it is null.
      Me.EnqueueDropProcedure("dbo.sp_getchevauchement_FAC_COMPTES", False)
      ' Listing of accounts active at a date now goes through
      ' sp_getcol_FAC_COMPTE_BUDGETAIRE_Actif and sp_getcol_FAC_COMPTE_ANALYTIQUE_Actif.
      Me.EnqueueDropProcedure("dbo.sp_getcol_FAC_COMPTES_Actif", False)
      ' The per-group active listing for the new tables is filtered by accounting code, through
      ' the two sp_getcol_..._ActifComptabilite procedures created above.
      Me.EnqueueDropProcedure("dbo.sp_getcol_FAC_COMPTES_ActifOrganisme", False)
      ' Full listings of the new tables come from the two sp_getcol_..._All procedures, which sort
      ' by NumCompte as text.
      Me.EnqueueDropProcedure("dbo.sp_getcol_FAC_COMPTES_All", False)
      ' The tariff-bound consistency counts now come from sp_getIncoherent_FAC_COMPTE_BUDGETAIRE
      ' and sp_getIncoherent_FAC_COMPTE_ANALYTIQUE. These read the new account columns of
      ' FAC_TARIF_ARTICLE and no longer read CdCompte, which has been dropped by this point.
      Me.EnqueueDropProcedure("dbo.sp_getIncoherent_FAC_COMPTES", False)
      ' FAC_COMPTES is dropped only after its ids have been copied into the new account tables and
      ' FAC_TARIF_ARTICLE no longer has CdCompte. Moving this drop earlier would lose the mapping
      ' data.
      Me.EnqueueDropTable("dbo.FAC_COMPTES", False)

      ' Acces compta -------------------------------------------------------------

      Me.Enqueue("ALTER TABLE dbo.FAC_DEMANDE_FACTURATION ADD UserTransCompta varchar(50) NULL;")
      ' Requests already transferred to accounting, meaning those with a transfer date, get a
      ' fixed account name so that the new column is filled for them. Requests without a transfer
      ' date keep a null user.
      Me.Enqueue("UPDATE dbo.FAC_DEMANDE_FACTURATION SET UserTransCompta='EXAMPLEDOM\operateur' WHERE DtTransCompta IS NOT NULL;")

      ' Every call must now pass @UserTransCompta. Update mode overwrites the stored user, so
      ' passing null clears it.
      Me.EnqueueWithInfo(
      "ALTER PROCEDURE dbo.Action_FAC_DEMANDE_FACTURATION" & System.Environment.NewLine &
      "       @MODE char(1)," & System.Environment.NewLine &
      "       @IdDemFact int OUTPUT," & System.Environment.NewLine &
      "       @CdOrganisme char(5)," & System.Environment.NewLine &
      "       @Annee char(2)," & System.Environment.NewLine &
      "       @NumDemande smallint," & System.Environment.NewLine &
      "       @DtCreation datetime," & System.Environment.NewLine &
      "       @DtCompta datetime," & System.Environment.NewLine &
      "       @TypeFacture char(1)," & System.Environment.NewLine &
      "       @DtEcheance datetime," & System.Environment.NewLine &
      "       @DtReglement datetime," & System.Environment.NewLine &
      "       @LibelleObjet varchar(100)," & System.Environment.NewLine &
      "       @Observations varchar(255)," & System.Environment.NewLine &
      "       @DtTransCompta datetime," & System.Environment.NewLine &
      "       @ModeTransCompta varchar(1)," & System.Environment.NewLine &
      "       @UserTransCompta varchar(50)" & System.Environment.NewLine &
      "AS" & System.Environment.NewLine &
      "BEGIN" & System.Environment.NewLine &
      "     IF (@MODE='I')" & System.Environment.NewLine &
      "            BEGIN" & System.Environment.NewLine &
      "            INSERT INTO dbo.FAC_DEMANDE_FACTURATION" & System.Environment.NewLine &
      "                   (CdOrganisme," & System.Environment.NewLine &
      "                    Annee," & System.Environment.NewLine &
      "                    NumDemande," & System.Environment.NewLine &
      "                    DtCreation," & System.Environment.NewLine &
      "                    DtCompta," & System.Environment.NewLine &
      "                    TypeFacture," & System.Environment.NewLine &
      "                    DtEcheance," & System.Environment.NewLine &
      "                    DtReglement," & System.Environment.NewLine &
      "                    LibelleObjet," & System.Environment.NewLine &
      "                    Observations," & System.Environment.NewLine &
      "                    DtTransCompta," & System.Environment.NewLine &
      "                    ModeTransCompta," & System.Environment.NewLine &
      "                    UserTransCompta)" & System.Environment.NewLine &
      "            VALUES" & System.Environment.NewLine &
      "                   (@CdOrganisme," & System.Environment.NewLine &
      "                    @Annee," & System.Environment.NewLine &
      "                    @NumDemande," & System.Environment.NewLine &
      "                    @DtCreation," & System.Environment.NewLine &
      "                    @DtCompta," & System.Environment.NewLine &
      "                    @TypeFacture," & System.Environment.NewLine &
      "                    @DtEcheance," & System.Environment.NewLine &
      "                    @DtReglement," & System.Environment.NewLine &
      "                    @LibelleObjet," & System.Environment.NewLine &
      "                    @Observations," & System.Environment.NewLine &
      "                    @DtTransCompta," & System.Environment.NewLine &
      "                    @ModeTransCompta," & System.Environment.NewLine &
      "                    @UserTransCompta)" & System.Environment.NewLine &
      "            SET @IdDemFact = SCOPE_IDENTITY();" & System.Environment.NewLine &
      "            END" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='U')" & System.Environment.NewLine &
      "            UPDATE dbo.FAC_DEMANDE_FACTURATION" & System.Environment.NewLine &
      "            SET CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
      "                Annee=@Annee," & System.Environment.NewLine &
      "                NumDemande=@NumDemande," & System.Environment.NewLine &
      "                DtCreation=@DtCreation," & System.Environment.NewLine &
      "                DtCompta=@DtCompta," & System.Environment.NewLine &
      "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
      "                DtEcheance=@DtEcheance," & System.Environment.NewLine &
      "                DtReglement=@DtReglement," & System.Environment.NewLine &
      "                LibelleObjet=@LibelleObjet," & System.Environment.NewLine &
      "                Observations=@Observations," & System.Environment.NewLine &
      "                DtTransCompta=@DtTransCompta," & System.Environment.NewLine &
      "                ModeTransCompta=@ModeTransCompta," & System.Environment.NewLine &
      "                UserTransCompta=@UserTransCompta" & System.Environment.NewLine &
      "            WHERE IdDemFact=@IdDemFact;" & System.Environment.NewLine & System.Environment.NewLine &
      "     IF (@MODE='D')" & System.Environment.NewLine &
      "            DELETE FROM dbo.FAC_DEMANDE_FACTURATION" & System.Environment.NewLine &
      "            WHERE IdDemFact = @IdDemFact;" & System.Environment.NewLine & System.Environment.NewLine &
      "END")
    End Sub

  End Class

End Namespace
