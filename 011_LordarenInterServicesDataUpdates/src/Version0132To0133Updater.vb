' Adds an external code column to octave.PRODUCT and dbo.FAC_REFERENCE_ARTICLES and carries it
' through the procedures that write or read those tables. It also rewrites the tariff refresh
' procedure to link tariffs to products through that code. FillSqlCommands calls the three helpers
' in a fixed order. Both columns must be added before sp_Refresh_TARIF_IdentifiantTechnique is
' altered, because that procedure joins on both, and SQL Server rejects a procedure naming a
' missing column of an existing table. The final DELETE from octave.SUIVI_MAJ is passed after all
' schema changes.
Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0132To0133Updater
  Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

  Public Sub New()
    ' Same worker and checker as the other updaters, with the version pair 132 to 133.
    MyBase.New(InterServicesDataWorker.NewInstance,
               New InterServicesDataChecker,
               132, 133)
  End Sub

  Protected Overrides Sub FillSqlCommands()
    ' Maj_PRODUCT and Maj_FAC_REFERENCE_ARTICLES each touch only their own table and procedures,
    ' so their relative order is free. Maj_ProcedureSynchro must come after both.
    Maj_PRODUCT()
    Maj_FAC_REFERENCE_ARTICLES()
    Maj_ProcedureSynchro()

    ' Removes every SUIVI_MAJ row whose TableName is 'PRODUCT' and leaves rows for other tables
    ' untouched.
    Me.Enqueue("DELETE FROM octave.SUIVI_MAJ WHERE TableName='PRODUCT';")

  End Sub

  ''' <summary>
  ''' The column is created before the index that covers it and before the two procedures that read
  ''' or write PrdCodeExterne, since both would fail to compile against a table without it.
  ''' </summary>
  Private Sub Maj_PRODUCT()
    Dim Sql As String

    Me.EnqueueCreateColumn("octave",
                           "PRODUCT",
                           "PrdCodeExterne",
                           "varchar(100)",
                           False)

    ' 'PRIMARY' is SQL Server's default filegroup name. The index on PrdCodeExterne serves lookups
    ' by that code in sp_get_PRODUCT_CodeExterne and in the tariff refresh join.
    Me.EnqueueCreateIndex("octave.PRODUCT",
                          "PRODUCT_idx3",
                          "PrdCodeExterne",
                          "PRIMARY")

    ' Upsert keyed on PrdId: when no row has @prdid, it inserts every listed column, otherwise it
    ' overwrites every column of that row, including PrdCreId and PrdCrDt. For example, a first
    ' call with id 'P1' inserts a row, and a second call with 'P1' and another price updates
    ' PrdPrice along with all other columns. @prdcodeexterne_ is last and has no default, so every
    ' caller must now pass it or the call fails.
    Sql = "ALTER PROCEDURE octave.sp_Sync_PRODUCT" & Environment.NewLine _
    & "    @prdid varchar(16)," & Environment.NewLine _
    & "  " & vbTab & "@prdname varchar(250)," & Environment.NewLine _
    & "  " & vbTab & "@prdidentifianttechnique_ varchar(15)," & Environment.NewLine _
    & "  " & vbTab & "@prdcodeproduit_ varchar(50)," & Environment.NewLine _
    & "    @prdprice decimal(10,4)," & Environment.NewLine _
    & "    @prdinactif_ int," & Environment.NewLine _
    & "  " & vbTab & "@prddesignationcourte_ varchar(30)," & Environment.NewLine _
    & "  " & vbTab & "@prddescriptif_ varchar(1000)," & Environment.NewLine _
    & "  " & vbTab & "@prddatedebutvalidite_ datetime," & Environment.NewLine _
    & "  " & vbTab & "@prddatefinvalidite_ datetime," & Environment.NewLine _
    & "    @prddatelimite_ datetime," & Environment.NewLine _
    & "    @prdcodetvaid_ varchar(16)," & Environment.NewLine _
    & "  " & vbTab & "@CodeTvaLibelle varchar(250)," & Environment.NewLine _
    & "  " & vbTab & "@prdchamptva_ int," & Environment.NewLine _
    & "  " & vbTab & "@prdchamptvaexonere_ int," & Environment.NewLine _
    & "    @prdtypologieid_ varchar(16)," & Environment.NewLine _
    & "    @TypologieLibelle varchar(250)," & Environment.NewLine _
    & "    @prdstatut_ varchar(16)," & Environment.NewLine _
    & "    @StatutLibelle varchar(250)," & Environment.NewLine _
    & "    @prdsynchrobus_ int," & Environment.NewLine _
    & "    @prdcreid varchar(16)," & Environment.NewLine _
    & "  " & vbTab & "@prdmodid varchar(16)," & Environment.NewLine _
    & "    @prdcrdt datetime," & Environment.NewLine _
    & "  " & vbTab & "@prdupd datetime," & Environment.NewLine _
    & "  " & vbTab & "@prdtheme_ varchar(16)," & Environment.NewLine _
    & "  " & vbTab & "@ThemeLibelle varchar(250)," & Environment.NewLine _
    & "  " & vbTab & "@prdsoustheme_ varchar(16)," & Environment.NewLine _
    & "  " & vbTab & "@SousThemeLibelle varchar(250)," & Environment.NewLine _
    & "    @prdcodeexterne_ varchar(100)" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & Environment.NewLine _
    & vbTab & "IF ((SELECT COUNT(*) FROM octave.PRODUCT WHERE PrdId=@prdid) = 0)" & Environment.NewLine _
    & "    " & vbTab & "INSERT INTO octave.PRODUCT" & Environment.NewLine _
    & "    " & vbTab & "(PrdId," & Environment.NewLine _
    & "         PrdName," & Environment.NewLine _
    & "         PrdIdentifiantTechnique," & Environment.NewLine _
    & "         PrdCodeProduit," & Environment.NewLine _
    & "         PrdPrice," & Environment.NewLine _
    & "         PrdInactif," & Environment.NewLine _
    & "         PrdDesignationCourte," & Environment.NewLine _
    & "         PrdDescriptif," & Environment.NewLine _
    & "         PrdDateDebutValidite," & Environment.NewLine _
    & "         PrdDateFinValidite," & Environment.NewLine _
    & "         PrdDateLimite," & Environment.NewLine _
    & "         PrdCodeTvaId," & Environment.NewLine _
    & "         CodeTvaLibelle," & Environment.NewLine _
    & "         PrdChampTva," & Environment.NewLine _
    & "         PrdChampTvaExonere," & Environment.NewLine _
    & "         PrdTypologieId," & Environment.NewLine _
    & "         TypologieLibelle," & Environment.NewLine _
    & "         PrdStatut," & Environment.NewLine _
    & "         StatutLibelle," & Environment.NewLine _
    & "         PrdSynchroBus," & Environment.NewLine _
    & "         PrdCreId," & Environment.NewLine _
    & "         PrdModId," & Environment.NewLine _
    & "         PrdCrDt," & Environment.NewLine _
    & "         PrdUpD," & Environment.NewLine _
    & "         PrdTheme," & Environment.NewLine _
    & "         ThemeLibelle," & Environment.NewLine _
    & "         PrdSousTheme," & Environment.NewLine _
    & "         SousThemeLibelle," & Environment.NewLine _
    & "         PrdCodeExterne)" & Environment.NewLine _
    & "    " & vbTab & "VALUES" & Environment.NewLine _
    & "    " & vbTab & "(@prdid," & Environment.NewLine _
    & "         @prdname," & Environment.NewLine _
    & "         @prdidentifianttechnique_," & Environment.NewLine _
    & "         @prdcodeproduit_," & Environment.NewLine _
    & "         @prdprice," & Environment.NewLine _
    & "         @prdinactif_," & Environment.NewLine _
    & "         @prddesignationcourte_," & Environment.NewLine _
    & "         @prddescriptif_," & Environment.NewLine _
    & "         @prddatedebutvalidite_," & Environment.NewLine _
    & "         @prddatefinvalidite_," & Environment.NewLine _
    & "         @prddatelimite_," & Environment.NewLine _
    & "         @prdcodetvaid_," & Environment.NewLine _
    & "         @CodeTvaLibelle," & Environment.NewLine _
    & "         @prdchamptva_," & Environment.NewLine _
    & "         @prdchamptvaexonere_," & Environment.NewLine _
    & "         @prdtypologieid_," & Environment.NewLine _
    & "         @TypologieLibelle," & Environment.NewLine _
    & "         @prdstatut_," & Environment.NewLine _
    & "         @StatutLibelle," & Environment.NewLine _
    & "         @prdsynchrobus_," & Environment.NewLine _
    & "         @prdcreid," & Environment.NewLine _
    & "         @prdmodid," & Environment.NewLine _
    & "         @prdcrdt," & Environment.NewLine _
    & "         @prdupd," & Environment.NewLine _
    & "         @prdtheme_," & Environment.NewLine _
    & "         @ThemeLibelle," & Environment.NewLine _
    & "         @prdsoustheme_," & Environment.NewLine _
    & "         @SousThemeLibelle," & Environment.NewLine _
    & "         @prdcodeexterne_)" & Environment.NewLine _
    & "    ELSE" & Environment.NewLine _
    & "    " & vbTab & "UPDATE octave.PRODUCT" & Environment.NewLine _
    & "    " & vbTab & "SET PrdName=@prdname," & Environment.NewLine _
    & "    " & vbTab & "    PrdIdentifiantTechnique=@prdidentifianttechnique_," & Environment.NewLine _
    & "    " & vbTab & "    PrdCodeProduit=@prdcodeproduit_," & Environment.NewLine _
    & "            PrdPrice=@prdprice," & Environment.NewLine _
    & "            PrdInactif=@prdinactif_," & Environment.NewLine _
    & "            PrdDesignationCourte=@prddesignationcourte_," & Environment.NewLine _
    & "            PrdDescriptif=@prddescriptif_," & Environment.NewLine _
    & "            PrdDateDebutValidite=@prddatedebutvalidite_," & Environment.NewLine _
    & "            PrdDateFinValidite=@prddatefinvalidite_," & Environment.NewLine _
    & "            PrdDateLimite=@prddatelimite_," & Environment.NewLine _
    & "            PrdCodeTvaId=@prdcodetvaid_," & Environment.NewLine _
    & "            CodeTvaLibelle=@CodeTvaLibelle," & Environment.NewLine _
    & "            PrdChampTva=@prdchamptva_," & Environment.NewLine _
    & "            PrdChampTvaExonere=@prdchamptvaexonere_," & Environment.NewLine _
    & "            PrdTypologieId=@prdtypologieid_," & Environment.NewLine _
    & "            TypologieLibelle=@TypologieLibelle," & Environment.NewLine _
    & "            PrdStatut=@prdstatut_," & Environment.NewLine _
    & "    " & vbTab & "    StatutLibelle=@StatutLibelle," & Environment.NewLine _
    & "    " & vbTab & "    PrdSynchroBus=@prdsynchrobus_," & Environment.NewLine _
    & "    " & vbTab & "    PrdCreId=@prdcreid," & Environment.NewLine _
    & "            PrdModId=@prdmodid," & Environment.NewLine _
    & "            PrdCrDt=@prdcrdt," & Environment.NewLine _
    & "            PrdUpD=@prdupd," & Environment.NewLine _
    & "            PrdTheme=@prdtheme_," & Environment.NewLine _
    & "            ThemeLibelle=@ThemeLibelle," & Environment.NewLine _
    & "            PrdSousTheme=@prdsoustheme_," & Environment.NewLine _
    & "            SousThemeLibelle=@SousThemeLibelle," & Environment.NewLine _
    & "            PrdCodeExterne=@prdcodeexterne_" & Environment.NewLine _
    & "        WHERE PrdId=@prdid;" & Environment.NewLine _
    & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

    ' Returns every product carrying the given code, or an empty result when none match. A NULL
    ' argument matches nothing because = NULL is never true.
    Sql = "CREATE PROCEDURE octave.sp_get_PRODUCT_CodeExterne" & Environment.NewLine _
    & "       @PrdCodeExterne varchar(100)" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     SELECT * FROM octave.PRODUCT" & Environment.NewLine _
    & "     WHERE PrdCodeExterne=@PrdCodeExterne;" & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

  End Sub

  ''' <summary>
  ''' Follows the same sequence as Maj_PRODUCT: column first, then index, then the procedures that
  ''' use the column.
  ''' </summary>
  Private Sub Maj_FAC_REFERENCE_ARTICLES()
    Dim Sql As String

    Me.EnqueueCreateColumn("dbo",
                           "FAC_REFERENCE_ARTICLES",
                           "CodeExterne",
                           "varchar(100)",
                           False)

    ' This index backs the CodeExterne filter in the existence count and the join to PRODUCT in
    ' the tariff refresh.
    Me.EnqueueCreateIndex("dbo.FAC_REFERENCE_ARTICLES",
                          "FAC_REFERENCE_ARTICLES_idx2",
                          "CodeExterne",
                          "PRIMARY")

    ' @MODE selects the action: 'I' inserts, 'U' updates and 'D' deletes; any other value does
    ' nothing and raises no error. Rows are identified by IdReference, CdCategorie and
    ' CdOrganisme. The update writes those three back with the values it matched on, so only the
    ' other columns change. A key with no matching row updates or deletes nothing. @CodeExterne
    ' has no default and must be supplied by every caller, even for 'D'.
    Sql = "ALTER PROCEDURE dbo.Action_FAC_REFERENCE_ARTICLES" & Environment.NewLine _
    & "       @MODE char(1)," & Environment.NewLine _
    & "       @IdReference varchar(10)," & Environment.NewLine _
    & "       @CdCategorie varchar(5)," & Environment.NewLine _
    & "       @CdOrganisme char(5)," & Environment.NewLine _
    & "       @LibReference varchar(50)," & Environment.NewLine _
    & "       @RefFournisseur varchar(20)," & Environment.NewLine _
    & "       @TypeSpecial varchar(4)," & Environment.NewLine _
    & "       @EstArticleCotisation bit," & Environment.NewLine _
    & "       @CdOffreService int," & Environment.NewLine _
    & "       @CodeExterne varchar(100)" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     IF (@MODE='I')" & Environment.NewLine _
    & "            BEGIN" & Environment.NewLine _
    & "            INSERT INTO dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
    & "                   (IdReference," & Environment.NewLine _
    & "                    CdCategorie," & Environment.NewLine _
    & "                    CdOrganisme," & Environment.NewLine _
    & "                    LibReference," & Environment.NewLine _
    & "                    RefFournisseur," & Environment.NewLine _
    & "                    TypeSpecial," & Environment.NewLine _
    & "                    EstArticleCotisation," & Environment.NewLine _
    & "                    CdOffreService," & Environment.NewLine _
    & "                    CodeExterne)" & Environment.NewLine _
    & "            VALUES" & Environment.NewLine _
    & "                   (@IdReference," & Environment.NewLine _
    & "                    @CdCategorie," & Environment.NewLine _
    & "                    @CdOrganisme," & Environment.NewLine _
    & "                    @LibReference," & Environment.NewLine _
    & "                    @RefFournisseur," & Environment.NewLine _
    & "                    @TypeSpecial," & Environment.NewLine _
    & "                    @EstArticleCotisation," & Environment.NewLine _
    & "                    @CdOffreService," & Environment.NewLine _
    & "                    @CodeExterne);" & Environment.NewLine _
    & "            END" & Environment.NewLine _
    & Environment.NewLine _
    & "     IF (@MODE='U')" & Environment.NewLine _
    & "            UPDATE dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
    & "            SET IdReference=@IdReference," & Environment.NewLine _
    & "                CdCategorie=@CdCategorie," & Environment.NewLine _
    & "                CdOrganisme=@CdOrganisme," & Environment.NewLine _
    & "                LibReference=@LibReference," & Environment.NewLine _
    & "                RefFournisseur=@RefFournisseur," & Environment.NewLine _
    & "                TypeSpecial=@TypeSpecial," & Environment.NewLine _
    & "                EstArticleCotisation=@EstArticleCotisation," & Environment.NewLine _
    & "                CdOffreService=@CdOffreService," & Environment.NewLine _
    & "                CodeExterne=@CodeExterne" & Environment.NewLine _
    & "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine _
    & Environment.NewLine _
    & "     IF (@MODE='D')" & Environment.NewLine _
    & "            DELETE FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
    & "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine _
    & Environment.NewLine _
    & "END"
    ' CodeExterne is stored as given on insert and update, with no check against other rows; that
    ' check is the separate count procedure below.
    Me.EnqueueWithInfo(Sql)

    ' Counts how many other articles already use @CodeExterne: EXCEPT removes the article named by
    ' the three key parameters, then the outer WHERE keeps rows with that code. For example, if
    ' articles R1 and R2 are both coded 'K', calling with R1's key returns 1, and a key matching
    ' no article returns 2. A result of 0 means no other article uses the code. EXCEPT also merges
    ' fully identical rows into one, and a NULL @CodeExterne always yields 0.
    Sql = "CREATE PROCEDURE dbo.sp_getexists_FAC_REFERENCE_ARTICLES_CodeExterne" & Environment.NewLine _
    & "       @CodeExterne varchar(100)," & Environment.NewLine _
    & "       @CdOrganisme char(5)," & Environment.NewLine _
    & "       @CdCategorie varchar(5)," & Environment.NewLine _
    & "       @IdReference varchar(10)" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     SELECT COUNT(*)" & Environment.NewLine _
    & "     FROM (SELECT * FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
    & "           EXCEPT" & Environment.NewLine _
    & "           SELECT * FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
    & "           WHERE ((CdOrganisme=@CdOrganisme) AND (CdCategorie=@CdCategorie) AND (IdReference=@IdReference))" & Environment.NewLine _
    & "          ) AS r" & Environment.NewLine _
    & vbTab & " WHERE (r.CodeExterne=@CodeExterne)" & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

  End Sub

  ''' <summary>
  ''' ALTER PROCEDURE requires the procedure to exist and replaces its whole body. The body turns
  ''' SET NOCOUNT ON so its two updates send no row-count messages, then turns it off before
  ''' returning.
  ''' </summary>
  Private Sub Maj_ProcedureSynchro()
    Dim Sql As String

    ' Runs two updates for one accounting code. The first clears IdentifiantTechnique on every
    ' tariff whose organisation has that CodeComptabilite, so tariffs that no longer match keep no
    ' old value. The second refills it from PRODUCT.PrdIdentifiantTechnique, but only where the
    ' reference article's CodeExterne equals a product's PrdCodeExterne and DtFinValidite is NULL
    ' or not earlier than @DtDebOctave. A tariff ending the day before @DtDebOctave stays NULL,
    ' while one ending on that day is refilled.
    Sql = "ALTER PROCEDURE dbo.sp_Refresh_TARIF_IdentifiantTechnique" & Environment.NewLine _
    & "    @CdComptabilite CHAR(3)," & Environment.NewLine _
    & "    @DtDebOctave datetime" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & Environment.NewLine _
    & "    /* Desactivation du comptage */" & Environment.NewLine _
    & "    SET NOCOUNT ON;" & Environment.NewLine _
    & Environment.NewLine _
    & vbTab & "/* Effacement du champ pour les éléments liés à la comptabilité en cours */" & Environment.NewLine _
    & vbTab & "UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
    & "    SET IdentifiantTechnique=NULL" & Environment.NewLine _
    & "    FROM dbo.FAC_TARIF_ARTICLE tar" & Environment.NewLine _
    & "    INNER JOIN dbo.REF_ORGANISME org" & Environment.NewLine _
    & "    ON (tar.CdOrganisme=org.IdOrganisme)" & Environment.NewLine _
    & "    WHERE (org.CodeComptabilite=@CdComptabilite);" & Environment.NewLine _
    & Environment.NewLine _
    & vbTab & "/* Execution de la requête de mise à jour */" & Environment.NewLine _
    & vbTab & "UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
    & "    SET IdentifiantTechnique=rq.PrdIdentifiantTechnique" & Environment.NewLine _
    & "    FROM dbo.FAC_TARIF_ARTICLE ta" & Environment.NewLine _
    & "    INNER JOIN (SELECT tar.IdTarifArticle," & Environment.NewLine _
    & "                       tar.CodeExterne," & Environment.NewLine _
    & "                       prd.PrdIdentifiantTechnique" & Environment.NewLine _
    & vbTab & "            FROM (SELECT t.IdTarifArticle," & Environment.NewLine _
    & vbTab & "                         o.CodeComptabilite," & Environment.NewLine _
    & "                             t.DtDebValidite," & Environment.NewLine _
    & "                             t.DtFinValidite," & Environment.NewLine _
    & "                " & vbTab & vbTab & "     r.CodeExterne" & Environment.NewLine _
    & "          " & vbTab & vbTab & vbTab & "  FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine _
    & "                      INNER JOIN dbo.FAC_REFERENCE_ARTICLES r ON ((t.CdOrganisme=r.CdOrganisme) AND (t.CdCategorie=r.CdCategorie) AND (t.CdReference=r.IdReference))" & Environment.NewLine _
    & "          " & vbTab & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON (t.CdOrganisme=o.IdOrganisme)) AS tar" & Environment.NewLine _
    & "          " & vbTab & vbTab & "INNER JOIN octave.PRODUCT prd ON (tar.CodeExterne=prd.PrdCodeExterne)" & Environment.NewLine _
    & "         " & vbTab & vbTab & "WHERE tar.CodeComptabilite=@CdComptabilite AND ((tar.DtFinValidite>=@DtDebOctave) OR (tar.DtFinValidite IS NULL))" & Environment.NewLine _
    & "         " & vbTab & "   ) AS rq" & Environment.NewLine _
    & vbTab & "ON (ta.IdTarifArticle=rq.IdTarifArticle);" & Environment.NewLine _
    & Environment.NewLine _
    & "     /* Activation du comptage */" & Environment.NewLine _
    & "     SET NOCOUNT OFF;" & Environment.NewLine _
    & Environment.NewLine _
    & "END"
    ' If one tariff's CodeExterne matches several PRODUCT rows, UPDATE with FROM keeps the value
    ' from only one of them, and which one is not defined. Tariffs whose reference article has a
    ' NULL CodeExterne never match and stay NULL.
    Me.EnqueueWithInfo(Sql)

  End Sub

End Class
End Namespace
