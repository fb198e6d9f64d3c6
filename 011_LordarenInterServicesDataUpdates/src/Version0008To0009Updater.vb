Imports GallaTor.Data.SqlServer


Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' This step takes the billing database schema from version 8 to 9. It moves cotisation details
    ''' from FAC_FACTURE into FAC_COMPL_COTISATION and adds contribution types with their article
    ''' lines and per-line discount rates. It then rebuilds the invoice views and procedures, adds
    ''' reference values and corrects existing rows.
    ''' </summary>
    Friend NotInheritable Class Version0008To0009Updater
        Inherits BaseSqlServerUpdater



        ''' <summary>
        ''' 8 and 9 are the schema versions this step starts from and reaches.
        ''' </summary>
        Public Sub New()
            ' Nothing runs against the database here. The base class receives a worker from
            ' InterServicesDataWorker.NewInstance, a new InterServicesDataChecker and the two
            ' version numbers, and the statements are queued later, by FillSqlCommands. If 8 or 9
            ' changed, this step would claim a different starting or target schema while the
            ' commands below still assume the version 8 layout. That layout includes FAC_FACTURE
            ' still holding NbBovins, and procedures such as Action_FAC_FACTURE already existing
            ' so that ALTER PROCEDURE can run.
            MyBase.New(InterServicesDataWorker.NewInstance,
                       New InterServicesDataChecker,
                       8,
                       9)
        End Sub


        ''' <summary>
        ''' The order is fixed. Views are dropped before the tables change because they read columns
        ''' that are retyped or dropped. They are recreated afterwards because the new definitions
        ''' use TauxRemise and CdComplCotisation. Procedures follow the views because
        ''' sp_liste_cotisation reads V_FAC_FACTURE_COTISATION. MajDivers comes last because its
        ''' corrections target FAC_COMPL_COTISATION rows produced by the migration and columns
        ''' already retyped.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The seven drops must come before any ALTER or DROP COLUMN in ModificationTables. In
            ' the definitions that CreationVues builds, V_FAC_ARTICLE reads FAC_ARTICLE.NbElement
            ' and FAC_TARIF_ARTICLE.MontantUnitHT and TauxTVA. V_FAC_PAIEMENT_TOTAL and
            ' V_FAC_BORDEREAU read FAC_PAIEMENT.MontantPaye. While schema-bound views over those
            ' columns are still in place, the first ALTER COLUMN on them is refused.
            SuppressionVues()
            ' Between this call and the next, none of the seven invoice views exists, so the table
            ' work runs on bare tables. This call must come before CreationVues because the new
            ' views need objects created here. V_FAC_ARTICLE selects FAC_ARTICLE.TauxRemise,
            ' V_FAC_FACTURE selects FAC_FACTURE.CdComplCotisation, and V_FAC_FACTURE_COTISATION
            ' joins FAC_COMPL_COTISATION. A schema-bound view cannot be created over a missing
            ' table or column.
            ModificationTables()
            ' The views come back before the procedures and before the data corrections. Creating
            ' them needs no REF_DIVERS rows, because the inner joins on REF_DIVERS only filter
            ' results when a view is queried. The FAORIG row added in MajDivers can therefore
            ' arrive afterwards without making any CREATE VIEW fail.
            CreationVues()
            ' ALTER PROCEDURE needs the procedure to exist already, and CREATE PROCEDURE needs it
            ' to be absent. This step therefore expects the version 8 set: the altered Action_ and
            ' sp_ procedures present, and Action_FAC_COMPL_COTISATION and the FAC_TYPE_COTISATION
            ' procedures missing. Action_FAC_FACTURE and Action_FAC_ARTICLE name CdComplCotisation
            ' and TauxRemise, and those columns exist only once ModificationTables has run.
            ModificationProcedures()
            ' Every statement in MajDivers uses literal ids and codes and reads no value computed
            ' earlier in this step. It therefore changes the same rows in any database where those
            ' ids and codes exist, and leaves other databases untouched.
            MajDivers()
        End Sub


        ''' <summary>
        ''' Reference values and one-off corrections. They run last because the corrections target
        ''' FAC_COMPL_COTISATION rows created by the migration and columns that are already retyped.
        ''' </summary>
        Private Sub MajDivers()
            ' V_FAC_FACTURE inner-joins REF_DIVERS on this CodeRef, so an invoice whose
            ' OrigineCreation is 'T' is missing from that view, and from every view built on it,
            ' until this row exists. Each (CodeRef, ValRef) pair must stay single, since a
            ' duplicate would return every matching invoice twice. These inserts have no existence
            ' check.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FAORIG','T','Auto. suite cotisation');")
            ' These are two-character codes, the width of FAC_TYPE_COTISATION.Espece.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COTESP','BO','Bovins');")
            ' FAC_TYPE_COTISATION has no foreign key on Espece, so nothing enforces the COTESP
            ' rows, and a contribution type may hold any two-character species code.
            ' sp_getcol_FAC_TYPE_COTISATION_CampagneEspece matches Espece by plain equality, so a
            ' type whose code is absent from this list is still returned when that code is asked
            ' for.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COTESP','OC','Ovins / Caprins');")
            ' 'LB' appears again under COMODE below. That is harmless because each REF_DIVERS join
            ' in the views first filters on a single CodeRef, so a ValRef shared by two lists
            ' never doubles a row there. FAC_TYPE_COTISATION.ModeSelection is varchar(4) NOT NULL,
            ' so each contribution type needs some non-NULL code of up to four characters.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSELE','LB','Nb bovins sur livre au 31/12/N-1');")
            ' '67', '68' and 'AL' all fit the varchar(2) width of DepartementSelection.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('DEPART','67','DalteRio');")
            ' No view or procedure built in this step reads the DEPART rows, and
            ' FAC_TYPE_COTISATION.DepartementSelection has no foreign key to REF_DIVERS. Leaving
            ' one of these three inserts out would therefore make no statement of this step fail.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('DEPART','68','Haut-Rhin');")
            ' DepartementSelection is NOT NULL, so Action_FAC_TYPE_COTISATION fails on 'I' or 'U'
            ' when @DepartementSelection is NULL. A longer value passed to that varchar(2)
            ' parameter is cut to its first two characters before it reaches the table.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('DEPART','AL','Quarelia');")
            ' Every COMODE code here is at most four characters, the width of
            ' FAC_TYPE_COTIS_ARTICLES.ModeDecompte.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LB','Nb bovins sur livre au 31/12/N-1');")
            ' ModeDecompte is NOT NULL but has no foreign key, so the COMODE rows list the codes
            ' without enforcing them. Action_FAC_TYPE_COTIS_ARTICLES accepts any string of up to
            ' four characters for @ModeDecompte. Each LB code in this list starts with the same
            ' two letters as the plain 'LB' code above.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LBCL','Nb bovins sur livre au 31/12/N-1 (uniquement CL)');")
            ' The labels of LBCL and LBHC restrict the same count, one to CL and the other to
            ' outside CL. FAC_COMPL_COTISATION keeps a SectCL value on each row, but no constraint
            ' ties that column to either code.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LBHC','Nb bovins sur livre au 31/12/N-1 (uniquement Hors CL)');")
            ' The LBRE label refers to the electronic-notification discount. FAC_TYPE_COTISATION
            ' carries AvecRemiseNotifElectronique and TauxMinRemiseNotifElectronique for it.
            ' FAC_COMPL_COTISATION has its own AvecRemiseNotifElectronique flag, which the
            ' migration sets to 0 on every copied row.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LBRE','Nb bovins sur livre au 31/12/N-1 (si remise notif. électronique)');")
            ' The FIXE code and the nullable FAC_TYPE_COTIS_ARTICLES.QuantiteFixe are not tied by
            ' any constraint. An article line may carry FIXE with QuantiteFixe NULL, or a quantity
            ' under another mode. QuantiteFixe is decimal(8,2) and holds up to 999999.99.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIXE','Quantité fixe');")
            ' FAC_COMPL_COTISATION has AvecRemise and a nullable QuantiteRemise. After the
            ' migration, every copied row has AvecRemise 0 and QuantiteRemise NULL, because the
            ' copy fills neither column. Nothing in the schema makes a REMI line require either
            ' value.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','REMI','Remise exceptionnelle');")
            ' LBAS, LBGD, LBFD and LBCS split the herd count into four parts, and
            ' FAC_COMPL_COTISATION has an AvecPart flag for each of them. That table also has a
            ' fifth flag, AvecPartEDE, whose part gets a fixed-count code below but no herd-count
            ' code here.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LBAS','Nb bovins sur livre au 31/12/N-1 (Part ASDA)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LBGD','Nb bovins sur livre au 31/12/N-1 (Part GDS)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LBFD','Nb bovins sur livre au 31/12/N-1 (Part FDSEA)');")
            ' Each LB part code is exactly four characters, the varchar(4) limit of ModeDecompte.
            ' A longer code in this family would not fit without widening that column and the
            ' @ModeDecompte parameter.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','LBCS','Nb bovins sur livre au 31/12/N-1 (Part Caisse Solidarité)');")
            ' The FI codes repeat the part split with a fixed number instead of the herd count,
            ' and they add FIED for the part that has no LB code. The five FI part codes match the
            ' five AvecPart flags of FAC_COMPL_COTISATION one to one.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIAS','Nb fixe (Part ASDA)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIGD','Nb fixe (Part GDS)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIFD','Nb fixe (Part FDSEA)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIED','Nb fixe (Part EDE)');")
            ' This is the last of the fifteen COMODE codes, counting 'LB'. REF_DIVERS is read in
            ' this step's views only through per-CodeRef filters, so the order of these inserts
            ' has no effect on any query here.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FICS','Nb fixe (Part Caisse Solidarité)');")

            ' This runs after MontantPaye has become decimal(8,2), so only two decimals of this
            ' value are stored.
            Enqueue("UPDATE dbo.FAC_PAIEMENT SET MontantPaye='43.9649' WHERE CdFacture=20893")

            ' These corrections are keyed on year, tiers and organisme. FAC_COMPL_COTISATION has
            ' no unique constraint on those columns, so each UPDATE changes every matching row,
            ' and changes nothing, without error, if the migration produced none.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET Categorie='CPLV' WHERE CdAnnee='05' AND NumTiers='67506032' AND CdOrganisme='EDE67';")
            ' In each group below, one article gets a combined NbElement, a second article row is
            ' deleted, and the complement row gets the same NbBovins so the article and complement
            ' counts agree.
            Enqueue("UPDATE dbo.FAC_ARTICLE SET NbElement=236, Observations='Ferme Exemple Réunie' WHERE IdArticle=5892;")
            ' The invoice that held article 8903 loses that line in V_FAC_ARTICLE_TOTAL:
            ' NbArticles drops by one and its amounts leave the totals. If it was that invoice's
            ' only article, V_FAC_FACTURE_BILAN moves the invoice to a no-article branch. There it
            ' gets zero totals, or a negative ResteAPayer when it has payments. An id that no
            ' longer exists makes the DELETE remove nothing, without error.
            Enqueue("DELETE dbo.FAC_ARTICLE WHERE IdArticle=8903;")

            ' For year '06', this tiers gets the count of article 5893 under both EDE67 and GDS67.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NbBovins=236 WHERE CdAnnee='06' AND NumTiers='67119042' AND CdOrganisme='EDE67';")
            ' NbElement is decimal(8,2) by now, so 236 is stored as 236.00. V_FAC_ARTICLE derives
            ' BrutHT as 236 times the tarif's MontantUnitHT. With a unit price of 1.5000 that is
            ' 354.00000, and with TauxRemise 0 the line's TotalHT is the same 354.00000.
            Enqueue("UPDATE dbo.FAC_ARTICLE SET NbElement=236, Observations='Ferme Exemple Réunie' WHERE IdArticle=5893;")
            ' The invoice total after this pair equals the earlier sum of both lines only if the
            ' kept article's tarif has the same unit price as the removed one's. V_FAC_ARTICLE
            ' prices each line through its own CdTarifArticle.
            Enqueue("DELETE dbo.FAC_ARTICLE WHERE IdArticle=8904;")

            ' NbBovins is smallint, so 236 fits. The match uses only CdAnnee, NumTiers and
            ' CdOrganisme; CpTiers and TypeTiers play no part. Complement rows with the same
            ' NumTiers under another CpTiers or TypeTiers therefore change as well.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NbBovins=236 WHERE CdAnnee='06' AND NumTiers='67119042' AND CdOrganisme='GDS67';")

            ' Example: 99 goes both on article 16940 and on the year '07' EDE67 complement row,
            ' and article 16941 is removed.
            Enqueue("UPDATE dbo.FAC_ARTICLE SET NbElement=99, Observations='Cheptel 67049015 et 67214013' WHERE IdArticle=16940;")
            ' Each statement here is keyed on its own id or tiers, and none reads what another
            ' writes. Swapping the article UPDATE, the DELETE and the complement UPDATE within a
            ' group gives the same end state.
            Enqueue("DELETE dbo.FAC_ARTICLE WHERE IdArticle=16941;")
            ' In each of the three year '07' groups, the complement row's NumTiers is the first
            ' cheptel number written in the kept article's Observations. Its NbBovins equals the
            ' article's new NbElement. 99 fits both smallint and decimal(8,2).
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NbBovins=99 WHERE CdAnnee='07' AND NumTiers='67049015' AND CdOrganisme='EDE67';")

            ' Observations is overwritten, not appended to, so any earlier note on article 15811
            ' is replaced. In every group the kept article has the lower id, here 15811 against
            ' 16948.
            Enqueue("UPDATE dbo.FAC_ARTICLE SET NbElement=112, Observations='Cheptel 67207018 et 67157002' WHERE IdArticle=15811;")
            ' After this delete, the combined count of 112 is carried by article 15811 alone.
            ' V_FAC_ARTICLE prices it as 112 times its tarif's unit price; at 2.0000 per unit that
            ' gives a BrutHT of 224.00000.
            Enqueue("DELETE dbo.FAC_ARTICLE WHERE IdArticle=16948;")
            ' The complement row gets the same 112, so NbBovins in V_FAC_FACTURE_COTISATION agrees
            ' with NbElement on the invoice line. The two values live in separate tables, and
            ' nothing keeps them equal after this step.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NbBovins=112 WHERE CdAnnee='07' AND NumTiers='67207018' AND CdOrganisme='EDE67';")

            ' 235 is the third combined count for year '07'. Only NbElement and Observations are
            ' set, so the row keeps its TauxRemise, which is 0 after the fill in
            ' ModificationTables unless it was changed since. With 0.1000 instead, V_FAC_ARTICLE
            ' would take a tenth off the line's gross amount.
            Enqueue("UPDATE dbo.FAC_ARTICLE SET NbElement=235, Observations='Cheptel 67446007 et 67333001' WHERE IdArticle=16548;")
            Enqueue("DELETE dbo.FAC_ARTICLE WHERE IdArticle=16942;")
            ' Rows for other years or other organismes are not touched, so a tiers with complement
            ' rows in several years keeps its counts for the other years.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NbBovins=235 WHERE CdAnnee='07' AND NumTiers='67446007' AND CdOrganisme='EDE67';")

            ' sp_liste_cotisation lists a row only when Categorie is 'CPL', 'CPV', 'HCP' or 'CPLV'
            ' and the matching Adh flag is set. Any other value, NULL included, is never listed.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET Categorie='CPL' WHERE CdAnnee='08' AND NumTiers='67560021' AND CdOrganisme='EDE67';")
        End Sub

        ''' <summary>
        ''' Views are dropped from the outermost inward, the reverse of CreationVues. Under
        ''' SCHEMABINDING, a view that another view binds to cannot be dropped first, and no column
        ''' a bound view reads can be altered or dropped. V_FAC_FACTURE_COTISATION is not in this
        ''' list.
        ''' </summary>
        Private Sub SuppressionVues()
            ' In the schema-bound definitions, V_FAC_A_FACTURER reads V_FAC_FACTURE, so it must be
            ' dropped before it. No other view created in CreationVues reads V_FAC_A_FACTURER,
            ' which makes it the outermost view.
            EnqueueDropView("dbo.V_FAC_A_FACTURER", True)
            ' V_FAC_BORDEREAU reads only tables: FAC_BORDEREAU, FAC_PRESTATIONS, FAC_PAIEMENT and
            ' REF_DIVERS. Its place in this list is therefore free; it only has to be gone before
            ' FAC_PAIEMENT.MontantPaye is retyped.
            EnqueueDropView("dbo.V_FAC_BORDEREAU", True)
            ' V_FAC_FACTURE reads V_FAC_FACTURE_BILAN, so it goes before that view.
            ' V_FAC_FACTURE_COTISATION also reads V_FAC_FACTURE, and nothing here drops it. If a
            ' schema-bound V_FAC_FACTURE_COTISATION were present, this drop would be refused.
            EnqueueDropView("dbo.V_FAC_FACTURE", True)
            ' V_FAC_FACTURE_BILAN reads both total views, so it is dropped before
            ' V_FAC_PAIEMENT_TOTAL and V_FAC_ARTICLE_TOTAL.
            EnqueueDropView("dbo.V_FAC_FACTURE_BILAN", True)
            ' V_FAC_PAIEMENT_TOTAL reads FAC_PAIEMENT.MontantPaye directly, and ModificationTables
            ' retypes that column to decimal(8,2).
            EnqueueDropView("dbo.V_FAC_PAIEMENT_TOTAL", True)
            ' V_FAC_ARTICLE_TOTAL is the only view created in CreationVues that reads
            ' V_FAC_ARTICLE, so it has to go just before it.
            EnqueueDropView("dbo.V_FAC_ARTICLE_TOTAL", True)
            ' V_FAC_ARTICLE is the innermost view. It reads only FAC_ARTICLE and
            ' FAC_TARIF_ARTICLE, the two tables whose NbElement, MontantUnitHT and TauxTva are
            ' retyped next.
            EnqueueDropView("dbo.V_FAC_ARTICLE", True)
        End Sub


        ''' <summary>
        ''' The order inside this method matters. New columns are filled before they become NOT
        ''' NULL. FAC_COMPL_COTISATION is filled from FAC_FACTURE before the invoice columns are
        ''' dropped. The invoice link is set before CdFacture goes.
        ''' </summary>
        Private Sub ModificationTables()
            ' MontantUnitHT holds up to 999999.9999 with four decimals.
            Enqueue("ALTER TABLE [dbo].[FAC_TARIF_ARTICLE] ALTER COLUMN [MontantUnitHT] decimal(10, 4) NOT NULL;")
            ' TauxTva is a fraction, not a percentage: V_FAC_ARTICLE multiplies the HT amount by
            ' it, so 20 % is stored as 0.200. decimal(4,3) allows 0.000 to 9.999.
            Enqueue("ALTER TABLE [dbo].[FAC_TARIF_ARTICLE] ALTER COLUMN [TauxTva] decimal(4, 3) NOT NULL;")
            ' MontantPaye holds up to 999999.99, the same type as the payment totals in
            ' V_FAC_PAIEMENT_TOTAL and V_FAC_FACTURE_BILAN.
            Enqueue("ALTER TABLE [dbo].[FAC_PAIEMENT] ALTER COLUMN [MontantPaye] decimal(8, 2) NOT NULL;")

            ' None of the views and procedures this step rebuilds names LieNbBovins, and
            ' Action_FAC_ARTICLE takes no parameter for it. The drop and the NbElement retype
            ' below do not depend on each other.
            EnqueueDropColumn("dbo", "FAC_ARTICLE", "LieNbBovins", False)
            ' NbElement now accepts fractional quantities such as 2.5, up to 999999.99. The
            ' @NbElement parameter of Action_FAC_ARTICLE uses the same type.
            Enqueue("ALTER TABLE [dbo].[FAC_ARTICLE] ALTER COLUMN [NbElement] decimal(8, 2) NOT NULL;")
            ' TauxRemise is a fraction of the gross line: 0.1000 is 10 %, and the type allows up
            ' to 9.9999.
            Enqueue("ALTER TABLE [dbo].[FAC_ARTICLE] ADD [TauxRemise] decimal(5, 4) NULL;")
            ' A NOT NULL column cannot be added without a default to a table that has rows, so it
            ' is added nullable, filled, then tightened. The fill value 0 means existing lines
            ' carry no discount, so their totals in V_FAC_ARTICLE stay equal to their gross
            ' amounts.
            Enqueue("UPDATE [dbo].[FAC_ARTICLE] SET [TauxRemise]=0;")
            ' Changing a column to NOT NULL checks every row and fails if any is still NULL. The
            ' UPDATE above leaves none, provided no row is added between the two commands. On an
            ' empty FAC_ARTICLE, the UPDATE and the ALTER both succeed.
            Enqueue("ALTER TABLE [dbo].[FAC_ARTICLE] ALTER COLUMN [TauxRemise] decimal(5, 4) NOT NULL;")

            ' FAC_CDE_ARTICLE gets the same decimal(8,2) quantity as FAC_ARTICLE, matching
            ' @NbElement of Action_FAC_CDE_ARTICLE. A quantity such as 2.5 therefore fits both
            ' tables alike.
            Enqueue("ALTER TABLE [dbo].[FAC_CDE_ARTICLE] ALTER COLUMN [NbElement] decimal(8, 2) NOT NULL;")
            ' The column is added nullable for the same reason as on FAC_ARTICLE: a NOT NULL
            ' column without a default cannot be added to a table that already has rows.
            Enqueue("ALTER TABLE [dbo].[FAC_CDE_ARTICLE] ADD [TauxRemise] decimal(5, 4) NULL;")
            ' This UPDATE is a separate command from the ADD above. It names TauxRemise, so it can
            ' only compile once that column exists. Setting 0 leaves every existing order line
            ' without a discount.
            Enqueue("UPDATE [dbo].[FAC_CDE_ARTICLE] SET [TauxRemise]=0;")
            ' decimal(5,4) holds rates up to 9.9999 on either side of zero, in steps of 0.0001; a
            ' rate of 0.125 is stored as 0.1250.
            Enqueue("ALTER TABLE [dbo].[FAC_CDE_ARTICLE] ALTER COLUMN [TauxRemise] decimal(5, 4) NOT NULL;")

            ' One row per contribution type, keyed by campaign, species, organisme and prestation.
            ' MinNbBovins, MaxNbBovins and TauxMinRemiseNotifElectronique are nullable, so a type
            ' may have no herd-size bound and no minimum rate.
            EnqueueWithInfo("CREATE TABLE [dbo].[FAC_TYPE_COTISATION] (" & System.Environment.NewLine &
                            "  [IdTypeCotisation] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine &
                            "  [CdCampagne] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [Espece] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [CdOrganisme] char(5) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [CdPrestation] int NOT NULL," & System.Environment.NewLine &
                            "  [TauxMinRemiseNotifElectronique] int NULL," & System.Environment.NewLine &
                            "  [AvecRemiseNotifElectronique] bit NOT NULL," & System.Environment.NewLine &
                            "  [MinNbBovins] int NULL," & System.Environment.NewLine &
                            "  [MaxNbBovins] int NULL," & System.Environment.NewLine &
                            "  [Libelle] varchar(100) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [ModeSelection] varchar(4) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [DepartementSelection] varchar(2) COLLATE French_CI_AS NOT NULL" & System.Environment.NewLine &
                            ")" & System.Environment.NewLine &
                            "ON [PRIMARY]")
            ' The primary key is IdTypeCotisation alone, and none of the four indexes below is
            ' unique. Two types may therefore share campaign, species, organisme and prestation,
            ' and sp_getcol_FAC_TYPE_COTISATION_CampagneEspece then returns both.
            EnqueueCreatePrimaryKey("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_pk", "IdTypeCotisation", "PRIMARY")
            ' sp_getcol_FAC_TYPE_COTISATION_CampagneEspece filters on CdCampagne and Espece
            ' together. Each of the two columns gets its own single-column index here, and there
            ' is no index on the pair.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_idx", "[CdCampagne]", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_idx2", "[Espece]", "PRIMARY")
            ' An index on the referencing column lets SQL Server find the types that use an
            ' organisme without scanning this table. It needs that lookup when a REF_ORGANISME row
            ' is deleted and the NO ACTION key is checked.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_idx3", "[CdOrganisme]", "PRIMARY")
            ' sp_getUsed_FAC_PRESTATIONS counts FAC_TYPE_COTISATION rows by CdPrestation, and this
            ' index serves that lookup.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_idx4", "[CdPrestation]", "PRIMARY")
            ' NO ACTION means a REF_ORGANISME or FAC_PRESTATIONS row cannot be deleted while a
            ' contribution type refers to it. sp_getUsed_FAC_PRESTATIONS now counts these
            ' references.
            EnqueueCreateForeignKey("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_fk", "[CdOrganisme]", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' With the two keys in place, Action_FAC_TYPE_COTISATION fails on 'I' or 'U' when
            ' @CdPrestation names no FAC_PRESTATIONS row. It fails in the same way when
            ' @CdOrganisme names no REF_ORGANISME row.
            EnqueueCreateForeignKey("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_fk2", "[CdPrestation]", "dbo.FAC_PRESTATIONS", "IdPrestation", "NO ACTION", "NO ACTION")

            ' Article lines of a contribution type. Each line names a tarif article and a
            ' ModeDecompte, and QuantiteFixe may be NULL.
            EnqueueWithInfo("CREATE TABLE [dbo].[FAC_TYPE_COTIS_ARTICLES] (" & System.Environment.NewLine &
                            "  [IdTypeCotisationArticle] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine &
                            "  [CdTypeCotisation] int NOT NULL," & System.Environment.NewLine &
                            "  [ModeDecompte] varchar(4) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [CdTarifArticle] int NOT NULL," & System.Environment.NewLine &
                            "  [QuantiteFixe] decimal(8, 2) NULL" & System.Environment.NewLine &
                            ")" & System.Environment.NewLine &
                            "ON [PRIMARY]")
            ' Only the identity column is unique, so one contribution type may list the same tarif
            ' article several times, even under the same ModeDecompte.
            EnqueueCreatePrimaryKey("dbo.FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_pk", "IdTypeCotisationArticle", "PRIMARY")
            ' sp_getcol_FAC_TYPE_COTIS_ARTICLES reads the lines of one type through this column.
            ' Deleting a type also has to look here for lines that still refer to it.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_idx", "[CdTypeCotisation]", "PRIMARY")
            ' sp_getused_FAC_TARIF_ARTICLE counts lines by CdTarifArticle, and the NO ACTION check
            ' on a tarif delete looks up this same column.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_idx2", "[CdTarifArticle]", "PRIMARY")
            ' Deleting a contribution type fails while article lines still refer to it, and
            ' deleting a tarif article fails while a line here uses it.
            EnqueueCreateForeignKey("dbo.FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_fk", "[CdTypeCotisation]", "dbo.FAC_TYPE_COTISATION", "IdTypeCotisation", "NO ACTION", "NO ACTION")
            ' A line cannot exist without both of its ends. Action_FAC_TYPE_COTIS_ARTICLES fails
            ' on 'I' or 'U' when @CdTypeCotisation or @CdTarifArticle names no existing row.
            EnqueueCreateForeignKey("dbo.FAC_TYPE_COTIS_ARTICLES", "FAC_TYPE_COTIS_ARTICLES_fk2", "[CdTarifArticle]", "dbo.FAC_TARIF_ARTICLE", "IdTarifArticle", "NO ACTION", "NO ACTION")

            ' This table holds the cotisation details that were stored on FAC_FACTURE. CdFacture
            ' exists only for the migration below and is dropped before this method ends.
            ' CdTypeCotisation is nullable because migrated rows have no type.
            EnqueueWithInfo("CREATE TABLE [dbo].[FAC_COMPL_COTISATION] (" & System.Environment.NewLine &
                            "  [IdComplCotisation] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine &
                            "  [CpTiers] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [NumTiers] char(8) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [TypeTiers] int NOT NULL," & System.Environment.NewLine &
                            "  [CdAnnee] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [CdOrganisme] char(5) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [CdTypeCotisation] int NULL," & System.Environment.NewLine &
                            "  [TypeFacture] char(1) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [DtCreation] datetime NOT NULL," & System.Environment.NewLine &
                            "  [Commentaire] varchar(255) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                            "  [Categorie] varchar(4) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                            "  [AdhEstElevage] bit NULL," & System.Environment.NewLine &
                            "  [SectCL] varchar(3) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                            "  [DtEditLivreBovin] datetime NULL," & System.Environment.NewLine &
                            "  [NbBovins] smallint NULL," & System.Environment.NewLine &
                            "  [NbPages] tinyint NULL," & System.Environment.NewLine &
                            "  [NbMvtPapier] int NULL," & System.Environment.NewLine &
                            "  [NbMvtElectronique] int NULL," & System.Environment.NewLine &
                            "  [NbMvtIgnore] int NULL," & System.Environment.NewLine &
                            "  [AvecRemise] bit NULL," & System.Environment.NewLine &
                            "  [QuantiteRemise] decimal(8, 2) NULL," & System.Environment.NewLine &
                            "  [AvecRemiseNotifElectronique] bit NULL," & System.Environment.NewLine &
                            "  [AvecPartASDA] bit NULL," & System.Environment.NewLine &
                            "  [AvecPartGDS] bit NULL," & System.Environment.NewLine &
                            "  [AvecPartFDSEA] bit NULL," & System.Environment.NewLine &
                            "  [AvecPartEDE] bit NULL," & System.Environment.NewLine &
                            "  [AvecPartCaisseSolidarite] bit NULL," & System.Environment.NewLine &
                            "  [CdFacture] int NOT NULL" & System.Environment.NewLine &
                            ")" & System.Environment.NewLine &
                            "ON [PRIMARY]")
            ' FAC_FACTURE_fk6 further down references IdComplCotisation. A foreign key can only
            ' point at a primary key or a unique constraint, so this key must exist before that
            ' one is created.
            EnqueueCreatePrimaryKey("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_pk", "IdComplCotisation", "PRIMARY")
            ' This index is not unique, so a tiers can have any number of rows across years and
            ' organismes. It serves the tiers filter of sp_getcol_FAC_COMPL_COTISATION_Tiers.
            EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx", "[CpTiers], [NumTiers], [TypeTiers]", "PRIMARY")
            ' sp_getcol_FAC_COMPL_COTISATION_OrganismeAnnee filters on CdAnnee together with
            ' CdOrganisme, and each of the two has its own index here.
            EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx2", "[CdAnnee]", "PRIMARY")
            ' The CdOrganisme index also serves the NO ACTION check of the foreign key below when
            ' a REF_ORGANISME row is deleted.
            EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx3", "[CdOrganisme]", "PRIMARY")
            ' sp_getcol_FAC_COMPL_COTISATION_TypeCotisation and sp_getUsed_FAC_TYPE_COTISATION
            ' both look rows up by this column. Right after the migration, every value in it is
            ' NULL.
            EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx4", "[CdTypeCotisation]", "PRIMARY")
            ' This key exists before the copy below. Every invoice with NbBovins set must
            ' therefore name a CdOrganisme found in REF_ORGANISME. It must also hold non-NULL
            ' values in each column copied into a NOT NULL column here. The copy is a single
            ' INSERT ... SELECT, so one failing invoice makes the whole statement fail.
            EnqueueCreateForeignKey("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_fk", "[CdOrganisme]", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' A NULL foreign-key value is not checked. The migrated rows, all with
            ' CdTypeCotisation NULL, therefore satisfy this key while FAC_TYPE_COTISATION is still
            ' empty.
            EnqueueCreateForeignKey("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_fk2", "[CdTypeCotisation]", "dbo.FAC_TYPE_COTISATION", "IdTypeCotisation", "NO ACTION", "NO ACTION")

            ' One complement row is copied for each invoice whose NbBovins is set. Invoices with
            ' NbBovins NULL get no row and keep CdComplCotisation NULL below, so V_FAC_A_FACTURER
            ' and sp_liste_cotisation treat them as non-cotisation invoices. Annee becomes CdAnnee
            ' and Observations becomes Commentaire. IdFacture is parked in CdFacture only so the
            ' rows can be linked back further down. CdTypeCotisation stays NULL on every migrated
            ' row.
            EnqueueWithInfo("INSERT INTO [dbo].[FAC_COMPL_COTISATION]" & System.Environment.NewLine &
                            "([CpTiers], [NumTiers], [TypeTiers], [CdAnnee], [CdOrganisme], [CdTypeCotisation], [TypeFacture], [DtCreation], [Commentaire], [Categorie], [AdhEstElevage], [SectCL], [DtEditLivreBovin], [NbBovins], [NbPages], [NbMvtPapier],  [NbMvtElectronique], [NbMvtIgnore], [CdFacture])" & System.Environment.NewLine &
                            "SELECT [CpTiers], [NumTiers], [TypeTiers], [Annee], [CdOrganisme], NULL AS [CdTypeCotisation], [TypeFacture], [DtCreation], [Observations], [Categorie], [AdhEstElevage], [SectCL], [DtEditLivreBovin], [NbBovins], [NbPages], [NbMvtPapier], [NbMvtElectronique], [NbMvtIgnore], [IdFacture]" & System.Environment.NewLine &
                            "FROM [dbo].[FAC_FACTURE] WHERE NbBovins IS NOT NULL;")

            ' The Avec* flags are created NULL and the copy does not fill them, so each is set to
            ' 0 before becoming NOT NULL. Every migrated row therefore starts with no discount and
            ' no part flagged. QuantiteRemise stays nullable.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET [AvecRemise]=0;")
            ' Creating these flags NOT NULL from the start would have made every copied row break
            ' the constraint, since the table has no defaults. If no invoice had NbBovins, the
            ' table is empty, and each UPDATE and ALTER here still succeeds.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN [AvecRemise] bit NOT NULL;")
            ' FAC_TYPE_COTISATION.AvecRemiseNotifElectronique could be created NOT NULL directly
            ' because that table starts empty. This table is filled by the copy before its flags
            ' are tightened.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET [AvecRemiseNotifElectronique]=0;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN [AvecRemiseNotifElectronique] bit NOT NULL;")
            ' The five AvecPart flags match the five FI part codes listed under COMODE in
            ' MajDivers, one to one. The schema itself does not link them.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET [AvecPartASDA]=0;")
            ' Every migrated row starts with this part unflagged. Setting it later goes through
            ' Action_FAC_COMPL_COTISATION mode 'U', which rewrites every column of the row at
            ' once.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN [AvecPartASDA] bit NOT NULL;")
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET [AvecPartGDS]=0;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN [AvecPartGDS] bit NOT NULL;")
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET [AvecPartFDSEA]=0;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN [AvecPartFDSEA] bit NOT NULL;")
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET [AvecPartEDE]=0;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN [AvecPartEDE] bit NOT NULL;")
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET [AvecPartCaisseSolidarite]=0;")
            ' After this ALTER, AvecRemise, AvecRemiseNotifElectronique and all five AvecPart
            ' flags are NOT NULL. QuantiteRemise, Categorie and the count columns still accept
            ' NULL.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN [AvecPartCaisseSolidarite] bit NOT NULL;")


            ' The column is nullable, so invoices that had no NbBovins before this update keep
            ' NULL.
            Enqueue("ALTER TABLE [dbo].[FAC_FACTURE] ADD [CdComplCotisation] int NULL;")
            ' This index serves sp_get_FAC_FACTURE_ComplCotisation and the join in
            ' V_FAC_FACTURE_COTISATION. It also serves the NO ACTION check that runs when a
            ' FAC_COMPL_COTISATION row is deleted.
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx8", "CdComplCotisation", "PRIMARY")
            ' NO ACTION means a complement row cannot be deleted while an invoice points to it, so
            ' Action_FAC_COMPL_COTISATION in mode 'D' fails until that invoice no longer refers to
            ' it.
            EnqueueCreateForeignKey("dbo.FAC_FACTURE", "FAC_FACTURE_fk6", "CdComplCotisation", "dbo.FAC_COMPL_COTISATION", "IdComplCotisation", "NO ACTION", "NO ACTION")

            ' This must run while FAC_COMPL_COTISATION.CdFacture still exists, because that column
            ' is the only link between a copied row and its invoice and it is dropped right after.
            ' The values come from IdComplCotisation, so they satisfy FAC_FACTURE_fk6 created just
            ' above.
            Enqueue("UPDATE dbo.FAC_FACTURE" & System.Environment.NewLine &
                "SET CdComplCotisation=c.IdComplCotisation" & System.Environment.NewLine &
                "FROM dbo.FAC_FACTURE f" & System.Environment.NewLine &
                "INNER JOIN dbo.FAC_COMPL_COTISATION c" & System.Environment.NewLine &
                "ON (f.IdFacture=c.CdFacture);")

            ' From here on the link runs one way only, from FAC_FACTURE.CdComplCotisation to
            ' IdComplCotisation; a complement row has no column naming its invoice.
            EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "CdFacture", False)
            ' These invoice columns are dropped only after the copy into FAC_COMPL_COTISATION,
            ' which reads them. FAC_FACTURE.SectCL and Observations stay, because V_FAC_FACTURE
            ' still reads them.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "NbMvtPapier", False)
            ' Every column dropped here has a counterpart of the same name in
            ' FAC_COMPL_COTISATION, filled by the copy above. After the drop, that copy is the
            ' only place its value remains, and only for invoices that had NbBovins set.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "NbMvtElectronique", False)
            ' DtEditLivreBovin is not among the complement columns that V_FAC_FACTURE_COTISATION
            ' returns. After this drop, it can be read only from FAC_COMPL_COTISATION itself, for
            ' example through sp_get_FAC_COMPL_COTISATION.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "DtEditLivreBovin", False)
            ' sp_liste_cotisation now filters on the complement row's Categorie through
            ' V_FAC_FACTURE_COTISATION. An invoice's category survives only if the invoice was
            ' copied, that is, if its NbBovins was set.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "Categorie", False)
            ' In FAC_COMPL_COTISATION, NbPages is tinyint, from 0 to 255, and @NbPages of
            ' Action_FAC_COMPL_COTISATION uses the same type.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "NbPages", False)
            ' NbBovins decided which invoices got a complement row. Once it is dropped, a
            ' cotisation invoice is recognised only by CdComplCotisation being set, which is the
            ' test V_FAC_A_FACTURER and V_FAC_FACTURE_COTISATION use.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "NbBovins", False)
            ' AdhEstElevage survives as a nullable bit on the complement row, and
            ' V_FAC_FACTURE_COTISATION returns it.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "AdhEstElevage", False)
            ' This is the last of the eight invoice columns moved out. SectCL stays on FAC_FACTURE
            ' as well, so after the copy both tables hold a SectCL value. Later edits through
            ' Action_FAC_FACTURE and Action_FAC_COMPL_COTISATION change the two values
            ' independently.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "NbMvtIgnore", False)
        End Sub

        ''' <summary>
        ''' Views are created innermost first, because a schema-bound view may only name objects
        ''' that already exist. SCHEMABINDING then blocks changes to any column these views read
        ''' until the views are dropped, as SuppressionVues does. Each view is its own command
        ''' because CREATE VIEW must open its batch.
        ''' </summary>
        Private Sub CreationVues()
            ' Line amounts are kept at five decimals until the invoice totals round them to cents.
            ' The discount applies to both the HT and TVA parts. Example: NbElement 3,
            ' MontantUnitHT 12.3456, TauxTVA 0.200 and TauxRemise 0.1000 give BrutHT 37.03680,
            ' BrutTVA 7.40736, RemiseHT 3.70368, RemiseTVA 0.74074, TotalHT 33.33312 and TotalTTC
            ' 39.99974. A product of 1000000 or more overflows decimal(11,5) and the query fails.
            ' Only articles whose tarif row exists are listed.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_ARTICLE" & System.Environment.NewLine &
                "WITH SCHEMABINDING" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "  SELECT r.CdFacture," & System.Environment.NewLine &
                "         r.IdArticle," & System.Environment.NewLine &
                "         r.NbElement," & System.Environment.NewLine &
                "         r.Libelle," & System.Environment.NewLine &
                "         r.MontantUnitHT," & System.Environment.NewLine &
                "         r.TauxTVA," & System.Environment.NewLine &
                "         r.BrutHT," & System.Environment.NewLine &
                "         r.BrutTVA," & System.Environment.NewLine &
                "         (r.BrutHT+r.BrutTVA) AS BrutTTC," & System.Environment.NewLine &
                "         r.Observations," & System.Environment.NewLine &
                "         r.TauxRemise," & System.Environment.NewLine &
                "         r.RemiseHT," & System.Environment.NewLine &
                "         r.RemiseTVA," & System.Environment.NewLine &
                "         (r.RemiseHT+r.RemiseTVA) AS RemiseTTC," & System.Environment.NewLine &
                "         r.BrutHT-r.RemiseHT AS TotalHT," & System.Environment.NewLine &
                "         r.BrutTVA-r.RemiseTVA AS TotalTVA," & System.Environment.NewLine &
                "         ((r.BrutHT+r.BrutTVA) - (r.RemiseHT+R.RemiseTVA)) AS TotalTTC" & System.Environment.NewLine &
                "  FROM (SELECT a.CdFacture," & System.Environment.NewLine &
                "               a.IdArticle," & System.Environment.NewLine &
                "               a.NbElement," & System.Environment.NewLine &
                "               t.Libelle," & System.Environment.NewLine &
                "               t.MontantUnitHT," & System.Environment.NewLine &
                "               t.TauxTVA," & System.Environment.NewLine &
                "               CONVERT(decimal(11,5),(a.NbElement*t.MontantUnitHT)) AS BrutHT," & System.Environment.NewLine &
                "               CONVERT(decimal(11,5),((a.NbElement*t.MontantUnitHT)*t.TauxTVA)) AS BrutTVA," & System.Environment.NewLine &
                "               a.Observations," & System.Environment.NewLine &
                "               a.TauxRemise," & System.Environment.NewLine &
                "               CONVERT(decimal(11,5),((a.NbElement*t.MontantUnitHT)*a.TauxRemise)) AS RemiseHT," & System.Environment.NewLine &
                "               CONVERT(decimal(11,5),(((a.NbElement*t.MontantUnitHT)*t.TauxTVA)*a.TauxRemise)) AS RemiseTVA" & System.Environment.NewLine &
                "         FROM dbo.FAC_ARTICLE a" & System.Environment.NewLine &
                "         INNER JOIN dbo.FAC_TARIF_ARTICLE t" & System.Environment.NewLine &
                "         ON a.CdTarifArticle = t.IdTarifArticle) r;")
            ' There is one row per invoice with at least one article; invoices without articles
            ' have no row here. The sums are rounded to cents only after the five-decimal lines
            ' are added, so a total can differ by a cent from the sum of lines rounded one by one.
            ' A sum of 1000000 or more overflows decimal(8,2).
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_ARTICLE_TOTAL" & System.Environment.NewLine &
                "WITH SCHEMABINDING" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "  SELECT CdFacture," & System.Environment.NewLine &
                "         Count(IdArticle) AS NbArticles," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(BrutHT)) AS FactureBrutHT," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(BrutTVA)) AS FactureBrutTVA," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(BrutTTC)) AS FactureBrutTTC," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(RemiseHT)) AS FactureRemiseHT," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(RemiseTVA)) AS FactureRemiseTVA," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(RemiseTTC)) AS FactureRemiseTTC," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(TotalHT)) AS FactureTotalHT," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(TotalTVA)) AS FactureTotalTVA," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(TotalTTC)) AS FactureTotalTTC" & System.Environment.NewLine &
                "  FROM dbo.V_FAC_ARTICLE" & System.Environment.NewLine &
                "  GROUP BY CdFacture;")
            ' There is one row per invoice with at least one payment. Invoices never paid have no
            ' row here, and V_FAC_FACTURE_BILAN uses that absence to tell its cases apart.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_PAIEMENT_TOTAL" & System.Environment.NewLine &
                "WITH SCHEMABINDING" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "  SELECT CdFacture," & System.Environment.NewLine &
                "         Max(DtPaiement) AS DerniereDatePaiement," & System.Environment.NewLine &
                "         CONVERT(decimal(8,2),Sum(MontantPaye)) AS TotalPaye," & System.Environment.NewLine &
                "         Count(IDPaiement) AS NbPaiements" & System.Environment.NewLine &
                " FROM dbo.FAC_PAIEMENT" & System.Environment.NewLine &
                " GROUP BY CdFacture;")
            ' Inner joins mean a bordereau without payments, or one whose TypeBordereau has no
            ' FATYPA row in REF_DIVERS, does not appear.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BORDEREAU" & System.Environment.NewLine &
                "WITH SCHEMABINDING" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "  SELECT b.IdBordereau," & System.Environment.NewLine &
                "         b.Annee," & System.Environment.NewLine &
                "         b.NumOrdre," & System.Environment.NewLine &
                "         b.CdOrganisme," & System.Environment.NewLine &
                "         b.TypeBordereau," & System.Environment.NewLine &
                "         RefFATYPA.LibRef AS LibTypeBordereau," & System.Environment.NewLine &
                "         b.DtEmission," & System.Environment.NewLine &
                "         b.DtValidation," & System.Environment.NewLine &
                "         pr.IdPrestation," & System.Environment.NewLine &
                "         pr.CodePrestation," & System.Environment.NewLine &
                "         pr.LibPrestation," & System.Environment.NewLine &
                "         Sum(pa.MontantPaye) AS MontantTotal," & System.Environment.NewLine &
                "         Count(pa.IDPaiement) AS NbPaiements" & System.Environment.NewLine &
                "FROM ((dbo.FAC_BORDEREAU b" & System.Environment.NewLine &
                "INNER JOIN dbo.FAC_PRESTATIONS pr ON b.CdPrestation = pr.IdPrestation)" & System.Environment.NewLine &
                "INNER JOIN dbo.FAC_PAIEMENT pa ON b.IdBordereau = pa.CdBordereau)" & System.Environment.NewLine &
                "INNER JOIN (SELECT ValRef, LibRef FROM dbo.REF_DIVERS WHERE CodeRef='FATYPA') AS RefFATYPA ON b.TypeBordereau = RefFATYPA.ValRef" & System.Environment.NewLine &
                "GROUP BY b.IdBordereau," & System.Environment.NewLine &
                "         b.Annee," & System.Environment.NewLine &
                "         b.NumOrdre," & System.Environment.NewLine &
                "         b.CdOrganisme," & System.Environment.NewLine &
                "         b.TypeBordereau," & System.Environment.NewLine &
                "         RefFATYPA.LibRef," & System.Environment.NewLine &
                "         b.DtEmission," & System.Environment.NewLine &
                "         b.DtValidation," & System.Environment.NewLine &
                "         pr.IdPrestation," & System.Environment.NewLine &
                "         pr.CodePrestation," & System.Environment.NewLine &
                "         pr.LibPrestation;")
            ' Each invoice appears exactly once. The four branches cover articles and payments,
            ' articles only, neither, and payments only, and their WHERE clauses do not overlap.
            ' V_FAC_FACTURE inner-joins this view, so an invoice missing here would vanish there
            ' too. Unpaid invoices get NbPaiements 0 and TotalPaye 0 rather than NULL, and the
            ' NbPaiements=0 tests in V_FAC_A_FACTURER depend on that. ResteAPayer is TTC minus
            ' paid: 120.00 billed and 100.00 paid leaves 20.00, and 50.00 paid with no articles
            ' leaves -50.00.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_BILAN" & System.Environment.NewLine &
                "  (CdFacture," & System.Environment.NewLine &
                "   NbArticles," & System.Environment.NewLine &
                "   FactureBrutHT," & System.Environment.NewLine &
                "   FactureBrutTVA," & System.Environment.NewLine &
                "   FactureBrutTTC," & System.Environment.NewLine &
                "   FactureRemiseHT," & System.Environment.NewLine &
                "   FactureRemiseTVA," & System.Environment.NewLine &
                "   FactureRemiseTTC," & System.Environment.NewLine &
                "   FactureTotalHT," & System.Environment.NewLine &
                "   FactureTotalTVA," & System.Environment.NewLine &
                "   FactureTotalTTC," & System.Environment.NewLine &
                "   NbPaiements," & System.Environment.NewLine &
                "   DerniereDatePaiement," & System.Environment.NewLine &
                "   TotalPaye," & System.Environment.NewLine &
                "   ResteAPayer)" & System.Environment.NewLine &
                "WITH SCHEMABINDING" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "  (SELECT f.IDFacture," & System.Environment.NewLine &
                "          a.NbArticles," & System.Environment.NewLine &
                "          a.FactureBrutHT," & System.Environment.NewLine &
                "          a.FactureBrutTVA," & System.Environment.NewLine &
                "          a.FactureBrutTTC," & System.Environment.NewLine &
                "          a.FactureRemiseHT," & System.Environment.NewLine &
                "          a.FactureRemiseTVA," & System.Environment.NewLine &
                "          a.FactureRemiseTTC," & System.Environment.NewLine &
                "          a.FactureTotalHT," & System.Environment.NewLine &
                "          a.FactureTotalTVA," & System.Environment.NewLine &
                "          a.FactureTotalTTC," & System.Environment.NewLine &
                "          p.NbPaiements," & System.Environment.NewLine &
                "          p.DerniereDatePaiement," & System.Environment.NewLine &
                "          p.TotalPaye," & System.Environment.NewLine &
                "          CONVERT(decimal(8,2),(a.FactureTotalTTC-p.TotalPaye)) AS ResteAPayer" & System.Environment.NewLine &
                "  FROM (dbo.FAC_FACTURE f" & System.Environment.NewLine &
                "  INNER JOIN dbo.V_FAC_ARTICLE_TOTAL a ON f.IdFacture = a.CdFacture)" & System.Environment.NewLine &
                "  LEFT JOIN dbo.V_FAC_PAIEMENT_TOTAL p ON f.IdFacture = p.CdFacture" & System.Environment.NewLine &
                "  WHERE p.NbPaiements Is Not Null)" & System.Environment.NewLine &
                "  UNION" & System.Environment.NewLine &
                "  (SELECT f.IDFacture," & System.Environment.NewLine &
                "          a.NbArticles," & System.Environment.NewLine &
                "          a.FactureBrutHT," & System.Environment.NewLine &
                "          a.FactureBrutTVA," & System.Environment.NewLine &
                "          a.FactureBrutTTC," & System.Environment.NewLine &
                "          a.FactureRemiseHT," & System.Environment.NewLine &
                "          a.FactureRemiseTVA," & System.Environment.NewLine &
                "          a.FactureRemiseTTC," & System.Environment.NewLine &
                "          a.FactureTotalHT," & System.Environment.NewLine &
                "          a.FactureTotalTVA," & System.Environment.NewLine &
                "          a.FactureTotalTTC," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          NULL," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          a.FactureTotalTTC AS ResteAPayer" & System.Environment.NewLine &
                "  FROM (dbo.FAC_FACTURE f" & System.Environment.NewLine &
                "  INNER JOIN dbo.V_FAC_ARTICLE_TOTAL a ON f.IdFacture = a.CdFacture)" & System.Environment.NewLine &
                "  LEFT JOIN dbo.V_FAC_PAIEMENT_TOTAL p ON f.IdFacture = p.CdFacture" & System.Environment.NewLine &
                "  WHERE p.NbPaiements Is Null)" & System.Environment.NewLine &
                "  UNION" & System.Environment.NewLine &
                "  (SELECT f.IDFacture," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          NULL," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0 AS ResteAPayer" & System.Environment.NewLine &
                "  FROM (dbo.FAC_FACTURE f" & System.Environment.NewLine &
                "  LEFT JOIN dbo.V_FAC_ARTICLE_TOTAL a ON f.IdFacture = a.CdFacture)" & System.Environment.NewLine &
                "  LEFT JOIN dbo.V_FAC_PAIEMENT_TOTAL p ON f.IdFacture = p.CdFacture" & System.Environment.NewLine &
                "  WHERE ((p.NbPaiements Is Null) AND (a.NbArticles Is Null)))" & System.Environment.NewLine &
                "  UNION" & System.Environment.NewLine &
                "  (SELECT f.IDFacture," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          0," & System.Environment.NewLine &
                "          p.NbPaiements," & System.Environment.NewLine &
                "          p.DerniereDatePaiement," & System.Environment.NewLine &
                "          p.TotalPaye," & System.Environment.NewLine &
                "          CONVERT(decimal(8,2),(0-p.TotalPaye)) AS ResteAPayer" & System.Environment.NewLine &
                "  FROM (dbo.FAC_FACTURE f" & System.Environment.NewLine &
                "  INNER JOIN dbo.V_FAC_PAIEMENT_TOTAL p ON f.IdFacture = p.CdFacture)" & System.Environment.NewLine &
                "  LEFT JOIN dbo.V_FAC_ARTICLE_TOTAL a ON f.IdFacture = a.CdFacture" & System.Environment.NewLine &
                "  WHERE a.NbArticles Is Null);")
            ' Every join here is an inner join. An invoice drops out of this view, and of
            ' V_FAC_A_FACTURER and V_FAC_FACTURE_COTISATION, when its TypeFacture, OrigineCreation
            ' or Statut has no REF_DIVERS row under FATYFA, FAORIG, FASTAC or FASTAL, or when its
            ' CdPrestation or CdOrganisme finds no row. Statut must exist under both FASTAC and
            ' FASTAL.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & System.Environment.NewLine &
                "WITH SCHEMABINDING" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "  SELECT f.IdFacture," & System.Environment.NewLine &
                "         f.TypeTiers," & System.Environment.NewLine &
                "         f.CpTiers," & System.Environment.NewLine &
                "         f.NumTiers," & System.Environment.NewLine &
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
                "         f.Statut," & System.Environment.NewLine &
                "         f.DtAnnulation," & System.Environment.NewLine &
                "         f.MotifAnnulation," & System.Environment.NewLine &
                "         f.UserAnnulation," & System.Environment.NewLine &
                "         f.Observations," & System.Environment.NewLine &
                "         f.SectCL," & System.Environment.NewLine &
                "         f.MoisCL," & System.Environment.NewLine &
                "         f.CdCommande," & System.Environment.NewLine &
                "         f.CdComplCotisation," & System.Environment.NewLine &
                "         f.CdPrestation," & System.Environment.NewLine &
                "         f.CdLotPaiements," & System.Environment.NewLine &
                "         f.OrdreLotPaiements," & System.Environment.NewLine &
                "         p.CodePrestation," & System.Environment.NewLine &
                "         p.CdCategorie AS CategoriePrestation," & System.Environment.NewLine &
                "         p.LibPrestation," & System.Environment.NewLine &
                "         RF_FATYFA.LibRef AS LibTypeFacture," & System.Environment.NewLine &
                "         RF_FAORIG.LibRef AS LibOrigineCreation," & System.Environment.NewLine &
                "         RF_FASTAL.LibRef AS LibStatutLong," & System.Environment.NewLine &
                "         RF_FASTAC.LibRef AS LibStatutCourt," & System.Environment.NewLine &
                "         o.LibelleCourt AS LibOrganismeNomCourt," & System.Environment.NewLine &
                "         o.LibelleLong AS LibOrganismeNomLong," & System.Environment.NewLine &
                "         b.NbArticles," & System.Environment.NewLine &
                "         b.FactureBrutHT," & System.Environment.NewLine &
                "         b.FactureBrutTVA," & System.Environment.NewLine &
                "         b.FactureBrutTTC," & System.Environment.NewLine &
                "         b.FactureRemiseHT," & System.Environment.NewLine &
                "         b.FactureRemiseTVA," & System.Environment.NewLine &
                "         b.FactureRemiseTTC," & System.Environment.NewLine &
                "         b.FactureTotalHT," & System.Environment.NewLine &
                "         b.FactureTotalTVA," & System.Environment.NewLine &
                "         b.FactureTotalTTC," & System.Environment.NewLine &
                "         b.NbPaiements," & System.Environment.NewLine &
                "         b.DerniereDatePaiement," & System.Environment.NewLine &
                "         b.TotalPaye," & System.Environment.NewLine &
                "         b.ResteAPayer" & System.Environment.NewLine &
                "  FROM ((((((dbo.FAC_FACTURE f" & System.Environment.NewLine &
                "  INNER JOIN dbo.V_FAC_FACTURE_BILAN b ON f.IdFacture = b.CdFacture)" & System.Environment.NewLine &
                "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & System.Environment.NewLine &
                "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & System.Environment.NewLine &
                "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & System.Environment.NewLine &
                "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & System.Environment.NewLine &
                "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & System.Environment.NewLine &
                "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")
            ' There is one row per invoice and account attachment, so an invoice whose prestation
            ' is attached to several accounts appears once per attachment. DtDebRatt and DtFinRatt
            ' are returned, not filtered on. Both branches require a type other than 'R', no
            ' billing request, not cancelled and no payment. Invoices without a complement row
            ' must also have no DtMiseEnFact. Cotisation invoices skip that test and need DtTitre
            ' to be NULL instead.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_A_FACTURER" & System.Environment.NewLine &
                "WITH SCHEMABINDING" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "  SELECT c.IdCompte," & System.Environment.NewLine &
                "         c.NumCompte," & System.Environment.NewLine &
                "         c.RefComptaAnalytique," & System.Environment.NewLine &
                "         c.Libelle," & System.Environment.NewLine &
                "         c.DtDebValidite," & System.Environment.NewLine &
                "         c.DtFinValidite," & System.Environment.NewLine &
                "         c.[Actif]," & System.Environment.NewLine &
                "         c.CdOrganisme," & System.Environment.NewLine &
                "         r.IdRattCompte," & System.Environment.NewLine &
                "         r.CdPrestation," & System.Environment.NewLine &
                "         r.DtDebRatt," & System.Environment.NewLine &
                "         r.DtFinRatt," & System.Environment.NewLine &
                "         f.Annee," & System.Environment.NewLine &
                "         f.TypeFacture," & System.Environment.NewLine &
                "         f.IDFacture" & System.Environment.NewLine &
                "  FROM (dbo.FAC_COMPTES c" & System.Environment.NewLine &
                "  INNER JOIN dbo.FAC_RATT_COMPTES r ON c.IdCompte = r.CdCompte)" & System.Environment.NewLine &
                "  INNER JOIN dbo.V_FAC_FACTURE f ON r.CdPrestation = f.CdPrestation" & System.Environment.NewLine &
                "  WHERE ((f.CdComplCotisation Is Null)" & System.Environment.NewLine &
                "     AND (f.TypeFacture<>'R')" & System.Environment.NewLine &
                "     AND (f.DtMiseEnFact Is Null)" & System.Environment.NewLine &
                "     AND (f.CdDemandeFact Is Null)" & System.Environment.NewLine &
                "     AND (f.Annule=0)" & System.Environment.NewLine &
                "     AND (f.NbPaiements=0))" & System.Environment.NewLine &
                "  OR ((f.CdComplCotisation Is Not Null)" & System.Environment.NewLine &
                "     AND (f.TypeFacture<>'R')" & System.Environment.NewLine &
                "     AND (f.CdDemandeFact Is Null)" & System.Environment.NewLine &
                "     AND (f.DtTitre Is Null)" & System.Environment.NewLine &
                "     AND (f.Annule=0)" & System.Environment.NewLine &
                "     AND (f.NbPaiements=0))")
            ' Only invoices linked to a FAC_COMPL_COTISATION row appear, so invoices with
            ' CdComplCotisation NULL never reach sp_liste_cotisation. This view is not in
            ' SuppressionVues, so this CREATE fails if the view already exists.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & System.Environment.NewLine &
                "WITH SCHEMABINDING" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "  SELECT f.IdFacture," & System.Environment.NewLine &
                "         f.TypeTiers," & System.Environment.NewLine &
                "         f.CpTiers," & System.Environment.NewLine &
                "         f.NumTiers," & System.Environment.NewLine &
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
                "         f.Statut," & System.Environment.NewLine &
                "         f.DtAnnulation," & System.Environment.NewLine &
                "         f.MotifAnnulation," & System.Environment.NewLine &
                "         f.UserAnnulation," & System.Environment.NewLine &
                "         f.Observations," & System.Environment.NewLine &
                "         f.SectCL," & System.Environment.NewLine &
                "         f.MoisCL," & System.Environment.NewLine &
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
                "         f.LibOrganismeNomCourt," & System.Environment.NewLine &
                "         f.LibOrganismeNomLong," & System.Environment.NewLine &
                "         f.NbArticles," & System.Environment.NewLine &
                "         f.FactureBrutHT," & System.Environment.NewLine &
                "         f.FactureBrutTVA," & System.Environment.NewLine &
                "         f.FactureBrutTTC," & System.Environment.NewLine &
                "         f.FactureRemiseHT," & System.Environment.NewLine &
                "         f.FactureRemiseTVA," & System.Environment.NewLine &
                "         f.FactureRemiseTTC," & System.Environment.NewLine &
                "         f.FactureTotalHT," & System.Environment.NewLine &
                "         f.FactureTotalTVA," & System.Environment.NewLine &
                "         f.FactureTotalTTC," & System.Environment.NewLine &
                "         f.NbPaiements," & System.Environment.NewLine &
                "         f.DerniereDatePaiement," & System.Environment.NewLine &
                "         f.TotalPaye," & System.Environment.NewLine &
                "         f.ResteAPayer," & System.Environment.NewLine &
                "         c.CdTypeCotisation," & System.Environment.NewLine &
                "         c.Categorie," & System.Environment.NewLine &
                "         c.AdhEstElevage," & System.Environment.NewLine &
                "         c.NbBovins," & System.Environment.NewLine &
                "         c.NbPages," & System.Environment.NewLine &
                "         c.NbMvtPapier," & System.Environment.NewLine &
                "         c.NbMvtElectronique," & System.Environment.NewLine &
                "         c.NbMvtIgnore" & System.Environment.NewLine &
                "  FROM dbo.V_FAC_FACTURE f" & System.Environment.NewLine &
                "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation;")
        End Sub

        Private Sub ModificationProcedures()
            ' The parameter types follow the retyped columns, and TauxTVA is passed as a fraction,
            ' 0.200 for 20 %.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TARIF_ARTICLE" & System.Environment.NewLine &
                "       @MODE char(1)," & System.Environment.NewLine &
                "       @IdTarifArticle int OUTPUT," & System.Environment.NewLine &
                "       @CdOrganisme char(5)," & System.Environment.NewLine &
                "       @Libelle varchar(50)," & System.Environment.NewLine &
                "       @MontantUnitHT decimal(10,4)," & System.Environment.NewLine &
                "       @TauxTVA decimal(4,3)," & System.Environment.NewLine &
                "       @DtDebValidite datetime," & System.Environment.NewLine &
                "       @DtFinValidite datetime," & System.Environment.NewLine &
                "       @CdCategorie varchar(5)," & System.Environment.NewLine &
                "       @CdReference varchar(10)" & System.Environment.NewLine &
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
                "                    CdReference)" & System.Environment.NewLine &
                "            VALUES" & System.Environment.NewLine &
                "                   (@CdOrganisme," & System.Environment.NewLine &
                "                    @Libelle," & System.Environment.NewLine &
                "                    @MontantUnitHT," & System.Environment.NewLine &
                "                    @TauxTVA," & System.Environment.NewLine &
                "                    @DtDebValidite," & System.Environment.NewLine &
                "                    @DtFinValidite," & System.Environment.NewLine &
                "                    @CdCategorie," & System.Environment.NewLine &
                "                    @CdReference);" & System.Environment.NewLine &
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
                "                CdReference=@CdReference" & System.Environment.NewLine &
                "            WHERE IdTarifArticle=@IdTarifArticle;" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='D')" & System.Environment.NewLine &
                "            DELETE FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
                "            WHERE IdTarifArticle = @IdTarifArticle;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' @TauxRemise is required: the column is NOT NULL, so NULL on 'I' or 'U' makes the
            ' statement fail. Pass 0 for no discount.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_ARTICLE" & System.Environment.NewLine &
                "       @MODE char(1)," & System.Environment.NewLine &
                "       @IdArticle int OUTPUT," & System.Environment.NewLine &
                "       @CdFacture int," & System.Environment.NewLine &
                "       @NbElement decimal(8,2)," & System.Environment.NewLine &
                "       @CdTarifArticle int," & System.Environment.NewLine &
                "       @Observations varchar(255)," & System.Environment.NewLine &
                "       @TauxRemise decimal(5,4)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     IF (@MODE='I')" & System.Environment.NewLine &
                "            BEGIN" & System.Environment.NewLine &
                "            INSERT INTO dbo.FAC_ARTICLE" & System.Environment.NewLine &
                "                   (CdFacture," & System.Environment.NewLine &
                "                    NbElement," & System.Environment.NewLine &
                "                    CdTarifArticle," & System.Environment.NewLine &
                "                    Observations," & System.Environment.NewLine &
                "                    TauxRemise)" & System.Environment.NewLine &
                "            VALUES" & System.Environment.NewLine &
                "                   (@CdFacture," & System.Environment.NewLine &
                "                    @NbElement," & System.Environment.NewLine &
                "                    @CdTarifArticle," & System.Environment.NewLine &
                "                    @Observations," & System.Environment.NewLine &
                "                    @TauxRemise);" & System.Environment.NewLine &
                "            SET @IdArticle = SCOPE_IDENTITY();" & System.Environment.NewLine &
                "            END" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='U')" & System.Environment.NewLine &
                "            UPDATE dbo.FAC_ARTICLE" & System.Environment.NewLine &
                "            SET CdFacture=@CdFacture," & System.Environment.NewLine &
                "                NbElement=@NbElement," & System.Environment.NewLine &
                "                CdTarifArticle=@CdTarifArticle," & System.Environment.NewLine &
                "                Observations=@Observations," & System.Environment.NewLine &
                "                TauxRemise=@TauxRemise" & System.Environment.NewLine &
                "            WHERE IdArticle=@IdArticle;" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='D')" & System.Environment.NewLine &
                "            DELETE FROM dbo.FAC_ARTICLE" & System.Environment.NewLine &
                "            WHERE IdArticle = @IdArticle;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' The same rule as Action_FAC_ARTICLE applies: @TauxRemise must be non-NULL, and 0
            ' means no discount.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_ARTICLE" & System.Environment.NewLine &
                "       @MODE char(1)," & System.Environment.NewLine &
                "       @IdArticleCommande int OUTPUT," & System.Environment.NewLine &
                "       @CdCommande int," & System.Environment.NewLine &
                "       @NbElement decimal(8,2)," & System.Environment.NewLine &
                "       @CdTarifArticle int," & System.Environment.NewLine &
                "       @Observations varchar(255)," & System.Environment.NewLine &
                "       @TauxRemise decimal(5,4)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     IF (@MODE='I')" & System.Environment.NewLine &
                "            BEGIN" & System.Environment.NewLine &
                "            INSERT INTO dbo.FAC_CDE_ARTICLE" & System.Environment.NewLine &
                "                   (CdCommande," & System.Environment.NewLine &
                "                    NbElement," & System.Environment.NewLine &
                "                    CdTarifArticle," & System.Environment.NewLine &
                "                    Observations," & System.Environment.NewLine &
                "                    TauxRemise)" & System.Environment.NewLine &
                "            VALUES" & System.Environment.NewLine &
                "                   (@CdCommande," & System.Environment.NewLine &
                "                    @NbElement," & System.Environment.NewLine &
                "                    @CdTarifArticle," & System.Environment.NewLine &
                "                    @Observations," & System.Environment.NewLine &
                "                    @TauxRemise);" & System.Environment.NewLine &
                "            SET @IdArticleCommande = SCOPE_IDENTITY();" & System.Environment.NewLine &
                "            END" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='U')" & System.Environment.NewLine &
                "            UPDATE dbo.FAC_CDE_ARTICLE" & System.Environment.NewLine &
                "            SET CdCommande=@CdCommande," & System.Environment.NewLine &
                "                NbElement=@NbElement," & System.Environment.NewLine &
                "                CdTarifArticle=@CdTarifArticle," & System.Environment.NewLine &
                "                Observations=@Observations," & System.Environment.NewLine &
                "                TauxRemise=@TauxRemise" & System.Environment.NewLine &
                "            WHERE IdArticleCommande=@IdArticleCommande;" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='D')" & System.Environment.NewLine &
                "            DELETE FROM dbo.FAC_CDE_ARTICLE" & System.Environment.NewLine &
                "            WHERE IdArticleCommande = @IdArticleCommande;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' @MontantPaye is decimal(8,2) like the column, so a value with more decimals is
            ' rounded when passed: 43.9649 becomes 43.96, the value the correction in MajDivers
            ' also stores. An invoice's first payment moves it in V_FAC_FACTURE_BILAN from the
            ' articles-only branch to the articles-and-payments branch. Its NbPaiements becomes 1,
            ' and V_FAC_A_FACTURER stops listing it.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_PAIEMENT" & System.Environment.NewLine &
                "       @MODE char(1)," & System.Environment.NewLine &
                "       @IdPaiement int OUTPUT," & System.Environment.NewLine &
                "       @CdFacture int," & System.Environment.NewLine &
                "       @DtPaiement datetime," & System.Environment.NewLine &
                "       @MontantPaye decimal(8,2)," & System.Environment.NewLine &
                "       @CdTypePaiement char(1)," & System.Environment.NewLine &
                "       @DtValidation datetime," & System.Environment.NewLine &
                "       @CdTypeValidation char(1)," & System.Environment.NewLine &
                "       @CdBordereau int," & System.Environment.NewLine &
                "       @Detail varchar(50)," & System.Environment.NewLine &
                "       @EstAutomatique bit" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     IF (@MODE='I')" & System.Environment.NewLine &
                "            BEGIN" & System.Environment.NewLine &
                "            INSERT INTO dbo.FAC_PAIEMENT" & System.Environment.NewLine &
                "                   (CdFacture," & System.Environment.NewLine &
                "                    DtPaiement," & System.Environment.NewLine &
                "                    MontantPaye," & System.Environment.NewLine &
                "                    CdTypePaiement," & System.Environment.NewLine &
                "                    DtValidation," & System.Environment.NewLine &
                "                    CdTypeValidation," & System.Environment.NewLine &
                "                    CdBordereau," & System.Environment.NewLine &
                "                    Detail," & System.Environment.NewLine &
                "                    EstAutomatique)" & System.Environment.NewLine &
                "            VALUES" & System.Environment.NewLine &
                "                   (@CdFacture," & System.Environment.NewLine &
                "                    @DtPaiement," & System.Environment.NewLine &
                "                    @MontantPaye," & System.Environment.NewLine &
                "                    @CdTypePaiement," & System.Environment.NewLine &
                "                    @DtValidation," & System.Environment.NewLine &
                "                    @CdTypeValidation," & System.Environment.NewLine &
                "                    @CdBordereau," & System.Environment.NewLine &
                "                    @Detail," & System.Environment.NewLine &
                "                    @EstAutomatique);" & System.Environment.NewLine &
                "            SET @IdPaiement = SCOPE_IDENTITY();" & System.Environment.NewLine &
                "            END" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='U')" & System.Environment.NewLine &
                "            UPDATE dbo.FAC_PAIEMENT" & System.Environment.NewLine &
                "            SET CdFacture=@CdFacture," & System.Environment.NewLine &
                "                DtPaiement=@DtPaiement," & System.Environment.NewLine &
                "                MontantPaye=@MontantPaye," & System.Environment.NewLine &
                "                CdTypePaiement=@CdTypePaiement," & System.Environment.NewLine &
                "                DtValidation=@DtValidation," & System.Environment.NewLine &
                "                CdTypeValidation=@CdTypeValidation," & System.Environment.NewLine &
                "                CdBordereau=@CdBordereau," & System.Environment.NewLine &
                "                Detail=@Detail," & System.Environment.NewLine &
                "                EstAutomatique=@EstAutomatique" & System.Environment.NewLine &
                "            WHERE IdPaiement=@IdPaiement;" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='D')" & System.Environment.NewLine &
                "            DELETE FROM dbo.FAC_PAIEMENT" & System.Environment.NewLine &
                "            WHERE IdPaiement = @IdPaiement;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' The cotisation fields dropped from FAC_FACTURE are no longer parameters. An invoice
            ' reaches its details through @CdComplCotisation, which must be NULL or an existing
            ' IdComplCotisation because of FAC_FACTURE_fk6.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & System.Environment.NewLine &
                "       @MODE char(1)," & System.Environment.NewLine &
                "       @IdFacture int OUTPUT," & System.Environment.NewLine &
                "       @TypeTiers int," & System.Environment.NewLine &
                "       @CpTiers char(2)," & System.Environment.NewLine &
                "       @NumTiers char(8)," & System.Environment.NewLine &
                "       @Annee char(2)," & System.Environment.NewLine &
                "       @NumOrdre smallint," & System.Environment.NewLine &
                "       @Civilite varchar(4)," & System.Environment.NewLine &
                "       @Nom varchar(30)," & System.Environment.NewLine &
                "       @Adresse varchar(30)," & System.Environment.NewLine &
                "       @Adresse2 varchar(30)," & System.Environment.NewLine &
                "       @CodePostal char(5)," & System.Environment.NewLine &
                "       @Ville varchar(30)," & System.Environment.NewLine &
                "       @CdOrganisme char(5)," & System.Environment.NewLine &
                "       @DtCreation datetime," & System.Environment.NewLine &
                "       @UserCreation varchar(10)," & System.Environment.NewLine &
                "       @OrigineCreation char(1)," & System.Environment.NewLine &
                "       @DtMiseEnFact datetime," & System.Environment.NewLine &
                "       @CdDemandeFact int," & System.Environment.NewLine &
                "       @DtLimitePaiement datetime," & System.Environment.NewLine &
                "       @DtTitre datetime," & System.Environment.NewLine &
                "       @NumTitre smallint," & System.Environment.NewLine &
                "       @AnneeTitre varchar(2)," & System.Environment.NewLine &
                "       @Annule bit," & System.Environment.NewLine &
                "       @Statut char(2)," & System.Environment.NewLine &
                "       @DtAnnulation datetime," & System.Environment.NewLine &
                "       @MotifAnnulation varchar(50)," & System.Environment.NewLine &
                "       @UserAnnulation varchar(10)," & System.Environment.NewLine &
                "       @SectCL varchar(3)," & System.Environment.NewLine &
                "       @CdComplCotisation int," & System.Environment.NewLine &
                "       @TypeFacture char(1)," & System.Environment.NewLine &
                "       @CdCommande int," & System.Environment.NewLine &
                "       @CdPrestation int," & System.Environment.NewLine &
                "       @CdLotPaiements int," & System.Environment.NewLine &
                "       @OrdreLotPaiements smallint," & System.Environment.NewLine &
                "       @MoisCL varchar(6)," & System.Environment.NewLine &
                "       @Observations varchar(255)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     IF (@MODE='I')" & System.Environment.NewLine &
                "            BEGIN" & System.Environment.NewLine &
                "            INSERT INTO dbo.FAC_FACTURE" & System.Environment.NewLine &
                "                   (TypeTiers," & System.Environment.NewLine &
                "                    CpTiers," & System.Environment.NewLine &
                "                    NumTiers," & System.Environment.NewLine &
                "                    Annee," & System.Environment.NewLine &
                "                    NumOrdre," & System.Environment.NewLine &
                "                    Civilite," & System.Environment.NewLine &
                "                    Nom," & System.Environment.NewLine &
                "                    Adresse," & System.Environment.NewLine &
                "                    Adresse2," & System.Environment.NewLine &
                "                    CodePostal," & System.Environment.NewLine &
                "                    Ville," & System.Environment.NewLine &
                "                    CdOrganisme," & System.Environment.NewLine &
                "                    DtCreation," & System.Environment.NewLine &
                "                    UserCreation," & System.Environment.NewLine &
                "                    OrigineCreation," & System.Environment.NewLine &
                "                    DtMiseEnFact," & System.Environment.NewLine &
                "                    CdDemandeFact," & System.Environment.NewLine &
                "                    DtLimitePaiement," & System.Environment.NewLine &
                "                    DtTitre," & System.Environment.NewLine &
                "                    NumTitre," & System.Environment.NewLine &
                "                    AnneeTitre," & System.Environment.NewLine &
                "                    Annule," & System.Environment.NewLine &
                "                    Statut," & System.Environment.NewLine &
                "                    DtAnnulation," & System.Environment.NewLine &
                "                    MotifAnnulation," & System.Environment.NewLine &
                "                    UserAnnulation," & System.Environment.NewLine &
                "                    SectCL," & System.Environment.NewLine &
                "                    CdComplCotisation," & System.Environment.NewLine &
                "                    TypeFacture," & System.Environment.NewLine &
                "                    CdCommande," & System.Environment.NewLine &
                "                    CdPrestation," & System.Environment.NewLine &
                "                    CdLotPaiements," & System.Environment.NewLine &
                "                    OrdreLotPaiements," & System.Environment.NewLine &
                "                    MoisCL," & System.Environment.NewLine &
                "                    Observations)" & System.Environment.NewLine &
                "            VALUES" & System.Environment.NewLine &
                "                   (@TypeTiers," & System.Environment.NewLine &
                "                    @CpTiers," & System.Environment.NewLine &
                "                    @NumTiers," & System.Environment.NewLine &
                "                    @Annee," & System.Environment.NewLine &
                "                    @NumOrdre," & System.Environment.NewLine &
                "                    @Civilite," & System.Environment.NewLine &
                "                    @Nom," & System.Environment.NewLine &
                "                    @Adresse," & System.Environment.NewLine &
                "                    @Adresse2," & System.Environment.NewLine &
                "                    @CodePostal," & System.Environment.NewLine &
                "                    @Ville," & System.Environment.NewLine &
                "                    @CdOrganisme," & System.Environment.NewLine &
                "                    @DtCreation," & System.Environment.NewLine &
                "                    @UserCreation," & System.Environment.NewLine &
                "                    @OrigineCreation," & System.Environment.NewLine &
                "                    @DtMiseEnFact," & System.Environment.NewLine &
                "                    @CdDemandeFact," & System.Environment.NewLine &
                "                    @DtLimitePaiement," & System.Environment.NewLine &
                "                    @DtTitre," & System.Environment.NewLine &
                "                    @NumTitre," & System.Environment.NewLine &
                "                    @AnneeTitre," & System.Environment.NewLine &
                "                    @Annule," & System.Environment.NewLine &
                "                    @Statut," & System.Environment.NewLine &
                "                    @DtAnnulation," & System.Environment.NewLine &
                "                    @MotifAnnulation," & System.Environment.NewLine &
                "                    @UserAnnulation," & System.Environment.NewLine &
                "                    @SectCL," & System.Environment.NewLine &
                "                    @CdComplCotisation," & System.Environment.NewLine &
                "                    @TypeFacture," & System.Environment.NewLine &
                "                    @CdCommande," & System.Environment.NewLine &
                "                    @CdPrestation," & System.Environment.NewLine &
                "                    @CdLotPaiements," & System.Environment.NewLine &
                "                    @OrdreLotPaiements," & System.Environment.NewLine &
                "                    @MoisCL," & System.Environment.NewLine &
                "                    @Observations);" & System.Environment.NewLine &
                "            SET @IdFacture = SCOPE_IDENTITY();" & System.Environment.NewLine &
                "            END" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='U')" & System.Environment.NewLine &
                "            UPDATE dbo.FAC_FACTURE" & System.Environment.NewLine &
                "            SET TypeTiers=@TypeTiers," & System.Environment.NewLine &
                "                CpTiers=@CpTiers," & System.Environment.NewLine &
                "                NumTiers=@NumTiers," & System.Environment.NewLine &
                "                Annee=@Annee," & System.Environment.NewLine &
                "                NumOrdre=@NumOrdre," & System.Environment.NewLine &
                "                Civilite=@Civilite," & System.Environment.NewLine &
                "                Nom=@Nom," & System.Environment.NewLine &
                "                Adresse=@Adresse," & System.Environment.NewLine &
                "                Adresse2=@Adresse2," & System.Environment.NewLine &
                "                CodePostal=@CodePostal," & System.Environment.NewLine &
                "                Ville=@Ville," & System.Environment.NewLine &
                "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                "                DtCreation=@DtCreation," & System.Environment.NewLine &
                "                UserCreation=@UserCreation," & System.Environment.NewLine &
                "                OrigineCreation=@OrigineCreation," & System.Environment.NewLine &
                "                DtMiseEnFact=@DtMiseEnFact," & System.Environment.NewLine &
                "                CdDemandeFact=@CdDemandeFact," & System.Environment.NewLine &
                "                DtLimitePaiement=@DtLimitePaiement," & System.Environment.NewLine &
                "                DtTitre=@DtTitre," & System.Environment.NewLine &
                "                NumTitre=@NumTitre," & System.Environment.NewLine &
                "                AnneeTitre=@AnneeTitre," & System.Environment.NewLine &
                "                Annule=@Annule," & System.Environment.NewLine &
                "                Statut=@Statut," & System.Environment.NewLine &
                "                DtAnnulation=@DtAnnulation," & System.Environment.NewLine &
                "                MotifAnnulation=@MotifAnnulation," & System.Environment.NewLine &
                "                UserAnnulation=@UserAnnulation," & System.Environment.NewLine &
                "                SectCL=@SectCL," & System.Environment.NewLine &
                "                CdComplCotisation=@CdComplCotisation," & System.Environment.NewLine &
                "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
                "                CdCommande=@CdCommande," & System.Environment.NewLine &
                "                CdPrestation=@CdPrestation," & System.Environment.NewLine &
                "                CdLotPaiements=@CdLotPaiements," & System.Environment.NewLine &
                "                OrdreLotPaiements=@OrdreLotPaiements," & System.Environment.NewLine &
                "                MoisCL=@MoisCL," & System.Environment.NewLine &
                "                Observations=@Observations" & System.Environment.NewLine &
                "            WHERE IdFacture=@IdFacture;" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='D')" & System.Environment.NewLine &
                "            DELETE FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                "            WHERE IdFacture = @IdFacture;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' The Avec* flags are NOT NULL, so they must be passed as 0 or 1 on 'I' and 'U';
            ' @QuantiteRemise may be NULL. Mode 'D' fails while an invoice still points to the
            ' row.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & System.Environment.NewLine &
                "       @MODE char(1)," & System.Environment.NewLine &
                "       @IdComplCotisation int OUTPUT," & System.Environment.NewLine &
                "       @CpTiers char(2)," & System.Environment.NewLine &
                "       @NumTiers char(8)," & System.Environment.NewLine &
                "       @TypeTiers int," & System.Environment.NewLine &
                "       @CdAnnee char(2)," & System.Environment.NewLine &
                "       @CdOrganisme char(5)," & System.Environment.NewLine &
                "       @CdTypeCotisation int," & System.Environment.NewLine &
                "       @TypeFacture char(1)," & System.Environment.NewLine &
                "       @DtCreation datetime," & System.Environment.NewLine &
                "       @Commentaire varchar(255)," & System.Environment.NewLine &
                "       @Categorie varchar(4)," & System.Environment.NewLine &
                "       @AdhEstElevage bit," & System.Environment.NewLine &
                "       @SectCL varchar(3)," & System.Environment.NewLine &
                "       @DtEditLivreBovin datetime," & System.Environment.NewLine &
                "       @NbBovins smallint," & System.Environment.NewLine &
                "       @NbPages tinyint," & System.Environment.NewLine &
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
                "       @AvecPartCaisseSolidarite bit" & System.Environment.NewLine &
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
                "                    AdhEstElevage," & System.Environment.NewLine &
                "                    SectCL," & System.Environment.NewLine &
                "                    DtEditLivreBovin," & System.Environment.NewLine &
                "                    NbBovins," & System.Environment.NewLine &
                "                    NbPages," & System.Environment.NewLine &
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
                "                    AvecPartCaisseSolidarite)" & System.Environment.NewLine &
                "            VALUES" & System.Environment.NewLine &
                "                   (@CpTiers," & System.Environment.NewLine &
                "                    @NumTiers," & System.Environment.NewLine &
                "                    @TypeTiers," & System.Environment.NewLine &
                "                    @CdAnnee," & System.Environment.NewLine &
                "                    @CdOrganisme," & System.Environment.NewLine &
                "                    @CdTypeCotisation," & System.Environment.NewLine &
                "                    @TypeFacture," & System.Environment.NewLine &
                "                    @DtCreation," & System.Environment.NewLine &
                "                    @Commentaire," & System.Environment.NewLine &
                "                    @Categorie," & System.Environment.NewLine &
                "                    @AdhEstElevage," & System.Environment.NewLine &
                "                    @SectCL," & System.Environment.NewLine &
                "                    @DtEditLivreBovin," & System.Environment.NewLine &
                "                    @NbBovins," & System.Environment.NewLine &
                "                    @NbPages," & System.Environment.NewLine &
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
                "                    @AvecPartCaisseSolidarite);" & System.Environment.NewLine &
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
                "                DtCreation=@DtCreation," & System.Environment.NewLine &
                "                Commentaire=@Commentaire," & System.Environment.NewLine &
                "                Categorie=@Categorie," & System.Environment.NewLine &
                "                AdhEstElevage=@AdhEstElevage," & System.Environment.NewLine &
                "                SectCL=@SectCL," & System.Environment.NewLine &
                "                DtEditLivreBovin=@DtEditLivreBovin," & System.Environment.NewLine &
                "                NbBovins=@NbBovins," & System.Environment.NewLine &
                "                NbPages=@NbPages," & System.Environment.NewLine &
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
                "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite" & System.Environment.NewLine &
                "            WHERE IdComplCotisation=@IdComplCotisation;" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='D')" & System.Environment.NewLine &
                "            DELETE FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                "            WHERE IdComplCotisation = @IdComplCotisation;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' The filter is on the primary key, so one row comes back, or none for an unknown id.
            ' SELECT * returns every column, including DtEditLivreBovin, SectCL and the Avec*
            ' flags, which V_FAC_FACTURE_COTISATION does not return.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_COMPL_COTISATION" & System.Environment.NewLine &
                "       @IdComplCotisation int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     SELECT *" & System.Environment.NewLine &
                "     FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                "     WHERE IdComplCotisation=@IdComplCotisation" & System.Environment.NewLine &
                "END")
            ' CdAnnee is char(2), so DESC orders the two-digit codes as text, for example '08'
            ' before '07'.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_Tiers" & System.Environment.NewLine &
                "       @CpTiers char(2)," & System.Environment.NewLine &
                "       @NumTiers char(8)," & System.Environment.NewLine &
                "       @TypeTiers int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     SELECT *" & System.Environment.NewLine &
                "     FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                "     WHERE ((CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (TypeTiers=@TypeTiers))" & System.Environment.NewLine &
                "     ORDER BY CdAnnee DESC" & System.Environment.NewLine &
                "END")
            ' Both values are compared with =, so unlike @CdOrganisme in sp_liste_cotisation, no
            ' LIKE pattern applies here. Rows come back ordered by NumTiers as text. Rows that
            ' share a NumTiers, for instance under different CpTiers, have no set order among
            ' themselves.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_OrganismeAnnee" & System.Environment.NewLine &
                "       @CdOrganisme char(5)," & System.Environment.NewLine &
                "       @CdAnnee char(2)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     SELECT *" & System.Environment.NewLine &
                "     FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                "     WHERE ((CdOrganisme=@CdOrganisme) AND (CdAnnee=@CdAnnee))" & System.Environment.NewLine &
                "     ORDER BY NumTiers ASC" & System.Environment.NewLine &
                "END")
            ' With ANSI_NULLS on, CdTypeCotisation=NULL is never true, so passing NULL returns
            ' nothing. Rows from the migration, which all have no type, cannot be listed through
            ' this procedure.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_TypeCotisation" & System.Environment.NewLine &
                "       @CdTypeCotisation int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     SELECT *" & System.Environment.NewLine &
                "     FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                "     WHERE CdTypeCotisation=@CdTypeCotisation" & System.Environment.NewLine &
                "     ORDER BY NumTiers ASC" & System.Environment.NewLine &
                "END")

            ' Each Test flag switches its filter on; with the flag at 0 the matching Est value is
            ' ignored. @CdPrestation at 0 or below means every prestation. @CdOrganisme is matched
            ' with LIKE, so a pattern such as '%' selects every organisme. With @TestPaye=1, paid
            ' means ResteAPayer exactly 0 and unpaid means above 0, so an invoice with a negative
            ' balance matches neither. If no Adh flag is set, nothing is returned. Only
            ' FAC_FACTURE columns come back, ordered by NumOrdre.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_liste_cotisation" & System.Environment.NewLine &
                "       @Annee char(2)," & System.Environment.NewLine &
                "       @CdPrestation int," & System.Environment.NewLine &
                "       @CdOrganisme varchar(5)," & System.Environment.NewLine &
                "       @TestMiseEnFact bit," & System.Environment.NewLine &
                "       @EstMiseEnFact bit," & System.Environment.NewLine &
                "       @TestDemandeFact bit," & System.Environment.NewLine &
                "       @EstDemandeFact bit," & System.Environment.NewLine &
                "       @TestAnnule bit," & System.Environment.NewLine &
                "       @EstAnnule bit," & System.Environment.NewLine &
                "       @TestPaye bit," & System.Environment.NewLine &
                "       @EstPaye bit," & System.Environment.NewLine &
                "       @AdhHCP bit," & System.Environment.NewLine &
                "       @AdhCPL bit," & System.Environment.NewLine &
                "       @AdhCPV bit," & System.Environment.NewLine &
                "       @AdhCPLV bit" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "     WITH" & System.Environment.NewLine &
                "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & System.Environment.NewLine &
                "     AS (" & System.Environment.NewLine &
                "         SELECT IdFacture," & System.Environment.NewLine &
                "                Annule," & System.Environment.NewLine &
                "                Categorie," & System.Environment.NewLine &
                "                DtMiseEnFact," & System.Environment.NewLine &
                "                CdDemandeFact," & System.Environment.NewLine &
                "                ResteAPayer" & System.Environment.NewLine &
                "         FROM dbo.V_FAC_FACTURE_COTISATION" & System.Environment.NewLine &
                "         WHERE (" & System.Environment.NewLine &
                "                (Annee=@Annee)" & System.Environment.NewLine &
                "                AND" & System.Environment.NewLine &
                "                (" & System.Environment.NewLine &
                "                 ((CdPrestation=@CdPrestation) AND (@CdPrestation>0)) /* Un type de cotisation en particulier */" & System.Environment.NewLine &
                "                 OR" & System.Environment.NewLine &
                "                 (@CdPrestation<=0) /* Tout type de cotisation */" & System.Environment.NewLine &
                "                )" & System.Environment.NewLine &
                "                AND" & System.Environment.NewLine &
                "                (CdOrganisme like @CdOrganisme)" & System.Environment.NewLine &
                "               )" & System.Environment.NewLine &
                "        )," & System.Environment.NewLine &
                "     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */" & System.Environment.NewLine &
                "     AS (" & System.Environment.NewLine &
                "         SELECT *" & System.Environment.NewLine &
                "         FROM tmpListeCot" & System.Environment.NewLine &
                "         WHERE ((@TestAnnule=1) AND (Annule=@EstAnnule))" & System.Environment.NewLine &
                "               OR" & System.Environment.NewLine &
                "               (@TestAnnule=0)" & System.Environment.NewLine &
                "        )," & System.Environment.NewLine &
                "     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */" & System.Environment.NewLine &
                "     AS (" & System.Environment.NewLine &
                "         SELECT *" & System.Environment.NewLine &
                "         FROM tmpFiltreAnnule" & System.Environment.NewLine &
                "         WHERE (" & System.Environment.NewLine &
                "                (@TestMiseEnFact=1)" & System.Environment.NewLine &
                "                AND" & System.Environment.NewLine &
                "                (" & System.Environment.NewLine &
                "                 ((@EstMiseEnFact=1) AND (DtMiseEnFact is not null))" & System.Environment.NewLine &
                "                 OR" & System.Environment.NewLine &
                "                 ((@EstMiseEnFact=0) AND (DtMiseEnFact is null))" & System.Environment.NewLine &
                "                )" & System.Environment.NewLine &
                "               )" & System.Environment.NewLine &
                "               OR" & System.Environment.NewLine &
                "               (@TestMiseEnFact=0)" & System.Environment.NewLine &
                "        )," & System.Environment.NewLine &
                "     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */" & System.Environment.NewLine &
                "     AS (" & System.Environment.NewLine &
                "         SELECT *" & System.Environment.NewLine &
                "         FROM tmpFiltreMiseEnFact" & System.Environment.NewLine &
                "         WHERE (" & System.Environment.NewLine &
                "                (@TestDemandeFact=1)" & System.Environment.NewLine &
                "                AND" & System.Environment.NewLine &
                "                (" & System.Environment.NewLine &
                "                 ((@EstDemandeFact=1) AND (CdDemandeFact is not null))" & System.Environment.NewLine &
                "                 OR" & System.Environment.NewLine &
                "                 ((@EstDemandeFact=0) AND (CdDemandeFact is null))" & System.Environment.NewLine &
                "                )" & System.Environment.NewLine &
                "               )" & System.Environment.NewLine &
                "               OR" & System.Environment.NewLine &
                "               (@TestDemandeFact=0)" & System.Environment.NewLine &
                "        )," & System.Environment.NewLine &
                "     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */" & System.Environment.NewLine &
                "     AS (" & System.Environment.NewLine &
                "         SELECT *" & System.Environment.NewLine &
                "         FROM tmpFiltreDemFact" & System.Environment.NewLine &
                "         WHERE (" & System.Environment.NewLine &
                "                (@TestPaye=1)" & System.Environment.NewLine &
                "                AND" & System.Environment.NewLine &
                "                (" & System.Environment.NewLine &
                "                 ((@EstPaye=1) AND (ResteAPayer=0))" & System.Environment.NewLine &
                "                 OR" & System.Environment.NewLine &
                "                 ((@EstPaye=0) AND (ResteAPayer>0))" & System.Environment.NewLine &
                "                )" & System.Environment.NewLine &
                "               )" & System.Environment.NewLine &
                "               OR" & System.Environment.NewLine &
                "               (@TestPaye=0)" & System.Environment.NewLine &
                "        )," & System.Environment.NewLine &
                "     tmp_FiltreCategorie /* Filtrage des catégories */" & System.Environment.NewLine &
                "     AS (" & System.Environment.NewLine &
                "         SELECT tmpFiltrePaye.*" & System.Environment.NewLine &
                "         FROM tmpFiltrePaye" & System.Environment.NewLine &
                "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & System.Environment.NewLine &
                "               OR" & System.Environment.NewLine &
                "               ((Categorie='CPV') AND (@AdhCPV=1))" & System.Environment.NewLine &
                "               OR" & System.Environment.NewLine &
                "               ((Categorie='HCP') AND (@AdhHCP=1))" & System.Environment.NewLine &
                "               OR" & System.Environment.NewLine &
                "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & System.Environment.NewLine &
                "        )" & System.Environment.NewLine & System.Environment.NewLine &
                "     /* Renvoi des résultats selon les critères */" & System.Environment.NewLine &
                "     SELECT dbo.FAC_FACTURE.*" & System.Environment.NewLine &
                "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                "     INNER JOIN tmp_FiltreCategorie" & System.Environment.NewLine &
                "     ON (tmp_FiltreCategorie.IdFacture = dbo.FAC_FACTURE.IdFacture)" & System.Environment.NewLine &
                "     ORDER BY dbo.FAC_FACTURE.NumOrdre ASC;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' FAC_FACTURE.CdComplCotisation is not unique, so several invoices can come back for
            ' one complement row.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_FACTURE_ComplCotisation" & System.Environment.NewLine &
                "       @CdComplCotisation int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     SELECT *" & System.Environment.NewLine &
                "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                "     WHERE CdComplCotisation=@CdComplCotisation" & System.Environment.NewLine &
                "END")
            ' MinNbBovins, MaxNbBovins and TauxMinRemiseNotifElectronique may be NULL; the table
            ' requires every other value.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "       @MODE char(1)," & System.Environment.NewLine &
                "       @IdTypeCotisation int OUTPUT," & System.Environment.NewLine &
                "       @CdCampagne char(2)," & System.Environment.NewLine &
                "       @Espece char(2)," & System.Environment.NewLine &
                "       @CdOrganisme char(5)," & System.Environment.NewLine &
                "       @CdPrestation int," & System.Environment.NewLine &
                "       @TauxMinRemiseNotifElectronique int," & System.Environment.NewLine &
                "       @AvecRemiseNotifElectronique bit," & System.Environment.NewLine &
                "       @MinNbBovins int," & System.Environment.NewLine &
                "       @MaxNbBovins int," & System.Environment.NewLine &
                "       @Libelle varchar(100)," & System.Environment.NewLine &
                "       @ModeSelection varchar(4)," & System.Environment.NewLine &
                "       @DepartementSelection varchar(2)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     IF (@MODE='I')" & System.Environment.NewLine &
                "            BEGIN" & System.Environment.NewLine &
                "            INSERT INTO dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "                   (CdCampagne," & System.Environment.NewLine &
                "                    Espece," & System.Environment.NewLine &
                "                    CdOrganisme," & System.Environment.NewLine &
                "                    CdPrestation," & System.Environment.NewLine &
                "                    TauxMinRemiseNotifElectronique," & System.Environment.NewLine &
                "                    AvecRemiseNotifElectronique," & System.Environment.NewLine &
                "                    MinNbBovins," & System.Environment.NewLine &
                "                    MaxNbBovins," & System.Environment.NewLine &
                "                    Libelle," & System.Environment.NewLine &
                "                    ModeSelection," & System.Environment.NewLine &
                "                    DepartementSelection)" & System.Environment.NewLine &
                "            VALUES" & System.Environment.NewLine &
                "                   (@CdCampagne," & System.Environment.NewLine &
                "                    @Espece," & System.Environment.NewLine &
                "                    @CdOrganisme," & System.Environment.NewLine &
                "                    @CdPrestation," & System.Environment.NewLine &
                "                    @TauxMinRemiseNotifElectronique," & System.Environment.NewLine &
                "                    @AvecRemiseNotifElectronique," & System.Environment.NewLine &
                "                    @MinNbBovins," & System.Environment.NewLine &
                "                    @MaxNbBovins," & System.Environment.NewLine &
                "                    @Libelle," & System.Environment.NewLine &
                "                    @ModeSelection," & System.Environment.NewLine &
                "                    @DepartementSelection)" & System.Environment.NewLine &
                "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & System.Environment.NewLine &
                "            END" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='U')" & System.Environment.NewLine &
                "            UPDATE dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "            SET CdCampagne=@CdCampagne," & System.Environment.NewLine &
                "                Espece=@Espece," & System.Environment.NewLine &
                "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                "                CdPrestation=@CdPrestation," & System.Environment.NewLine &
                "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & System.Environment.NewLine &
                "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & System.Environment.NewLine &
                "                MinNbBovins=@MinNbBovins," & System.Environment.NewLine &
                "                MaxNbBovins=@MaxNbBovins," & System.Environment.NewLine &
                "                Libelle=@Libelle," & System.Environment.NewLine &
                "                ModeSelection=@ModeSelection," & System.Environment.NewLine &
                "                DepartementSelection=@DepartementSelection" & System.Environment.NewLine &
                "            WHERE IdTypeCotisation=@IdTypeCotisation;" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='D')" & System.Environment.NewLine &
                "            DELETE FROM dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "            WHERE IdTypeCotisation = @IdTypeCotisation;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' IdTypeCotisation is the primary key, so this returns one row or none. Because of
            ' SELECT *, every column of FAC_TYPE_COTISATION is returned, whatever its column list
            ' holds.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "       @IdTypeCotisation int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     SELECT *" & System.Environment.NewLine &
                "     FROM dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "     WHERE IdTypeCotisation=@IdTypeCotisation" & System.Environment.NewLine &
                "END")
            ' All types come back ordered by organisme, then species, then campaign in descending
            ' text order, so under one organisme and species '09' comes before '08'. Types equal
            ' on all three keys come back in no set order.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TYPE_COTISATION_All" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     SELECT *" & System.Environment.NewLine &
                "     FROM dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "     ORDER BY CdOrganisme ASC, Espece ASC, CdCampagne DESC;" & System.Environment.NewLine &
                "END")
            ' There is no ORDER BY, so the order of the returned types is not defined. Both
            ' char(2) parameters are compared with =, so each must match exactly, apart from
            ' trailing spaces. Several types can come back, since nothing makes the pair unique.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TYPE_COTISATION_CampagneEspece" & System.Environment.NewLine &
                "       @CdCampagne char(2)," & System.Environment.NewLine &
                "       @Espece char(2)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     SELECT *" & System.Environment.NewLine &
                "     FROM dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "     WHERE ((CdCampagne=@CdCampagne) AND (Espece=@Espece));" & System.Environment.NewLine &
                "END")
            ' This counts the FAC_COMPL_COTISATION rows that use the type; 0 means no complement
            ' row refers to it.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getUsed_FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "       @CdTypeCotisation int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  DECLARE @Nb AS int;" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=(SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                "           WHERE CdTypeCotisation=@CdTypeCotisation);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT @Nb AS NbUsed;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
            ' This now adds references from FAC_TYPE_COTISATION. A result of 0 means none of the
            ' five tables refers to the prestation.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getUsed_FAC_PRESTATIONS" & System.Environment.NewLine &
                "       @CdPrestation int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  DECLARE @Nb AS int;" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=(SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                "           WHERE CdPrestation=@CdPrestation);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=@Nb + (SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_CDE_COMMANDE" & System.Environment.NewLine &
                "           WHERE CdPrestation=@CdPrestation);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=@Nb + (SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_BORDEREAU" & System.Environment.NewLine &
                "           WHERE CdPrestation=@CdPrestation);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=@Nb + (SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_RATT_COMPTES" & System.Environment.NewLine &
                "           WHERE CdPrestation=@CdPrestation);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=@Nb + (SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                "           WHERE CdPrestation=@CdPrestation);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT @Nb AS NbUsed;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' @QuantiteFixe may be NULL. @CdTypeCotisation and @CdTarifArticle must name existing
            ' rows, as the table's foreign keys require.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                   "       @MODE char(1)," & System.Environment.NewLine &
                   "       @IdTypeCotisationArticle int OUTPUT," & System.Environment.NewLine &
                   "       @CdTypeCotisation int," & System.Environment.NewLine &
                   "       @ModeDecompte varchar(4)," & System.Environment.NewLine &
                   "       @CdTarifArticle int," & System.Environment.NewLine &
                   "       @QuantiteFixe decimal(8, 2)" & System.Environment.NewLine &
                   "AS" & System.Environment.NewLine &
                   "BEGIN" & System.Environment.NewLine &
                   "     IF (@MODE='I')" & System.Environment.NewLine &
                   "            BEGIN" & System.Environment.NewLine &
                   "            INSERT INTO dbo.FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                   "                   (CdTypeCotisation," & System.Environment.NewLine &
                   "                    ModeDecompte," & System.Environment.NewLine &
                   "                    CdTarifArticle," & System.Environment.NewLine &
                   "                    QuantiteFixe)" & System.Environment.NewLine &
                   "            VALUES" & System.Environment.NewLine &
                   "                   (@CdTypeCotisation," & System.Environment.NewLine &
                   "                    @ModeDecompte," & System.Environment.NewLine &
                   "                    @CdTarifArticle," & System.Environment.NewLine &
                   "                    @QuantiteFixe);" & System.Environment.NewLine &
                   "            SET @IdTypeCotisationArticle = SCOPE_IDENTITY();" & System.Environment.NewLine &
                   "            END" & System.Environment.NewLine & System.Environment.NewLine &
                   "     IF (@MODE='U')" & System.Environment.NewLine &
                   "            UPDATE dbo.FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                   "            SET CdTypeCotisation=@CdTypeCotisation," & System.Environment.NewLine &
                   "                ModeDecompte=@ModeDecompte," & System.Environment.NewLine &
                   "                CdTarifArticle=@CdTarifArticle," & System.Environment.NewLine &
                   "                QuantiteFixe=@QuantiteFixe" & System.Environment.NewLine &
                   "            WHERE IdTypeCotisationArticle=@IdTypeCotisationArticle;" & System.Environment.NewLine & System.Environment.NewLine &
                   "     IF (@MODE='D')" & System.Environment.NewLine &
                   "            DELETE FROM dbo.FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                   "            WHERE IdTypeCotisationArticle = @IdTypeCotisationArticle;" & System.Environment.NewLine & System.Environment.NewLine &
                   "END")
            ' The filter is on the primary key, so this returns one article line or none.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                   "       @IdTypeCotisationArticle int" & System.Environment.NewLine &
                   "AS" & System.Environment.NewLine &
                   "BEGIN" & System.Environment.NewLine &
                   "     SELECT *" & System.Environment.NewLine &
                   "     FROM dbo.FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                   "     WHERE IdTypeCotisationArticle=@IdTypeCotisationArticle" & System.Environment.NewLine &
                   "END")
            ' This returns every line of one type with no ORDER BY, so the lines come in no set
            ' order. An unknown or NULL type returns an empty set.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                   "       @CdTypeCotisation int" & System.Environment.NewLine &
                   "AS" & System.Environment.NewLine &
                   "BEGIN" & System.Environment.NewLine &
                   "     SELECT *" & System.Environment.NewLine &
                   "     FROM dbo.FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                   "     WHERE CdTypeCotisation=@CdTypeCotisation;" & System.Environment.NewLine &
                   "END")

            ' This now adds uses from FAC_TYPE_COTIS_ARTICLES, whose foreign key to
            ' FAC_TARIF_ARTICLE blocks deleting a tarif article a contribution type still uses.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getused_FAC_TARIF_ARTICLE" & System.Environment.NewLine &
                "       @CdTarifArticle int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  DECLARE @Nb AS int;" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=(SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_ARTICLE" & System.Environment.NewLine &
                "           WHERE CdTarifArticle=@CdTarifArticle);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=@Nb + (SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_CDE_ARTICLE" & System.Environment.NewLine &
                "           WHERE CdTarifArticle=@CdTarifArticle);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SET @Nb=@Nb + (SELECT COUNT(*)" & System.Environment.NewLine &
                "           FROM dbo.FAC_TYPE_COTIS_ARTICLES" & System.Environment.NewLine &
                "           WHERE CdTarifArticle=@CdTarifArticle);" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT @Nb AS NbUsed;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")
        End Sub

    End Class
End Namespace
