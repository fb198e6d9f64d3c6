' Upgrades the InterServices SQL Server schema between the two versions passed to the base
' constructor by queuing DDL statements through inherited Enqueue helpers. FillSqlCommands drops
' one table, changes quantity columns to decimal(9, 3), makes the tariff reference of
' FAC_TYPE_COTIS_ARTICLES nullable, and rewrites the stored procedures that read or write those
' columns so their parameter types match the new columns. An index and two schema-bound views
' would block the column changes, so they are dropped before the ALTER COLUMN statements and
' recreated after them. The queue order therefore carries meaning: dependents go down first and
' come back in dependency order.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Supplies only the list of statements for this step; the data worker, checker and version
    ''' numbers go to BaseSqlServerUpdater, which holds the rest of the behaviour.
    ''' </summary>
    Friend NotInheritable Class Version0055To0056Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' The literals 55 and 56 match the class name and are the only place these version
            ' numbers appear, so they must change together with the name if the class is copied
            ' for another step.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 55, 56)
        End Sub

        ''' <summary>
        ''' Builds the whole statement list for this upgrade step; nothing runs here, and each later
        ''' entry relies on the effect of earlier ones, so entries must not be reordered.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The dropped table is not referenced by any later statement in this list, so its
            ' position at the head of the queue is not tied to the other steps.
            EnqueueDropTable("dbo.ListeTK", True)

            'Modification de la proc stockée sp_get_FAC_TYPE_COTISATION
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_get_FAC_TYPE_COTISATION" & Environment.NewLine &
                                   "       @CdCampagne char(2)," & Environment.NewLine &
                                   "       @Espece char(2)," & Environment.NewLine &
                                   "       @CdOrganisme char(5)," & Environment.NewLine &
                                   "       @DepartementSelection varchar(2)," & Environment.NewLine &
                                   "       @SousTypeCotisation varchar(4)" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   "     SELECT *" & Environment.NewLine &
                                   "     FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                                   "     WHERE CdCampagne=@CdCampagne" & Environment.NewLine &
                                   "       AND Espece=@Espece" & Environment.NewLine &
                                   "       AND CdOrganisme=@CdOrganisme" & Environment.NewLine &
                                   "       AND DepartementSelection like @DepartementSelection" & Environment.NewLine &
                                   "       AND SousTypeCotisation=@SousTypeCotisation" & Environment.NewLine & Environment.NewLine &
                               "END")

            ' SQL Server refuses ALTER COLUMN on a column that an index covers, so
            ' FAC_TYPE_COTIS_ARTICLES_idx2 must go before the type change on the next line.
            EnqueueDropIndex("dbo.FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_idx2", True)
            ' Making CdTarifArticle NULL-able lets a cotisation article exist without a tariff;
            ' the updated Action_FAC_TYPE_COTIS_ARTICLES below passes @CdTarifArticle straight
            ' through, so a NULL argument is now stored instead of rejected.
            Enqueue("ALTER TABLE dbo.FAC_TYPE_COTIS_ARTICLES ALTER COLUMN CdTarifArticle int NULL;")
            ' Recreates the same index name on the PRIMARY filegroup once the column change is
            ' done, so code or plans that rely on the index by name keep finding it.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_idx2", "CdTarifArticle", "PRIMARY")

            ' QuantiteFixe becomes a nullable decimal(9, 3), holding up to 999999.999 with three
            ' fractional digits, and this matches the @QuantiteFixe parameter declared in the
            ' procedure rewritten just after.
            Enqueue("ALTER TABLE dbo.FAC_TYPE_COTIS_ARTICLES ALTER COLUMN QuantiteFixe decimal(9, 3) NULL;")

            'Modification de la procédure stockée Action_FAC_TYPE_COTIS_ARTICLES
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                                   "       @MODE char(1)," & Environment.NewLine &
                                   "       @IdTypeCotisationArticle int OUTPUT," & Environment.NewLine &
                                   "       @CdTypeCotisation int," & Environment.NewLine &
                                   "       @ModeDecompte varchar(4)," & Environment.NewLine &
                                   "       @CdTarifArticle int," & Environment.NewLine &
                                   "       @QuantiteFixe decimal(9, 3)" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   "     IF (@MODE='I')" & Environment.NewLine &
                                   "            BEGIN" & Environment.NewLine &
                                   "            INSERT INTO dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                                   "                   (CdTypeCotisation," & Environment.NewLine &
                                   "                    ModeDecompte," & Environment.NewLine &
                                   "                    CdTarifArticle," & Environment.NewLine &
                                   "                    QuantiteFixe)" & Environment.NewLine &
                                   "            VALUES" & Environment.NewLine &
                                   "                   (@CdTypeCotisation," & Environment.NewLine &
                                   "                    @ModeDecompte," & Environment.NewLine &
                                   "                    @CdTarifArticle," & Environment.NewLine &
                                   "                    @QuantiteFixe);" & Environment.NewLine &
                                   "            SET @IdTypeCotisationArticle = SCOPE_IDENTITY();" & Environment.NewLine &
                                   "            END" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF (@MODE='U')" & Environment.NewLine &
                                   "            UPDATE dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                                   "            SET CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                                   "                ModeDecompte=@ModeDecompte," & Environment.NewLine &
                                   "                CdTarifArticle=@CdTarifArticle," & Environment.NewLine &
                                   "                QuantiteFixe=@QuantiteFixe" & Environment.NewLine &
                                   "            WHERE IdTypeCotisationArticle=@IdTypeCotisationArticle;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF (@MODE='D')" & Environment.NewLine &
                                   "            DELETE FROM dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                                   "            WHERE IdTypeCotisationArticle = @IdTypeCotisationArticle;" & Environment.NewLine &
                                   Environment.NewLine &
                               "END")

            ' NOT NULL is restated because ALTER COLUMN resets nullability to whatever the
            ' statement says; if any existing row holds NULL in NbElement the statement fails and
            ' the upgrade stops at this point.
            Enqueue("ALTER TABLE dbo.FAC_CDE_ARTICLE ALTER COLUMN NbElement decimal(9, 3) NOT NULL;")

            'Modification de la procédure stockée Action_FAC_CDE_ARTICLE
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_ARTICLE" & Environment.NewLine &
                                   "       @MODE char(1)," & Environment.NewLine &
                                   "       @IdArticleCommande int OUTPUT," & Environment.NewLine &
                                   "       @CdCommande int," & Environment.NewLine &
                                   "       @NbElement decimal(9,3)," & Environment.NewLine &
                                   "       @CdTarifArticle int," & Environment.NewLine &
                                   "       @Observations varchar(255)," & Environment.NewLine &
                                   "       @TauxRemise decimal(5,4)" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   "     IF (@MODE='I')" & Environment.NewLine &
                                   "            BEGIN" & Environment.NewLine &
                                   "            INSERT INTO dbo.FAC_CDE_ARTICLE" & Environment.NewLine &
                                   "                   (CdCommande," & Environment.NewLine &
                                   "                    NbElement," & Environment.NewLine &
                                   "                    CdTarifArticle," & Environment.NewLine &
                                   "                    Observations," & Environment.NewLine &
                                   "                    TauxRemise)" & Environment.NewLine &
                                   "            VALUES" & Environment.NewLine &
                                   "                   (@CdCommande," & Environment.NewLine &
                                   "                    @NbElement," & Environment.NewLine &
                                   "                    @CdTarifArticle," & Environment.NewLine &
                                   "                    @Observations," & Environment.NewLine &
                                   "                    @TauxRemise);" & Environment.NewLine &
                                   "            SET @IdArticleCommande = SCOPE_IDENTITY();" & Environment.NewLine &
                                   "            END" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF (@MODE='U')" & Environment.NewLine &
                                   "            UPDATE dbo.FAC_CDE_ARTICLE" & Environment.NewLine &
                                   "            SET CdCommande=@CdCommande," & Environment.NewLine &
                                   "                NbElement=@NbElement," & Environment.NewLine &
                                   "                CdTarifArticle=@CdTarifArticle," & Environment.NewLine &
                                   "                Observations=@Observations," & Environment.NewLine &
                                   "                TauxRemise=@TauxRemise" & Environment.NewLine &
                                   "            WHERE IdArticleCommande=@IdArticleCommande;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF (@MODE='D')" & Environment.NewLine &
                                   "            DELETE FROM dbo.FAC_CDE_ARTICLE" & Environment.NewLine &
                                   "            WHERE IdArticleCommande = @IdArticleCommande;" & Environment.NewLine &
                                   Environment.NewLine &
                               "END")

            'Modification de V_FAC_ARTICLE_TOTAL (à supprimer pour pouvoir modifier nbElement)
            EnqueueDropView("dbo.V_FAC_ARTICLE_TOTAL", False)

            'Modification de V_FAC_ARTICLE (à supprimer pour pouvoir modifier nbElement)
            EnqueueDropView("dbo.V_FAC_ARTICLE", False)

            ' Runs only after both views are gone, since the recreated views are WITH
            ' SCHEMABINDING and SQL Server blocks altering a column a schema-bound view reads; any
            ' later change to this column will need the same drop, alter and recreate sequence.
            Enqueue("ALTER TABLE dbo.FAC_ARTICLE ALTER COLUMN NbElement decimal(9, 3) NOT NULL;")

            'Modification de la procédure stockée Action_FAC_ARTICLE
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_ARTICLE" & Environment.NewLine &
                                   "       @MODE char(1)," & Environment.NewLine &
                                   "       @IdArticle int OUTPUT," & Environment.NewLine &
                                   "       @CdFacture int," & Environment.NewLine &
                                   "       @NbElement decimal(9,3)," & Environment.NewLine &
                                   "       @CdTarifArticle int," & Environment.NewLine &
                                   "       @Observations varchar(255)," & Environment.NewLine &
                                   "       @TauxRemise decimal(5,4)" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   "     IF (@MODE='I')" & Environment.NewLine &
                                   "            BEGIN" & Environment.NewLine &
                                   "            INSERT INTO dbo.FAC_ARTICLE" & Environment.NewLine &
                                   "                   (CdFacture," & Environment.NewLine &
                                   "                    NbElement," & Environment.NewLine &
                                   "                    CdTarifArticle," & Environment.NewLine &
                                   "                    Observations," & Environment.NewLine &
                                   "                    TauxRemise)" & Environment.NewLine &
                                   "            VALUES" & Environment.NewLine &
                                   "                   (@CdFacture," & Environment.NewLine &
                                   "                    @NbElement," & Environment.NewLine &
                                   "                    @CdTarifArticle," & Environment.NewLine &
                                   "                    @Observations," & Environment.NewLine &
                                   "                    @TauxRemise);" & Environment.NewLine &
                                   "            SET @IdArticle = SCOPE_IDENTITY();" & Environment.NewLine &
                                   "            END" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF (@MODE='U')" & Environment.NewLine &
                                   "            UPDATE dbo.FAC_ARTICLE" & Environment.NewLine &
                                   "            SET CdFacture=@CdFacture," & Environment.NewLine &
                                   "                NbElement=@NbElement," & Environment.NewLine &
                                   "                CdTarifArticle=@CdTarifArticle," & Environment.NewLine &
                                   "                Observations=@Observations," & Environment.NewLine &
                                   "                TauxRemise=@TauxRemise" & Environment.NewLine &
                                   "            WHERE IdArticle=@IdArticle;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF (@MODE='D')" & Environment.NewLine &
                                   "            DELETE FROM dbo.FAC_ARTICLE" & Environment.NewLine &
                                   "            WHERE IdArticle = @IdArticle;" & Environment.NewLine &
                                   Environment.NewLine &
                               "END")

            ' Each row prices one invoice article against its tariff; for example NbElement 2.5,
            ' MontantUnitHT 10, TauxTVA 0.2 and TauxRemise 0.1 give BrutHT 25, BrutTVA 5, BrutTTC
            ' 30, RemiseHT 2.5, RemiseTVA 0.5, RemiseTTC 3, TotalHT 22.5, TotalTVA 4.5 and
            ' TotalTTC 27. The inner query computes the four base amounts as decimal(11,5), so a
            ' product above 999999.99999 raises an overflow, and the outer query only adds or
            ' subtracts them. The INNER JOIN drops articles whose CdTarifArticle has no matching
            ' FAC_TARIF_ARTICLE row. It must be created before V_FAC_ARTICLE_TOTAL, which is
            ' schema-bound to it.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_ARTICLE" & Environment.NewLine &
                     "WITH SCHEMABINDING" & Environment.NewLine &
                     "AS" & Environment.NewLine &
                     "  SELECT r.CdFacture," & Environment.NewLine &
                     "         r.IdArticle," & Environment.NewLine &
                     "         r.NbElement," & Environment.NewLine &
                     "         r.Libelle," & Environment.NewLine &
                     "         r.MontantUnitHT," & Environment.NewLine &
                     "         r.TauxTVA," & Environment.NewLine &
                     "         r.BrutHT," & Environment.NewLine &
                     "         r.BrutTVA," & Environment.NewLine &
                     "         (r.BrutHT+r.BrutTVA) AS BrutTTC," & Environment.NewLine &
                     "         r.Observations," & Environment.NewLine &
                     "         r.TauxRemise," & Environment.NewLine &
                     "         r.RemiseHT," & Environment.NewLine &
                     "         r.RemiseTVA," & Environment.NewLine &
                     "         (r.RemiseHT+r.RemiseTVA) AS RemiseTTC," & Environment.NewLine &
                     "         r.BrutHT-r.RemiseHT AS TotalHT," & Environment.NewLine &
                     "         r.BrutTVA-r.RemiseTVA AS TotalTVA," & Environment.NewLine &
                     "         ((r.BrutHT+r.BrutTVA) - (r.RemiseHT+R.RemiseTVA)) AS TotalTTC" & Environment.NewLine &
                     "  FROM (SELECT a.CdFacture," & Environment.NewLine &
                     "               a.IdArticle," & Environment.NewLine &
                     "               a.NbElement," & Environment.NewLine &
                     "               t.Libelle," & Environment.NewLine &
                     "               t.MontantUnitHT," & Environment.NewLine &
                     "               t.TauxTVA," & Environment.NewLine &
                     "               CONVERT(decimal(11,5),(a.NbElement*t.MontantUnitHT)) AS BrutHT," & Environment.NewLine &
                     "               CONVERT(decimal(11,5),((a.NbElement*t.MontantUnitHT)*t.TauxTVA)) AS BrutTVA," & Environment.NewLine &
                     "               a.Observations," & Environment.NewLine &
                     "               a.TauxRemise," & Environment.NewLine &
                     "               CONVERT(decimal(11,5),((a.NbElement*t.MontantUnitHT)*a.TauxRemise)) AS RemiseHT," & Environment.NewLine &
                     "               CONVERT(decimal(11,5),(((a.NbElement*t.MontantUnitHT)*t.TauxTVA)*a.TauxRemise)) AS RemiseTVA" & Environment.NewLine &
                     "         FROM dbo.FAC_ARTICLE a" & Environment.NewLine &
                     "         INNER JOIN dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                     "         ON a.CdTarifArticle = t.IdTarifArticle) r;")

            ' Aggregates V_FAC_ARTICLE per invoice, so it has to be created second and, being
            ' schema-bound, dropped first as done above. Each sum is converted to decimal(9,3), so
            ' the five-decimal line amounts are rounded to three decimals only after summing, and
            ' an invoice total above 999999.999 makes the query fail with an overflow. Invoices
            ' with no priced articles produce no row here rather than a row of zeros.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_ARTICLE_TOTAL" & Environment.NewLine &
                     "WITH SCHEMABINDING" & Environment.NewLine &
                     "AS" & Environment.NewLine &
                     "  SELECT CdFacture," & Environment.NewLine &
                     "         Count(IdArticle) AS NbArticles," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(BrutHT)) AS FactureBrutHT," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(BrutTVA)) AS FactureBrutTVA," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(BrutTTC)) AS FactureBrutTTC," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(RemiseHT)) AS FactureRemiseHT," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(RemiseTVA)) AS FactureRemiseTVA," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(RemiseTTC)) AS FactureRemiseTTC," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(TotalHT)) AS FactureTotalHT," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(TotalTVA)) AS FactureTotalTVA," & Environment.NewLine &
                     "         CONVERT(decimal(9,3),Sum(TotalTTC)) AS FactureTotalTTC" & Environment.NewLine &
                     "  FROM dbo.V_FAC_ARTICLE" & Environment.NewLine &
                     "  GROUP BY CdFacture;")
        End Sub
    End Class
End Namespace
