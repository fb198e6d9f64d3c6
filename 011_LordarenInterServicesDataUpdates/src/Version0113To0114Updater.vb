Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Upgrade step from schema 113 to 114. It empties octave.PRODUCT, adds four theme columns and
''' makes octave.sp_Sync_PRODUCT write them.
''' </summary>
Friend NotInheritable Class Version0113To0114Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Same base arguments as the neighbouring updaters: a worker from
    ''' InterServicesDataWorker.NewInstance, a new InterServicesDataChecker, and the version pair.
    ''' </summary>
    Public Sub New()

        ' 113 and 114 must match the class name and the neighbouring updaters.
        MyBase.New(Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance(),
                   New InterServicesDataChecker(),
                   113, 114)

    End Sub

    ''' <summary>
    ''' Seven items are queued in this order: the truncate, the removal of the tracking row, the
    ''' four theme columns, then the procedure. Plain Enqueue carries the two data statements,
    ''' EnqueueCreateColumn the columns and EnqueueWithInfo the procedure body, as in the other
    ''' updaters. The SQL Server comment inside the procedure text is kept, because the text is sent
    ''' as one string.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

        ' On doit modifier la table PRODUCT de OCTAVE
        MyBase.Enqueue("TRUNCATE TABLE octave.PRODUCT;")
        ' The table rows and the PRODUCT entry in octave.SUIVI_MAJ are removed together in this
        ' step. Both statements run before the new columns are added, so no existing row has to
        ' receive a value for them. TRUNCATE TABLE fails if a foreign key references
        ' octave.PRODUCT. Rows come back only through later inserts, such as the INSERT branch of
        ' octave.sp_Sync_PRODUCT.
        MyBase.Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='PRODUCT';")

        ' These columns must be created before the ALTER PROCEDURE below. SQL Server checks column
        ' names of an existing table when the procedure is compiled, so reversing the order fails
        ' the step.
        MyBase.EnqueueCreateColumn("octave", "PRODUCT", "PrdTheme", "varchar(16)", True)
        ' The labels are varchar(250), matching @ThemeLibelle and @SousThemeLibelle in the
        ' procedure.
        MyBase.EnqueueCreateColumn("octave", "PRODUCT", "ThemeLibelle", "varchar(250)", True)
        ' PrdSousTheme is varchar(16) like PrdTheme; the procedure parameters use the same sizes.
        MyBase.EnqueueCreateColumn("octave", "PRODUCT", "PrdSousTheme", "varchar(16)", True)
        ' After this column exists, the procedure fills all four theme columns on both branches.
        ' Example: a first call with @prdid 'P1' on the emptied table finds COUNT 0 and inserts
        ' all 28 values. A second call with 'P1' finds COUNT 1 and rewrites every column. Passing
        ' NULL for @SousThemeLibelle in that second call clears the label stored by the first. The
        ' column name must appear as SousThemeLibelle in both the INSERT column list and the
        ' UPDATE SET list.
        MyBase.EnqueueCreateColumn("octave", "PRODUCT", "SousThemeLibelle", "varchar(250)", True)

        ' Upsert keyed on PrdId: when no row holds @prdid it inserts, otherwise it overwrites
        ' every column except PrdId. A NULL @prdid never matches in the COUNT, so it always takes
        ' the INSERT branch. None of the 28 parameters has a default, so every caller must now
        ' also pass @prdtheme_, @ThemeLibelle, @prdsoustheme_ and @SousThemeLibelle.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_PRODUCT" & System.Environment.NewLine &
                               "    @prdid varchar(16)," & System.Environment.NewLine &
                               "  	@prdname varchar(250)," & System.Environment.NewLine &
                               "  	@prdidentifianttechnique_ varchar(15)," & System.Environment.NewLine &
                               "  	@prdcodeproduit_ varchar(50)," & System.Environment.NewLine &
                               "    @prdprice decimal(10,4)," & System.Environment.NewLine &
                               "    @prdinactif_ int," & System.Environment.NewLine &
                               "  	@prddesignationcourte_ varchar(30)," & System.Environment.NewLine &
                               "  	@prddescriptif_ varchar(1000)," & System.Environment.NewLine &
                               "  	@prddatedebutvalidite_ datetime," & System.Environment.NewLine &
                               "  	@prddatefinvalidite_ datetime," & System.Environment.NewLine &
                               "    @prddatelimite_ datetime," & System.Environment.NewLine &
                               "    @prdcodetvaid_ varchar(16)," & System.Environment.NewLine &
                               "  	@CodeTvaLibelle varchar(250)," & System.Environment.NewLine &
                               "  	@prdchamptva_ int," & System.Environment.NewLine &
                               "  	@prdchamptvaexonere_ int," & System.Environment.NewLine &
                               "    @prdtypologieid_ varchar(16)," & System.Environment.NewLine &
                               "    @TypologieLibelle varchar(250)," & System.Environment.NewLine &
                               "    @prdstatut_ varchar(16)," & System.Environment.NewLine &
                               "    @StatutLibelle varchar(250)," & System.Environment.NewLine &
                               "    @prdsynchrobus_ int," & System.Environment.NewLine &
                               "    @prdcreid varchar(16)," & System.Environment.NewLine &
                               "  	@prdmodid varchar(16)," & System.Environment.NewLine &
                               "    @prdcrdt datetime," & System.Environment.NewLine &
                               "  	@prdupd datetime," & System.Environment.NewLine &
                               "  	@prdtheme_ varchar(16)," & System.Environment.NewLine &
                               "  	@ThemeLibelle varchar(250)," & System.Environment.NewLine &
                               "  	@prdsoustheme_ varchar(16)," & System.Environment.NewLine &
                               "  	@SousThemeLibelle varchar(250)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "	IF ((SELECT COUNT(*) FROM octave.PRODUCT WHERE PrdId=@prdid) = 0)" & System.Environment.NewLine &
                               "    	INSERT INTO octave.PRODUCT" & System.Environment.NewLine &
                               "    	(PrdId," & System.Environment.NewLine &
                               "         PrdName," & System.Environment.NewLine &
                               "         PrdIdentifiantTechnique," & System.Environment.NewLine &
                               "         PrdCodeProduit," & System.Environment.NewLine &
                               "         PrdPrice," & System.Environment.NewLine &
                               "         PrdInactif," & System.Environment.NewLine &
                               "         PrdDesignationCourte," & System.Environment.NewLine &
                               "         PrdDescriptif," & System.Environment.NewLine &
                               "         PrdDateDebutValidite," & System.Environment.NewLine &
                               "         PrdDateFinValidite," & System.Environment.NewLine &
                               "         PrdDateLimite," & System.Environment.NewLine &
                               "         PrdCodeTvaId," & System.Environment.NewLine &
                               "         CodeTvaLibelle," & System.Environment.NewLine &
                               "         PrdChampTva," & System.Environment.NewLine &
                               "         PrdChampTvaExonere," & System.Environment.NewLine &
                               "         PrdTypologieId," & System.Environment.NewLine &
                               "         TypologieLibelle," & System.Environment.NewLine &
                               "         PrdStatut," & System.Environment.NewLine &
                               "         StatutLibelle," & System.Environment.NewLine &
                               "         PrdSynchroBus," & System.Environment.NewLine &
                               "         PrdCreId," & System.Environment.NewLine &
                               "         PrdModId," & System.Environment.NewLine &
                               "         PrdCrDt," & System.Environment.NewLine &
                               "         PrdUpD," & System.Environment.NewLine &
                               "         PrdTheme," & System.Environment.NewLine &
                               "         ThemeLibelle," & System.Environment.NewLine &
                               "         PrdSousTheme," & System.Environment.NewLine &
                               "         SousThemeLibelle)" & System.Environment.NewLine &
                               "    	VALUES" & System.Environment.NewLine &
                               "    	(@prdid," & System.Environment.NewLine &
                               "         @prdname," & System.Environment.NewLine &
                               "         @prdidentifianttechnique_," & System.Environment.NewLine &
                               "         @prdcodeproduit_," & System.Environment.NewLine &
                               "         @prdprice," & System.Environment.NewLine &
                               "         @prdinactif_," & System.Environment.NewLine &
                               "         @prddesignationcourte_," & System.Environment.NewLine &
                               "         @prddescriptif_," & System.Environment.NewLine &
                               "         @prddatedebutvalidite_," & System.Environment.NewLine &
                               "         @prddatefinvalidite_," & System.Environment.NewLine &
                               "         @prddatelimite_," & System.Environment.NewLine &
                               "         @prdcodetvaid_," & System.Environment.NewLine &
                               "         @CodeTvaLibelle," & System.Environment.NewLine &
                               "         @prdchamptva_," & System.Environment.NewLine &
                               "         @prdchamptvaexonere_," & System.Environment.NewLine &
                               "         @prdtypologieid_," & System.Environment.NewLine &
                               "         @TypologieLibelle," & System.Environment.NewLine &
                               "         @prdstatut_," & System.Environment.NewLine &
                               "         @StatutLibelle," & System.Environment.NewLine &
                               "         @prdsynchrobus_," & System.Environment.NewLine &
                               "         @prdcreid," & System.Environment.NewLine &
                               "         @prdmodid," & System.Environment.NewLine &
                               "         @prdcrdt," & System.Environment.NewLine &
                               "         @prdupd," & System.Environment.NewLine &
                               "         @prdtheme_," & System.Environment.NewLine &
                               "         @ThemeLibelle," & System.Environment.NewLine &
                               "         @prdsoustheme_," & System.Environment.NewLine &
                               "         @SousThemeLibelle)" & System.Environment.NewLine &
                               "    ELSE" & System.Environment.NewLine &
                               "    	UPDATE octave.PRODUCT" & System.Environment.NewLine &
                               "    	SET PrdName=@prdname," & System.Environment.NewLine &
                               "    	    PrdIdentifiantTechnique=@prdidentifianttechnique_," & System.Environment.NewLine &
                               "    	    PrdCodeProduit=@prdcodeproduit_," & System.Environment.NewLine &
                               "            PrdPrice=@prdprice," & System.Environment.NewLine &
                               "            PrdInactif=@prdinactif_," & System.Environment.NewLine &
                               "            PrdDesignationCourte=@prddesignationcourte_," & System.Environment.NewLine &
                               "            PrdDescriptif=@prddescriptif_," & System.Environment.NewLine &
                               "            PrdDateDebutValidite=@prddatedebutvalidite_," & System.Environment.NewLine &
                               "            PrdDateFinValidite=@prddatefinvalidite_," & System.Environment.NewLine &
                               "            PrdDateLimite=@prddatelimite_," & System.Environment.NewLine &
                               "            PrdCodeTvaId=@prdcodetvaid_," & System.Environment.NewLine &
                               "            CodeTvaLibelle=@CodeTvaLibelle," & System.Environment.NewLine &
                               "            PrdChampTva=@prdchamptva_," & System.Environment.NewLine &
                               "            PrdChampTvaExonere=@prdchamptvaexonere_," & System.Environment.NewLine &
                               "            PrdTypologieId=@prdtypologieid_," & System.Environment.NewLine &
                               "            TypologieLibelle=@TypologieLibelle," & System.Environment.NewLine &
                               "            PrdStatut=@prdstatut_," & System.Environment.NewLine &
                               "    	    StatutLibelle=@StatutLibelle," & System.Environment.NewLine &
                               "    	    PrdSynchroBus=@prdsynchrobus_," & System.Environment.NewLine &
                               "    	    PrdCreId=@prdcreid," & System.Environment.NewLine &
                               "            PrdModId=@prdmodid," & System.Environment.NewLine &
                               "            PrdCrDt=@prdcrdt," & System.Environment.NewLine &
                               "            PrdUpD=@prdupd," & System.Environment.NewLine &
                               "            PrdTheme=@prdtheme_," & System.Environment.NewLine &
                               "            ThemeLibelle=@ThemeLibelle," & System.Environment.NewLine &
                               "            PrdSousTheme=@prdsoustheme_," & System.Environment.NewLine &
                               "            SousThemeLibelle=@SousThemeLibelle" & System.Environment.NewLine &
                               "        WHERE PrdId=@prdid;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

    End Sub

End Class
End Namespace
