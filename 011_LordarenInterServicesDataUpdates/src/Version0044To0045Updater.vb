' Moves the InterServices database schema from version 44 to 45 by putting SQL Server statements
' in the base updater's queue. The constructor gives the base a data worker, a checker and the
' version pair. FillSqlCommands then fills the queue with a FAC_BILAN_CVO table, its unique index
' and foreign keys, an insert/update/delete procedure, three filtered views and reader procedures
' over them. The table holds four column groups (Bovin, Ovin, Caprin, Mixte), each with Ube, HT,
' TVA, TTC and a piece count. Each row links to a facture, a bordereau or a CdBordereauATM. The
' statements are enqueued so that every object exists before a later statement names it, and the
' last step replaces the procedure that lists factures with ResteAPayer of 0 and no
' CdBordereauATM.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0044To0045Updater
  Inherits BaseSqlServerUpdater

  ''' <summary>
  ''' Hands the base a new worker from InterServicesDataWorker.NewInstance, a new checker and the
  ''' version numbers 44 and 45, matching the class name; the class is NotInheritable, so these
  ''' values cannot be changed by a subclass.
  ''' </summary>
  Public Sub New()
    MyBase.New(InterServicesDataWorker.NewInstance(),
               New InterServicesDataChecker(),
               44, 45)
  End Sub

  ''' <summary>
  ''' Only enqueues statements; the base decides when they run. The table comes first because the
  ''' index, the foreign keys and the SCHEMABINDING views all name it, and each view is created
  ''' before the procedure that selects from it.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()

    ' IdBilanCvo is an identity starting at 1 and rising by 1. The three link columns are
    ' nullable, and nothing here requires at least one of them to be set. Every amount and count
    ' is NOT NULL, so any insert must supply all of them. decimal(8, 2) holds at most 999999.99
    ' and decimal(10, 2) at most 99999999.99; a larger value makes the insert or update fail with
    ' an arithmetic overflow.
    EnqueueWithInfo("CREATE TABLE [dbo].[FAC_BILAN_CVO] (" & Environment.NewLine &
                    "  [IdBilanCvo] int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                    "  [CdFacture] int NULL," & Environment.NewLine &
                    "  [CdBordereau] int NULL," & Environment.NewLine &
                    "  [CdBordereauATM] int NULL," & Environment.NewLine &
                    "  [BovinUbe] decimal(8, 2) NOT NULL," & Environment.NewLine &
                    "  [BovinHT] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [BovinTVA] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [BovinTTC] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [BovinNbPieces] int NOT NULL," & Environment.NewLine &
                    "  [OvinUbe] decimal(8, 2) NOT NULL," & Environment.NewLine &
                    "  [OvinHT] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [OvinTVA] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [OvinTTC] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [OvinNbPieces] int NOT NULL," & Environment.NewLine &
                    "  [CaprinUbe] decimal(8, 2) NOT NULL," & Environment.NewLine &
                    "  [CaprinHT] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [CaprinTVA] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [CaprinTTC] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [CaprinNbPieces] int NOT NULL," & Environment.NewLine &
                    "  [MixteUbe] decimal(8, 2) NOT NULL," & Environment.NewLine &
                    "  [MixteHT] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [MixteTVA] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [MixteTTC] decimal(10, 2) NOT NULL," & Environment.NewLine &
                    "  [MixteNbPieces] int NOT NULL," & Environment.NewLine &
                    "  CONSTRAINT [FAC_BILAN_CVO_pk] PRIMARY KEY CLUSTERED ([IdBilanCvo])" & Environment.NewLine &
                    ")" & Environment.NewLine &
                    "ON [PRIMARY]")

    ' SQL Server treats NULLs as equal in a unique index. A second row with CdFacture 5 and both
    ' bordereau columns NULL therefore conflicts with an existing (5, NULL, NULL) row. A row (5,
    ' 7, NULL) is still allowed next to it.
    EnqueueCreateUniqueIndex("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_uq", "[CdFacture], [CdBordereau], [CdBordereauATM]", "PRIMARY")
    ' With NO ACTION, deleting or re-keying a facture, bordereau or ATM bordereau fails while a
    ' bilan row still points to it. A NULL link column is not checked, so rows with unset links
    ' are always accepted.
    EnqueueCreateForeignKey("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_fk1", "CdFacture", "dbo.FAC_FACTURE", "IdFacture", "NO ACTION", "NO ACTION")
    EnqueueCreateForeignKey("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_fk2", "CdBordereau", "dbo.FAC_BORDEREAU", "IdBordereau", "NO ACTION", "NO ACTION")
    EnqueueCreateForeignKey("dbo.FAC_BILAN_CVO", "FAC_BILAN_CVO_fk3", "CdBordereauATM", "dbo.FAC_BORDEREAU_ATM", "IdBordereauATM", "NO ACTION", "NO ACTION")

    ' One procedure serves three modes chosen by @MODE: 'I' inserts and returns the new key
    ' through @IdBilanCvo via SCOPE_IDENTITY, 'U' overwrites every column of the row with that
    ' key, and 'D' deletes it. Any other mode matches none of the IF blocks and does nothing. No
    ' parameter has a default, so callers must pass all of them even to delete. On 'U' or 'D',
    ' @IdBilanCvo is read as an input despite being OUTPUT.
    EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_BILAN_CVO" & Environment.NewLine &
                    "       @MODE char(1)," & Environment.NewLine &
                    "       @IdBilanCvo int OUTPUT," & Environment.NewLine &
                    "       @CdFacture int," & Environment.NewLine &
                    "       @CdBordereau int," & Environment.NewLine &
                    "       @CdBordereauATM int," & Environment.NewLine &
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
                    "            END" & Environment.NewLine &
                    Environment.NewLine &
                    "     IF (@MODE='U')" & Environment.NewLine &
                    "            UPDATE dbo.FAC_BILAN_CVO" & Environment.NewLine &
                    "            SET CdFacture=@CdFacture," & Environment.NewLine &
                    "                CdBordereau=@CdBordereau," & Environment.NewLine &
                    "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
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
                    "            WHERE IdBilanCvo=@IdBilanCvo;" & Environment.NewLine &
                    Environment.NewLine &
                    "     IF (@MODE='D')" & Environment.NewLine &
                    "            DELETE FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                    "            WHERE IdBilanCvo = @IdBilanCvo;" & Environment.NewLine &
                    Environment.NewLine &
                    "END")

    ' SCHEMABINDING requires the two-part name dbo.FAC_BILAN_CVO and blocks dropping the table, or
    ' altering the columns listed, while the view exists. The view keeps only rows with CdFacture
    ' set and exposes that link alone. A row that also has CdBordereau set appears in the
    ' bordereau view as well.
    EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_Facture" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT IdBilanCvo," & Environment.NewLine &
                    "         CdFacture," & Environment.NewLine &
                    "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                    "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                    "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                    "         MixteUbe, MixteHT, MixteTVA, MixteTTC, MixteNbPieces" & Environment.NewLine &
                    "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                    "  WHERE CdFacture IS NOT NULL;")
    ' Same column list as the facture view, restricted to rows with CdBordereau set.
    EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_Bordereau" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT IdBilanCvo," & Environment.NewLine &
                    "         CdBordereau," & Environment.NewLine &
                    "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                    "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                    "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                    "         MixteUbe, MixteHT, MixteTVA, MixteTTC, MixteNbPieces" & Environment.NewLine &
                    "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                    "  WHERE CdBordereau IS NOT NULL;")
    ' Same again for rows with CdBordereauATM set.
    EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_BordereauATM" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT IdBilanCvo," & Environment.NewLine &
                    "         CdBordereauATM," & Environment.NewLine &
                    "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                    "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                    "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                    "         MixteUbe, MixteHT, MixteTVA, MixteTTC, MixteNbPieces" & Environment.NewLine &
                    "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                    "  WHERE CdBordereauATM IS NOT NULL;")

    ' Returns zero or one row, since IdBilanCvo is the primary key.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_BILAN_CVO" & Environment.NewLine &
                    "       @IdBilanCvo int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT *" & Environment.NewLine &
                    "     FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                    "     WHERE IdBilanCvo=@IdBilanCvo" & Environment.NewLine &
                    "END")
    ' May return several rows for one facture, because uniqueness covers the whole triple: (5,
    ' NULL, NULL) and (5, 7, NULL) both match @CdFacture 5.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_V_FAC_BILAN_CVO_Facture" & Environment.NewLine &
                    "       @CdFacture int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT *" & Environment.NewLine &
                    "     FROM dbo.V_FAC_BILAN_CVO_Facture" & Environment.NewLine &
                    "     WHERE CdFacture=@CdFacture" & Environment.NewLine &
                    "END")
    ' Same lookup by bordereau through its view; a NULL argument matches nothing, because = NULL
    ' is never true.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_V_FAC_BILAN_CVO_Bordereau" & Environment.NewLine &
                    "       @CdBordereau int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT *" & Environment.NewLine &
                    "     FROM dbo.V_FAC_BILAN_CVO_Bordereau" & Environment.NewLine &
                    "     WHERE CdBordereau=@CdBordereau" & Environment.NewLine &
                    "END")
    ' Same lookup by CdBordereauATM through its view.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_V_FAC_BILAN_CVO_BordereauATM" & Environment.NewLine &
                    "       @CdBordereauATM int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT *" & Environment.NewLine &
                    "     FROM dbo.V_FAC_BILAN_CVO_BordereauATM" & Environment.NewLine &
                    "     WHERE CdBordereauATM=@CdBordereauATM" & Environment.NewLine &
                    "END")

    ' Drops the procedure spelled sp_getcol_FAC_FACTURE_DisponilbeATM. The one created next uses a
    ' different name, so callers of the dropped name will no longer find it.
    EnqueueDropProcedure("[dbo].[sp_getcol_FAC_FACTURE_DisponilbeATM]", True)
    ' The inner query joins each facture to its articles, tarifs and references. It keeps factures
    ' with at least one reference whose TypeSpecial matches the LIKE pattern, a NumTitre,
    ' ResteAPayer 0, no CdBordereauATM and Annule 0. GROUP BY collapses duplicates: a facture with
    ' three matching articles yields three joined rows but one IdFacture. The outer join then
    ' returns the full FAC_FACTURE rows for the given organisme and AnneeTitre, ordered by
    ' NumTitre. Because matching uses LIKE, '%' accepts any non-null TypeSpecial.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_DisponibleATM" & Environment.NewLine &
                    "       @CdOrganisme char(5)," & Environment.NewLine &
                    "       @AnneeTitre char(2)," & Environment.NewLine &
                    "       @TypeSpecial varchar(6)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    Environment.NewLine &
                    "     SELECT fa.*" & Environment.NewLine &
                    "     FROM (SELECT f.IdFacture" & Environment.NewLine &
                    "           FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                    "           INNER JOIN ((dbo.FAC_ARTICLE a" & Environment.NewLine &
                    "           INNER JOIN dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                    "           ON a.CdTarifArticle = t.IdTarifArticle)" & Environment.NewLine &
                    "           INNER JOIN dbo.FAC_REFERENCE_ARTICLES r" & Environment.NewLine &
                    "           ON (t.CdReference = r.IdReference) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdCategorie = r.CdCategorie))" & Environment.NewLine &
                    "           ON f.IdFacture = a.CdFacture" & Environment.NewLine &
                    "           WHERE ((r.TypeSpecial LIKE @TypeSpecial) AND (f.NumTitre IS NOT NULL) AND (f.ResteAPayer=0) AND (f.CdBordereauATM IS NULL) AND (f.Annule=0))" & Environment.NewLine &
                    "           GROUP BY f.IdFacture) AS FactDispo" & Environment.NewLine &
                    "     INNER JOIN dbo.FAC_FACTURE fa" & Environment.NewLine &
                    "     ON FactDispo.IdFacture = fa.IdFacture" & Environment.NewLine &
                    "     WHERE ((fa.AnneeTitre=@AnneeTitre) AND (fa.CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                    "     ORDER BY fa.NumTitre;" & Environment.NewLine &
                    Environment.NewLine &
                    "END")
  End Sub

End Class
End Namespace
