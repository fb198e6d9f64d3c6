' Redefines the SQL Server stored procedure octave.sp_Sync_PRODUCT as one step in a chain of
' versioned schema updates, here tied to versions 127 and 128. The constructor gives the base SQL
' Server updater a data worker, a checker and that version pair. FillSqlCommands overrides the
' base hook and supplies one command through EnqueueWithInfo. The command replaces the procedure
' body with one that normalizes the product code and then inserts or updates a single
' octave.PRODUCT row keyed by PrdId. The class keeps no state of its own beyond what it hands to
' the base constructor.
Namespace Lordaren.InterServices.Data.Updates

  ''' <summary>
  ''' Friend limits use to this assembly, and NotInheritable stops subclassing, so this version step
  ''' cannot be reused with altered commands.
  ''' </summary>
  Friend NotInheritable Class Version0127To0128Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater
    ''' <summary>
    ''' Takes no arguments, so every instance is configured the same way and any caller can create
    ''' one without knowing the worker or checker types.
    ''' </summary>
    Public Sub New()
      ' Each construction gets a worker from InterServicesDataWorker.NewInstance and a fresh
      ' InterServicesDataChecker, together with the fixed pair 127 and 128. Changing either number
      ' changes which schema version this step is associated with.
      MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 127, 128)
    End Sub
    ''' <summary>
    ''' Queues the procedure's full new definition as text rather than patching parts of it. Running
    ''' the update therefore leaves sp_Sync_PRODUCT exactly as written below, whatever its previous
    ''' body was. In the new body, a missing PrdId leads to an INSERT of all twenty-eight values. An
    ''' existing PrdId leads to an UPDATE of every column except PrdId, including the creation
    ''' fields PrdCreId and PrdCrDt, so they take the caller's latest values.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      ' SQL Server requires ALTER PROCEDURE to start its batch, so the whole definition is built
      ' as one string and sent as one command. The Environment.NewLine after the "--" line
      ' matters, because a T-SQL line comment runs to the end of its line; without it the REPLACE
      ' statement would be commented out. REPLACE removes every occurrence of '42_', not only a
      ' leading one. For example, '42_ABC' becomes 'ABC' and 'X42_Y' becomes 'XY'. The COUNT(*)
      ' test is a separate read before the INSERT or UPDATE.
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
                      "  	@SousThemeLibelle varchar(250)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "	-- Suppression du code '42_%' devant le code produit d'Bellemex" & Environment.NewLine &
                      "	SELECT @prdcodeproduit_ = REPLACE(@prdcodeproduit_,'42_','');" & Environment.NewLine &
                      Environment.NewLine &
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
                      "         SousThemeLibelle)" & Environment.NewLine &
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
                      "         @SousThemeLibelle)" & Environment.NewLine &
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
                      "            SousThemeLibelle=@SousThemeLibelle" & Environment.NewLine &
                      "        WHERE PrdId=@prdid;" & Environment.NewLine &
                      Environment.NewLine &
                      "END")
    End Sub

  End Class

End Namespace
