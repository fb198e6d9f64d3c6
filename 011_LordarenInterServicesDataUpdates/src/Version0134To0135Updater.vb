Option Strict On

Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Schema step 134 to 135. It adds analytic-accounting columns to muse.MS_PRD and
    ''' octave.PRODUCT and rewrites their sync procedures. It also adds COCOMP to the MS_PRI key and
    ''' clears sync tracking so products are reimported.
    ''' </summary>
    Friend NotInheritable Class Version0134To0135Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater
        ''' <summary>
        ''' The constructor only hands a fresh data worker, a new checker and the two version
        ''' numbers to BaseSqlServerUpdater, and the class keeps no fields of its own. Every SQL
        ''' command it adds is placed through the inherited Enqueue family of calls made from
        ''' FillSqlCommands, so the queued text lives in the base class and is reached only through
        ''' those calls. The constructor takes no arguments, so each instance is built the same way
        ''' and always describes the same 134 to 135 step.
        ''' </summary>
        Public Sub New()
            ' 134 and 135 are the versions this step upgrades from and to. The step picks up where
            ' the 133 to 134 step ends.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 134, 135)
        End Sub

        ''' <summary>
        ''' Each update creates its columns before altering the procedure that uses them. Tracking
        ''' is reset only after all three updates are queued.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The three Maj_ calls work on separate objects: muse.MS_PRD with its sync procedure,
            ' muse.MS_PRI with its lookup procedure, and octave.PRODUCT with its sync procedure.
            ' None of the SQL one of them queues names another's table or procedure, so no
            ' cross-dependency fixes the order of these three calls. The ordering rules that
            ' matter live inside each method, where a column or key must exist before the
            ' procedure that relies on it. Maj_PRD goes first and queues four commands: three new
            ' columns, then the replaced procedure.
            Maj_PRD()
            ' MS_PRI has its key and lookup reworked here, yet neither DELETE below names it,
            ' because only the PRODUCT and MS_PRD tracking rows are cleared. Rows already stored
            ' in MS_PRI therefore stay as they are and are not reimported as a result of this
            ' step. This call queues three commands in a fixed order: drop the key, create the
            ' wider key, then alter the lookup procedure so that its filter matches the new key.
            Maj_MS_PRI()
            ' Maj_PRODUCT runs last of the three updates. A reimported product whose PrdId is
            ' already in octave.PRODUCT takes the ELSE branch of sp_Sync_PRODUCT. For such rows,
            ' the UPDATE's CompteAnalytique=@compteanalytique assignment writes the new column,
            ' not the INSERT. Unlike the three MS_PRD columns, CompteAnalytique is created without
            ' a quoted 'N/A' argument.
            Maj_PRODUCT()
            ' These tracking rows are deleted last, after every column and procedure exists. As a
            ' result, the next sync reimports all PRODUCT and MS_PRD rows through the new
            ' procedures and fills the new columns. If no tracking row exists, the DELETE affects
            ' zero rows and raises no error.
            Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='PRODUCT';")
            ' Each schema keeps its own tracking table, octave.SUIVI_MAJ and muse.SUIVI_MAJ_MUSE,
            ' and both are filtered on a TableName column. Each DELETE therefore removes only the
            ' rows for one table name and leaves other tables' tracking rows as they were. The two
            ' statements do not depend on each other, so either could come first. Each is a
            ' complete statement ending in a semicolon and is queued on its own.
            Enqueue("DELETE FROM muse.SUIVI_MAJ_MUSE WHERE TableName='MS_PRD';")
        End Sub

        ''' <summary>
        ''' Maj_PRD queues four commands: three column creations on muse.MS_PRD, then the ALTER of
        ''' muse.sp_Sync_MS_PRD. ALTER PROCEDURE replaces the whole body, which is why the full text
        ''' is resent rather than only the new lines, and it fails if the procedure does not already
        ''' exist. SQL Server requires ALTER PROCEDURE to be the first statement in its batch, so
        ''' the procedure travels in its own EnqueueWithInfo string instead of being joined to the
        ''' column commands. Each column passes the quoted SQL literal 'N/A' as its last argument.
        ''' </summary>
        Private Sub Maj_PRD()
            ' The three columns are created before the ALTER PROCEDURE below because its INSERT
            ' names them. An existing table referenced with a missing column makes the ALTER fail.
            ' Their sizes (12, 8, 8) match the @SEANAL, @PRANAL and @DEANAL parameters. A longer
            ' value passed to a varchar parameter is cut silently, so keep column and parameter
            ' sizes together.
            EnqueueCreateColumn("muse", "MS_PRD", "SEANAL", "varchar(12)", False, False, "'N/A'")
            ' PRANAL and DEANAL share the varchar(8) size, while SEANAL above is varchar(12). The
            ' 'N/A' literal is three characters long, so it fits each of the three columns: 3 is
            ' at most 8, and at most 12. All three calls pass the same two False flags, so the
            ' only differences among the new columns are their names and their widths.
            EnqueueCreateColumn("muse", "MS_PRD", "PRANAL", "varchar(8)", False, False, "'N/A'")
            ' DEANAL closes all three lists in the procedure text below: the parameter list, the
            ' INSERT column list and the VALUES list. The INSERT pairs columns with values by
            ' position, and each list has 37 entries in the same order, from CdComptabilite
            ' through DEANAL. To add a column later, create it here first, then append it at the
            ' same position in all three lists. If it sits at another position in the VALUES list,
            ' one parameter lands in the wrong column, or the insert fails on a type mismatch,
            ' since SQL Server does not check names there.
            EnqueueCreateColumn("muse", "MS_PRD", "DEANAL", "varchar(8)", False, False, "'N/A'")
            ' This procedure only inserts and has no update branch, unlike octave.sp_Sync_PRODUCT.
            ' Callers must not call it for a row already present. The new @SEANAL, @PRANAL and
            ' @DEANAL parameters have no defaults, so every caller must supply them.
            EnqueueWithInfo("ALTER PROCEDURE muse.sp_Sync_MS_PRD" & Environment.NewLine &
                            "    @CdComptabilite varchar(3)," & Environment.NewLine &
                            "    @COETAB varchar(5)," & Environment.NewLine &
                            "    @COPROD varchar(15)," & Environment.NewLine &
                            "    @DECOUR varchar(30)," & Environment.NewLine &
                            "    @DELON1 varchar(50)," & Environment.NewLine &
                            "    @DELON2 varchar(50)," & Environment.NewLine &
                            "    @DELON3 varchar(50)," & Environment.NewLine &
                            "    @TYPROD varchar(1)," & Environment.NewLine &
                            "    @FASTAT varchar(4)," & Environment.NewLine &
                            "    @FATARI varchar(4)," & Environment.NewLine &
                            "    @COIMP varchar(2)," & Environment.NewLine &
                            "    @GESTOC varchar(1)," & Environment.NewLine &
                            "    @REMISA varchar(1)," & Environment.NewLine &
                            "    @UNVENT varchar(4)," & Environment.NewLine &
                            "    @DADEVE int," & Environment.NewLine &
                            "    @PUDEVE decimal(12, 3)," & Environment.NewLine &
                            "    @DALIUT int," & Environment.NewLine &
                            "    @TA1MHT decimal(12, 3)," & Environment.NewLine &
                            "    @TA1MTT decimal(12, 3)," & Environment.NewLine &
                            "    @TA1DAD int," & Environment.NewLine &
                            "    @TA2MHT decimal(12, 3)," & Environment.NewLine &
                            "    @TA2MTT decimal(12, 3)," & Environment.NewLine &
                            "    @TA2DAD int," & Environment.NewLine &
                            "    @TA3MHT decimal(12, 3)," & Environment.NewLine &
                            "    @TA3MTT decimal(12, 3)," & Environment.NewLine &
                            "    @TA3DAD int," & Environment.NewLine &
                            "    @NOIMPU int," & Environment.NewLine &
                            "    @EXDEVA int," & Environment.NewLine &
                            "    @EXFIVA int," & Environment.NewLine &
                            "    @IMPLGA int," & Environment.NewLine &
                            "    @COVALG varchar(1)," & Environment.NewLine &
                            "    @PRPECU varchar(1)," & Environment.NewLine &
                            "    @COSETV varchar(2)," & Environment.NewLine &
                            "    @ANCOPM varchar(15)," & Environment.NewLine &
                            "    @SEANAL varchar(12)," & Environment.NewLine &
                            "    @PRANAL varchar(8)," & Environment.NewLine &
                            "    @DEANAL varchar(8)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                            "	INSERT INTO muse.MS_PRD" & Environment.NewLine &
                            "    	(CdComptabilite," & Environment.NewLine &
                            "         COETAB," & Environment.NewLine &
                            "         COPROD," & Environment.NewLine &
                            "         DECOUR," & Environment.NewLine &
                            "         DELON1," & Environment.NewLine &
                            "         DELON2," & Environment.NewLine &
                            "         DELON3," & Environment.NewLine &
                            "         TYPROD," & Environment.NewLine &
                            "         FASTAT," & Environment.NewLine &
                            "         FATARI," & Environment.NewLine &
                            "         COIMP," & Environment.NewLine &
                            "         GESTOC," & Environment.NewLine &
                            "         REMISA," & Environment.NewLine &
                            "         UNVENT," & Environment.NewLine &
                            "         DADEVE," & Environment.NewLine &
                            "         PUDEVE," & Environment.NewLine &
                            "         DALIUT," & Environment.NewLine &
                            "         TA1MHT," & Environment.NewLine &
                            "         TA1MTT," & Environment.NewLine &
                            "         TA1DAD," & Environment.NewLine &
                            "         TA2MHT," & Environment.NewLine &
                            "         TA2MTT," & Environment.NewLine &
                            "         TA2DAD," & Environment.NewLine &
                            "         TA3MHT," & Environment.NewLine &
                            "         TA3MTT," & Environment.NewLine &
                            "         TA3DAD," & Environment.NewLine &
                            "         NOIMPU," & Environment.NewLine &
                            "         EXDEVA," & Environment.NewLine &
                            "         EXFIVA," & Environment.NewLine &
                            "         IMPLGA," & Environment.NewLine &
                            "         COVALG," & Environment.NewLine &
                            "         PRPECU," & Environment.NewLine &
                            "         COSETV," & Environment.NewLine &
                            "         ANCOPM," & Environment.NewLine &
                            "         SEANAL," & Environment.NewLine &
                            "         PRANAL," & Environment.NewLine &
                            "         DEANAL)" & Environment.NewLine &
                            "	VALUES" & Environment.NewLine &
                            "    	(@CdComptabilite," & Environment.NewLine &
                            "         @COETAB," & Environment.NewLine &
                            "         @COPROD," & Environment.NewLine &
                            "         @DECOUR," & Environment.NewLine &
                            "         @DELON1," & Environment.NewLine &
                            "         @DELON2," & Environment.NewLine &
                            "         @DELON3," & Environment.NewLine &
                            "         @TYPROD," & Environment.NewLine &
                            "         @FASTAT," & Environment.NewLine &
                            "         @FATARI," & Environment.NewLine &
                            "         @COIMP," & Environment.NewLine &
                            "         @GESTOC," & Environment.NewLine &
                            "         @REMISA," & Environment.NewLine &
                            "         @UNVENT," & Environment.NewLine &
                            "         @DADEVE," & Environment.NewLine &
                            "         @PUDEVE," & Environment.NewLine &
                            "         @DALIUT," & Environment.NewLine &
                            "         @TA1MHT," & Environment.NewLine &
                            "         @TA1MTT," & Environment.NewLine &
                            "         @TA1DAD," & Environment.NewLine &
                            "         @TA2MHT," & Environment.NewLine &
                            "         @TA2MTT," & Environment.NewLine &
                            "         @TA2DAD," & Environment.NewLine &
                            "         @TA3MHT," & Environment.NewLine &
                            "         @TA3MTT," & Environment.NewLine &
                            "         @TA3DAD," & Environment.NewLine &
                            "         @NOIMPU," & Environment.NewLine &
                            "         @EXDEVA," & Environment.NewLine &
                            "         @EXFIVA," & Environment.NewLine &
                            "         @IMPLGA," & Environment.NewLine &
                            "         @COVALG," & Environment.NewLine &
                            "         @PRPECU," & Environment.NewLine &
                            "         @COSETV," & Environment.NewLine &
                            "         @ANCOPM," & Environment.NewLine &
                            "         @SEANAL," & Environment.NewLine &
                            "         @PRANAL," & Environment.NewLine &
                            "         @DEANAL);" & Environment.NewLine & Environment.NewLine &
                            "END")
        End Sub
        Private Sub Maj_MS_PRI()
            ' The key is dropped and rebuilt with COCOMP added. Rows that share CdComptabilite,
            ' COETAB and COPROD but differ in COCOMP become allowed. Between these two steps the
            ' table has no primary key, so the order of the two calls must not change.
            EnqueueDropPrimaryKey("muse.MS_PRI", "MS_PRI_pk", False)
            ' SQL Server refuses a primary key on a column that allows NULL. All four columns must
            ' therefore be NOT NULL when this runs.
            EnqueueCreatePrimaryKey("muse.MS_PRI", "MS_PRI_pk", "CdComptabilite, COETAB, COPROD, COCOMP", "PRIMARY")
            ' The lookup filters on exactly the four key columns, so it returns at most one row.
            ' Keep it in line with the key above. Callers must now pass @COCOMP, which has no
            ' default.
            EnqueueWithInfo("ALTER PROCEDURE muse.sp_get_MS_PRI_Pk" & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine & "       @COETAB varchar(5)," & Environment.NewLine &
                            "       @COPROD varchar(15)," & Environment.NewLine & "       @COCOMP varchar(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine & "BEGIN" & Environment.NewLine & "     SELECT * FROM muse.MS_PRI" & Environment.NewLine &
                            "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (COPROD=@COPROD) AND (COCOMP=@COCOMP));" &
                            Environment.NewLine & "END")
        End Sub

        Private Sub Maj_PRODUCT()
            ' varchar(250) matches the @compteanalytique parameter of sp_Sync_PRODUCT. The column
            ' must exist before that procedure is altered.
            EnqueueCreateColumn("octave", "PRODUCT", "CompteAnalytique", "varchar(250)", False)
            ' This procedure upserts on PrdId. When no row has that PrdId it inserts; otherwise it
            ' updates that row. The update overwrites every column, including PrdCreId and
            ' PrdCrDt. A NULL passed for any parameter, such as @compteanalytique, replaces the
            ' stored value. The new CompteAnalytique must appear in the parameter list, the insert
            ' column list, the VALUES list and the SET list. The insert lists are matched by
            ' position, so keep their order identical.
            EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_PRODUCT" & Environment.NewLine &
                            "    @prdid varchar(16)," & Environment.NewLine &
                            "  	@prdname varchar(250)," & Environment.NewLine &
                            "  	@prdidentifianttechnique_ varchar(15)," & Environment.NewLine &
                            "  	@prdcodeproduit_ varchar(50)," & Environment.NewLine &
                            "    @prdprice decimal(10,4)," & Environment.NewLine &
                            "    @prdinactif_ int," & Environment.NewLine &
                            "  	@prddesignationcourte_ varchar(30)," & Environment.NewLine &
                            "  	@prddescriptif_ varchar(1000)," & Environment.NewLine &
                            "  	@prddatedebutvalidite_ datetime," & Environment.NewLine &
                            "  	@prddatefinvalidite_ datetime," & Environment.NewLine &
                            "    @prddatelimite_ datetime," & Environment.NewLine &
                            "    @prdcodetvaid_ varchar(16)," & Environment.NewLine &
                            "  	@CodeTvaLibelle varchar(250)," & Environment.NewLine &
                            "  	@prdchamptva_ int," & Environment.NewLine &
                            "  	@prdchamptvaexonere_ int," & Environment.NewLine &
                            "    @prdtypologieid_ varchar(16)," & Environment.NewLine &
                            "    @TypologieLibelle varchar(250)," & Environment.NewLine &
                            "    @prdstatut_ varchar(16)," & Environment.NewLine &
                            "    @StatutLibelle varchar(250)," & Environment.NewLine &
                            "    @prdsynchrobus_ int," & Environment.NewLine &
                            "    @prdcreid varchar(16)," & Environment.NewLine &
                            "  	@prdmodid varchar(16)," & Environment.NewLine &
                            "    @prdcrdt datetime," & Environment.NewLine &
                            "  	@prdupd datetime," & Environment.NewLine &
                            "  	@prdtheme_ varchar(16)," & Environment.NewLine &
                            "  	@ThemeLibelle varchar(250)," & Environment.NewLine &
                            "  	@prdsoustheme_ varchar(16)," & Environment.NewLine &
                            "  	@SousThemeLibelle varchar(250)," & Environment.NewLine &
                            "    @prdcodeexterne_ varchar(100)," & Environment.NewLine &
                            "  	@compteanalytique varchar(250)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "	IF ((SELECT COUNT(*) FROM octave.PRODUCT WHERE PrdId=@prdid) = 0)" & Environment.NewLine &
                            "    	INSERT INTO octave.PRODUCT" & Environment.NewLine &
                            "    	(PrdId," & Environment.NewLine &
                            "         PrdName," & Environment.NewLine &
                            "         PrdIdentifiantTechnique," & Environment.NewLine &
                            "         PrdCodeProduit," & Environment.NewLine &
                            "         PrdPrice," & Environment.NewLine &
                            "         PrdInactif," & Environment.NewLine &
                            "         PrdDesignationCourte," & Environment.NewLine &
                            "         PrdDescriptif," & Environment.NewLine &
                            "         PrdDateDebutValidite," & Environment.NewLine &
                            "         PrdDateFinValidite," & Environment.NewLine &
                            "         PrdDateLimite," & Environment.NewLine &
                            "         PrdCodeTvaId," & Environment.NewLine &
                            "         CodeTvaLibelle," & Environment.NewLine &
                            "         PrdChampTva," & Environment.NewLine &
                            "         PrdChampTvaExonere," & Environment.NewLine &
                            "         PrdTypologieId," & Environment.NewLine &
                            "         TypologieLibelle," & Environment.NewLine &
                            "         PrdStatut," & Environment.NewLine &
                            "         StatutLibelle," & Environment.NewLine &
                            "         PrdSynchroBus," & Environment.NewLine &
                            "         PrdCreId," & Environment.NewLine &
                            "         PrdModId," & Environment.NewLine &
                            "         PrdCrDt," & Environment.NewLine &
                            "         PrdUpD," & Environment.NewLine &
                            "         PrdTheme," & Environment.NewLine &
                            "         ThemeLibelle," & Environment.NewLine &
                            "         PrdSousTheme," & Environment.NewLine &
                            "         SousThemeLibelle," & Environment.NewLine &
                            "         PrdCodeExterne," & Environment.NewLine &
                            "         CompteAnalytique)" & Environment.NewLine &
                            "    	VALUES" & Environment.NewLine &
                            "    	(@prdid," & Environment.NewLine &
                            "         @prdname," & Environment.NewLine &
                            "         @prdidentifianttechnique_," & Environment.NewLine &
                            "         @prdcodeproduit_," & Environment.NewLine &
                            "         @prdprice," & Environment.NewLine &
                            "         @prdinactif_," & Environment.NewLine &
                            "         @prddesignationcourte_," & Environment.NewLine &
                            "         @prddescriptif_," & Environment.NewLine &
                            "         @prddatedebutvalidite_," & Environment.NewLine &
                            "         @prddatefinvalidite_," & Environment.NewLine &
                            "         @prddatelimite_," & Environment.NewLine &
                            "         @prdcodetvaid_," & Environment.NewLine &
                            "         @CodeTvaLibelle," & Environment.NewLine &
                            "         @prdchamptva_," & Environment.NewLine &
                            "         @prdchamptvaexonere_," & Environment.NewLine &
                            "         @prdtypologieid_," & Environment.NewLine &
                            "         @TypologieLibelle," & Environment.NewLine &
                            "         @prdstatut_," & Environment.NewLine &
                            "         @StatutLibelle," & Environment.NewLine &
                            "         @prdsynchrobus_," & Environment.NewLine &
                            "         @prdcreid," & Environment.NewLine &
                            "         @prdmodid," & Environment.NewLine &
                            "         @prdcrdt," & Environment.NewLine &
                            "         @prdupd," & Environment.NewLine &
                            "         @prdtheme_," & Environment.NewLine &
                            "         @ThemeLibelle," & Environment.NewLine &
                            "         @prdsoustheme_," & Environment.NewLine &
                            "         @SousThemeLibelle," & Environment.NewLine &
                            "         @prdcodeexterne_," & Environment.NewLine &
                            "         @compteanalytique)" & Environment.NewLine &
                            "    ELSE" & Environment.NewLine &
                            "    	UPDATE octave.PRODUCT" & Environment.NewLine &
                            "    	SET PrdName=@prdname," & Environment.NewLine &
                            "    	    PrdIdentifiantTechnique=@prdidentifianttechnique_," & Environment.NewLine &
                            "    	    PrdCodeProduit=@prdcodeproduit_," & Environment.NewLine &
                            "            PrdPrice=@prdprice," & Environment.NewLine &
                            "            PrdInactif=@prdinactif_," & Environment.NewLine &
                            "            PrdDesignationCourte=@prddesignationcourte_," & Environment.NewLine &
                            "            PrdDescriptif=@prddescriptif_," & Environment.NewLine &
                            "            PrdDateDebutValidite=@prddatedebutvalidite_," & Environment.NewLine &
                            "            PrdDateFinValidite=@prddatefinvalidite_," & Environment.NewLine &
                            "            PrdDateLimite=@prddatelimite_," & Environment.NewLine &
                            "            PrdCodeTvaId=@prdcodetvaid_," & Environment.NewLine &
                            "            CodeTvaLibelle=@CodeTvaLibelle," & Environment.NewLine &
                            "            PrdChampTva=@prdchamptva_," & Environment.NewLine &
                            "            PrdChampTvaExonere=@prdchamptvaexonere_," & Environment.NewLine &
                            "            PrdTypologieId=@prdtypologieid_," & Environment.NewLine &
                            "            TypologieLibelle=@TypologieLibelle," & Environment.NewLine &
                            "            PrdStatut=@prdstatut_," & Environment.NewLine &
                            "    	    StatutLibelle=@StatutLibelle," & Environment.NewLine &
                            "    	    PrdSynchroBus=@prdsynchrobus_," & Environment.NewLine &
                            "    	    PrdCreId=@prdcreid," & Environment.NewLine &
                            "            PrdModId=@prdmodid," & Environment.NewLine &
                            "            PrdCrDt=@prdcrdt," & Environment.NewLine &
                            "            PrdUpD=@prdupd," & Environment.NewLine &
                            "            PrdTheme=@prdtheme_," & Environment.NewLine &
                            "            ThemeLibelle=@ThemeLibelle," & Environment.NewLine &
                            "            PrdSousTheme=@prdsoustheme_," & Environment.NewLine &
                            "            SousThemeLibelle=@SousThemeLibelle," & Environment.NewLine &
                            "            PrdCodeExterne=@prdcodeexterne_," & Environment.NewLine &
                            "            CompteAnalytique=@compteanalytique" & Environment.NewLine &
                            "        WHERE PrdId=@prdid;" & Environment.NewLine & Environment.NewLine &
                            "END")
        End Sub
    End Class
End Namespace
