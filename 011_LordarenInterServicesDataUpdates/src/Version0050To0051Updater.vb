' Migrates the InterServices SQL Server schema by queuing a fixed script of reference-data
' changes, column renames, column additions, a rewritten stored procedure and recreated views.
' FillSqlCommands only enqueues SQL text and executes nothing itself. The constructor hands the
' inherited BaseSqlServerUpdater a worker, a checker and the numbers 50 and 51. The order of the
' queued statements carries the logic: the six views over dbo.FAC_BILAN_CVO are dropped before the
' table's columns are renamed or added, the procedure is altered only once every column it names
' exists, and the views are recreated last against the new column set. The table ends with seven
' groups of five amount columns, Bovin, Ovin, Caprin, ForfaitOC, OvinCaprin, Equin and Volaille,
' and the procedure and every view list them in that same order.
Imports Lordaren.Core

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Friend and NotInheritable keep the updater inside its assembly and closed to subclassing, so
    ''' the script in FillSqlCommands is the whole of this step, and changing it means editing this
    ''' class rather than overriding it.
    ''' </summary>
    Friend NotInheritable Class Version0050To0051Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so whatever builds the updater can create it directly, and every
        ''' dependency is fixed here.
        ''' </summary>
        Public Sub New()
            ' A fresh worker from InterServicesDataWorker.NewInstance and a new
            ' InterServicesDataChecker go to the base with 50 and 51, the pair also named in the
            ' class name. The script below expects the Mixte columns of dbo.FAC_BILAN_CVO to still
            ' exist and the OvinCaprin, Equin and Volaille columns to be absent, because sp_rename
            ' and ALTER TABLE ADD both fail otherwise.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 50, 51)
        End Sub

        ''' <summary>
        ''' Builds the script as a sequence of separate statements in this order: reference data,
        ''' view drops, renames, three new column groups, the procedure and then the views. Each
        ''' group depends on the ones before it, so moving a statement up or down can make SQL
        ''' Server reject it. Examples are a rename blocked by a schema-bound view, a procedure that
        ''' names a column not yet added, or a view that names a column which no longer exists.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Adds the code CVOE under CodeRef RFARTS, with its display label in LibRef and
            ' position 5 in Ordre.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('RFARTS', 'CVOE', 'C.V.O Equine', 5);")
            ' Adds CVOV to the same RFARTS list at Ordre 6, one place after the CVOE row just
            ' inserted.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('RFARTS', 'CVOV', 'C.V.O Volailles', 6);")
            ' Recodes the existing RFARTS entry CVOM to CVOF and relabels it in place instead of
            ' inserting a new row, so it keeps its Ordre and any other columns. The WHERE on both
            ' CodeRef and ValRef limits the change to that one list, and if no CVOM row exists the
            ' statement changes nothing.
            Enqueue("UPDATE dbo.REF_DIVERS SET ValRef='CVOF', LibRef='C.V.O Forfait O/C' WHERE ((CodeRef='RFARTS') AND (ValRef='CVOM'));")

            ' Moves articles that point at the old code onto the new one, so no row in
            ' dbo.FAC_REFERENCE_ARTICLES still carries TypeSpecial CVOM, which dbo.REF_DIVERS no
            ' longer lists. It belongs with the previous UPDATE; without it those articles would
            ' refer to a code that has no reference row. Rerunning it finds nothing to change.
            Enqueue("UPDATE dbo.FAC_REFERENCE_ARTICLES SET TypeSpecial='CVOF' WHERE TypeSpecial='CVOM';")

            ' SQL Server refuses to rename or alter a column that a schema-bound view references,
            ' and the replacement views below are schema-bound. Any view that selects the Mixte
            ' columns would also be left naming columns that no longer exist. For both reasons all
            ' six views are dropped before the sp_rename calls and recreated at the end of this
            ' method.
            EnqueueDropView("dbo.V_FAC_BILAN_CVO_Bordereau", False)
            EnqueueDropView("dbo.V_FAC_BILAN_CVO_BordereauATM", False)
            EnqueueDropView("dbo.V_FAC_BILAN_CVO_BordereauATMDetail", False)
            EnqueueDropView("dbo.V_FAC_BILAN_CVO_ComplementCotisation", False)
            EnqueueDropView("dbo.V_FAC_BILAN_CVO_Facture", False)
            ' TransfertDetteAtm is the last of the six. The set dropped here must match the set
            ' created at the end: otherwise a view is left missing, or a CREATE VIEW fails because
            ' the name already exists.
            EnqueueDropView("dbo.V_FAC_BILAN_CVO_TransfertDetteAtm", False)

            ' sp_rename with the COLUMN type renames in place, keeping each column's type,
            ' nullability and stored values, so existing Mixte amounts carry over unchanged into
            ' the ForfaitOC columns. sp_rename does not rewrite procedure or view text that
            ' mentions the old name, so the procedure and views are rewritten below to use the
            ' ForfaitOC names.
            Enqueue("EXEC sp_rename '[dbo].[FAC_BILAN_CVO].[MixteUbe]', 'ForfaitOCUbe', 'COLUMN'")
            Enqueue("EXEC sp_rename '[dbo].[FAC_BILAN_CVO].[MixteHT]', 'ForfaitOCHT', 'COLUMN'")
            Enqueue("EXEC sp_rename '[dbo].[FAC_BILAN_CVO].[MixteTVA]', 'ForfaitOCTVA', 'COLUMN'")
            Enqueue("EXEC sp_rename '[dbo].[FAC_BILAN_CVO].[MixteTTC]', 'ForfaitOCTTC', 'COLUMN'")
            ' The five renames cover Ube, HT, TVA, TTC and NbPieces, the same five suffixes every
            ' group in this table uses. A group with one of them missing would not match the
            ' procedure's column list below.
            Enqueue("EXEC sp_rename '[dbo].[FAC_BILAN_CVO].[MixteNbPieces]', 'ForfaitOCNbPieces', 'COLUMN'")

            ' SQL Server rejects adding a NOT NULL column with no default to a table that already
            ' holds rows, so each new column is added as NULL, filled, then tightened. With 3
            ' existing rows, for example, the ADD leaves 3 NULLs, the UPDATE sets them to 0, and
            ' the ALTER COLUMN then succeeds. Ube columns are decimal(8,2), at most 999999.99, and
            ' the HT, TVA and TTC columns are decimal(10,2), at most 99999999.99.
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD OvinCaprinUbe decimal(8,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD OvinCaprinHT decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD OvinCaprinTVA decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD OvinCaprinTTC decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD OvinCaprinNbPieces int NULL;")
            ' One UPDATE with no WHERE zeroes all five OvinCaprin columns on every existing row,
            ' so older records read zero for this group rather than unknown. On an empty table it
            ' affects no rows, and the ALTER steps still succeed.
            Enqueue("UPDATE dbo.FAC_BILAN_CVO SET OvinCaprinUbe=0, OvinCaprinHT=0, OvinCaprinTVA=0, OvinCaprinTTC=0, OvinCaprinNbPieces=0;")
            ' Repeats the exact type from the ADD so only nullability changes; if the two types
            ' drifted apart, this statement would also convert the column. It fails on any
            ' remaining NULL, which the UPDATE just before it rules out.
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN OvinCaprinUbe decimal(8,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN OvinCaprinHT decimal(10,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN OvinCaprinTVA decimal(10,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN OvinCaprinTTC decimal(10,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN OvinCaprinNbPieces int NOT NULL;")

            ' Equin follows the same add, zero, tighten sequence as OvinCaprin, with the same type
            ' for each suffix, so the procedure parameters below match column for column.
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD EquinUbe decimal(8,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD EquinHT decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD EquinTVA decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD EquinTTC decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD EquinNbPieces int NULL;")
            ' Must run between this group's ADDs and its ALTERs, since the NOT NULL change fails
            ' on a column that still holds NULLs.
            Enqueue("UPDATE dbo.FAC_BILAN_CVO SET EquinUbe=0, EquinHT=0, EquinTVA=0, EquinTTC=0, EquinNbPieces=0;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN EquinUbe decimal(8,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN EquinHT decimal(10,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN EquinTVA decimal(10,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN EquinTTC decimal(10,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN EquinNbPieces int NOT NULL;")

            ' Volaille is the third and last new group, again added as nullable, filled with zeros
            ' and then made NOT NULL. After it the table has 35 amount columns in seven groups of
            ' five.
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD VolailleUbe decimal(8,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD VolailleHT decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD VolailleTVA decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD VolailleTTC decimal(10,2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ADD VolailleNbPieces int NULL;")
            Enqueue("UPDATE dbo.FAC_BILAN_CVO SET VolailleUbe=0, VolailleHT=0, VolailleTVA=0, VolailleTTC=0, VolailleNbPieces=0;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN VolailleUbe decimal(8,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN VolailleHT decimal(10,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN VolailleTVA decimal(10,2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN VolailleTTC decimal(10,2) NOT NULL;")
            ' After this statement every column named by the procedure and views below exists. SQL
            ' Server checks column names against an existing table when a procedure or view is
            ' created or altered, so they would fail if queued any earlier.
            Enqueue("ALTER TABLE dbo.FAC_BILAN_CVO ALTER COLUMN VolailleNbPieces int NOT NULL;")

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

            ' Each of the six views selects the key, one Cd column and all 35 amounts, keeping
            ' only rows where that Cd is not null. A row with two non-null codes appears in both
            ' matching views, and a row with none appears in no view. SCHEMABINDING requires the
            ' two-part table name and an explicit column list instead of SELECT *. It also blocks
            ' renaming or dropping these columns while the view exists, so a later column change
            ' must drop the views first, as this method does.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_Bordereau" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT IdBilanCvo," & Environment.NewLine &
                            "         CdBordereau," & Environment.NewLine &
                            "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                            "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                            "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                            "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
                            "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
                            "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
                            "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
                            "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                            "  WHERE CdBordereau IS NOT NULL;")
            ' Uses the same column list as the Bordereau view, filtered on CdBordereauATM. The
            ' seven groups appear in the same order as in the table additions and the procedure.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_BordereauATM" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT IdBilanCvo," & Environment.NewLine &
                            "         CdBordereauATM," & Environment.NewLine &
                            "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                            "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                            "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                            "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
                            "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
                            "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
                            "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
                            "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                            "  WHERE CdBordereauATM IS NOT NULL;")
            ' Filters on CdBordereauATMDetail. This CREATE would fail if a view of this name still
            ' existed; the drop at the top of the method prevents that.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_BordereauATMDetail" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT IdBilanCvo," & Environment.NewLine &
                            "         CdBordereauATMDetail," & Environment.NewLine &
                            "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                            "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                            "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                            "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
                            "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
                            "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
                            "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
                            "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                            "  WHERE CdBordereauATMDetail IS NOT NULL;")
            ' Filters on CdComplCotisation, the same column the procedure fills from
            ' @CdComplCotisation.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_ComplementCotisation" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT IdBilanCvo," & Environment.NewLine &
                            "         CdComplCotisation," & Environment.NewLine &
                            "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                            "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                            "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                            "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
                            "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
                            "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
                            "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
                            "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                            "  WHERE CdComplCotisation IS NOT NULL;")
            ' Filters on CdFacture, the first of the six codes in the procedure's INSERT column
            ' list.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_Facture" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT IdBilanCvo," & Environment.NewLine &
                            "         CdFacture," & Environment.NewLine &
                            "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                            "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                            "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                            "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
                            "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
                            "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
                            "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
                            "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                            "  WHERE CdFacture IS NOT NULL;")
            ' Filters on CdTransfertDetteAtm. This is the last statement queued, so every renamed
            ' or added column it names is in place by the time it is reached.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BILAN_CVO_TransfertDetteAtm" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT IdBilanCvo," & Environment.NewLine &
                            "         CdTransfertDetteAtm," & Environment.NewLine &
                            "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
                            "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
                            "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
                            "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
                            "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
                            "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
                            "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
                            "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
                            "  WHERE CdTransfertDetteAtm IS NOT NULL;")
        End Sub

    End Class
End Namespace
