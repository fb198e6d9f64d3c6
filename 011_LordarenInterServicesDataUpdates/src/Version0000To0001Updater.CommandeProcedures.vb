' Builds SQL text for stored procedures and one-off data corrections and passes each statement to
' the inherited Enqueue or EnqueueWithInfo method, so nothing runs against the database in this
' code. CreationProcedureStockee calls one helper per table, and each helper queues a write
' procedure named Action_ plus several read procedures. Every Action_ procedure takes a
' one-character @MODE that chooses insert, update or delete, and returns the row's identity
' through an OUTPUT parameter. NettoyageDonnees queues deletions and updates whose relative order
' matters. These are CREATE and not ALTER statements, so queuing a helper a second time produces a
' CREATE that SQL Server rejects because the name already exists.
Namespace Lordaren.InterServices.Data.Updates

    Partial Friend NotInheritable Class Version0000To0001Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Each call only queues statements, and no helper reads a value that another helper
        ''' produces. Reordering the calls therefore changes only the order in which the CREATE
        ''' statements are queued.
        ''' </summary>
        Private Sub CreationProcedureStockee()

            ' Each of the three helpers defined below queues procedures that read or write FAC_
            ' tables only.
            Me.sp_FAC_CDE_ARTICLE()
            Me.sp_FAC_CDE_COMMANDE()
            Me.sp_FAC_CDE_LOTCOMMANDES()
            Me.sp_FAC_EDI_HISTO()
            Me.sp_FAC_EDI_HISTO_SUIVI()
            Me.sp_FAC_ADH_PREL_AUTO()
            Me.sp_FAC_ARTICLE()
            Me.sp_FAC_BORDEREAU()
            Me.sp_FAC_DEMANDE_FACTURATION()
            Me.sp_FAC_FACTURE()
            Me.sp_FAC_LOTPAIEMENTS()
            Me.sp_FAC_PAIEMENT()
            Me.sp_FAC_VERSION_LISTE_COMPTA()
            Me.sp_V_FAC_EDI_HISTO()
            Me.sp_FAC_EDI_TYPEEDITION()
            Me.sp_FAC_CATEGORIE_ARTICLE()
            Me.sp_FAC_CATEGORIE_PRESTATIONS()
            Me.sp_FAC_COMPTES()
            Me.sp_FAC_PREL_AUTO_ECHEANCE()
            Me.sp_FAC_PRESTATIONS()
            Me.sp_FAC_RATT_COMPTES()
            Me.sp_FAC_REFERENCE_ARTICLE()
            Me.sp_FAC_TARIF_ARTICLE()

            Me.sp_REF_ORGANISME()
            Me.sp_REF_DIVERS()
            Me.sp_Divers()
            Me.sp_TIERS()

        End Sub

        ''' <summary>
        ''' Queues the corrections in the order written. It deletes FAC_EDI_HISTO rows whose
        ''' ExtLinkType is null, together with their FAC_EDI_HISTO_SUIVI rows, and removes seven
        ''' REF_DIVERS codes. It then copies SectCL from EDE.belterex.CL_UL onto year '08' orders,
        ''' and from those orders onto their invoices.
        ''' </summary>
        Private Sub NettoyageDonnees()
            ' The SUIVI rows are found only by joining them to parent FAC_EDI_HISTO rows whose
            ' ExtLinkType is null, so this delete must be queued before the parent delete. If the
            ' parents were deleted first, the join would match nothing and their SUIVI rows would
            ' remain.
            Me.Enqueue("DELETE dbo.FAC_EDI_HISTO_SUIVI FROM dbo.FAC_EDI_HISTO INNER JOIN dbo.FAC_EDI_HISTO_SUIVI ON dbo.FAC_EDI_HISTO.IdEditHisto = dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto WHERE dbo.FAC_EDI_HISTO.ExtLinkType Is Null;")
            ' Only rows whose ExtLinkType is null are removed. Every row that holds a value is
            ' kept, and so are its SUIVI rows.
            Me.Enqueue("DELETE FROM dbo.FAC_EDI_HISTO WHERE dbo.FAC_EDI_HISTO.ExtLinkType Is Null;")
            ' Each code is removed by its own statement. A code with no matching row deletes
            ' nothing and raises no error, so these statements can run against data that is
            ' already clean.
            Me.Enqueue("DELETE FROM dbo.REF_DIVERS WHERE dbo.REF_DIVERS.CodeRef = 'ARSEDI';")
            Me.Enqueue("DELETE FROM dbo.REF_DIVERS WHERE dbo.REF_DIVERS.CodeRef = 'ENCOFI';")
            Me.Enqueue("DELETE FROM dbo.REF_DIVERS WHERE dbo.REF_DIVERS.CodeRef = 'ENESEL';")
            Me.Enqueue("DELETE FROM dbo.REF_DIVERS WHERE dbo.REF_DIVERS.CodeRef = 'ENMOEL';")
            Me.Enqueue("DELETE FROM dbo.REF_DIVERS WHERE dbo.REF_DIVERS.CodeRef = 'FEBOCA';")
            Me.Enqueue("DELETE FROM dbo.REF_DIVERS WHERE dbo.REF_DIVERS.CodeRef = 'MATCES';")
            Me.Enqueue("DELETE FROM dbo.REF_DIVERS WHERE dbo.REF_DIVERS.CodeRef = 'OCBCTY';")
            ' This fills SectCL on CONT_LAIT orders of year '08' from EDE.belterex.CL_UL, matched on
            ' NumTiers = Cheptel. Because the join is inner, an order with no matching Cheptel
            ' keeps its current SectCL. If several CL_UL rows share a Cheptel, it is not
            ' determined which SectCL is written.
            Me.EnqueueWithInfo("UPDATE c" & vbNewLine &
                              "SET c.SectCL = u.SectCL" & vbNewLine &
                              "FROM (INTER_SERVICES.dbo.FAC_PRESTATIONS p" & vbNewLine &
                              "INNER JOIN INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & vbNewLine &
                              "        ON p.IdPrestation = c.CdPrestation)" & vbNewLine &
                              "INNER JOIN EDE.belterex.CL_UL u" & vbNewLine &
                              "        ON c.NumTiers = u.Cheptel" & vbNewLine &
                              "WHERE ((p.CodePrestation = 'CONT_LAIT') AND" & vbNewLine &
                              "       (c.CdAnnee = '08'));")
            ' This update runs after the CL_UL update above, so it copies the SectCL values that
            ' update has just written. Year '08' orders whose MoisCL is null are skipped, and
            ' their invoices keep their current SectCL. An order with several FAC_FACTURE rows
            ' writes the same SectCL into each of them.
            Me.EnqueueWithInfo("UPDATE f" & vbNewLine &
                               "SET f.SectCL = c.SectCL" & vbNewLine &
                               "FROM dbo.FAC_FACTURE f INNER JOIN dbo.FAC_CDE_COMMANDE c ON f.CdCommande = c.IdCommande" & vbNewLine &
                               "WHERE ((c.CdAnnee='08') AND (c.MoisCL Is Not Null));")
            ' Queued after the deletions and SectCL updates above, so the procedure sees data they
            ' have already changed when the queue runs in order.
            Me.Enqueue("EXEC dbo.sp_Reload_TIERS;")
        End Sub

        ''' <summary>
        ''' Queues three procedures for FAC_CDE_ARTICLE: the Action_ write procedure, a lookup by
        ''' IdArticleCommande, and a read of every line that belongs to one CdCommande.
        ''' </summary>
        Private Sub sp_FAC_CDE_ARTICLE()

            ' The three IF tests run one after another rather than as IF/ELSE, but a single @MODE
            ' value can match at most one of them. Any value other than 'I', 'U' or 'D' does
            ' nothing and returns @IdArticleCommande unchanged. On 'I' the new identity comes from
            ' SCOPE_IDENTITY(), which ignores identities generated by triggers in other scopes.
            ' Example: @MODE='I' with @IdArticleCommande=0 inserts a row and replaces the 0 with
            ' the new Id. On 'U' and 'D' the Id is an input key, and an unknown key silently
            ' affects no row.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_CDE_ARTICLE" & vbNewLine &
                    "       @MODE char(1)," & vbNewLine &
                    "       @IdArticleCommande int OUTPUT," & vbNewLine &
                    "       @CdCommande int," & vbNewLine &
                    "       @NbElement int," & vbNewLine &
                    "       @CdTarifArticle int," & vbNewLine &
                    "       @Observations varchar(255)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     IF (@MODE='I')" & vbNewLine &
                    "            BEGIN" & vbNewLine &
                    "            INSERT INTO dbo.FAC_CDE_ARTICLE" & vbNewLine &
                    "                   (CdCommande," & vbNewLine &
                    "                    NbElement," & vbNewLine &
                    "                    CdTarifArticle," & vbNewLine &
                    "                    Observations)" & vbNewLine &
                    "            VALUES" & vbNewLine &
                    "                   (@CdCommande," & vbNewLine &
                    "                    @NbElement," & vbNewLine &
                    "                    @CdTarifArticle," & vbNewLine &
                    "                    @Observations);" & vbNewLine &
                    "            SET @IdArticleCommande = SCOPE_IDENTITY();" & vbNewLine &
                    "            END" & vbNewLine & vbNewLine &
                    "     IF (@MODE='U')" & vbNewLine &
                    "            UPDATE dbo.FAC_CDE_ARTICLE" & vbNewLine &
                    "            SET CdCommande=@CdCommande," & vbNewLine &
                    "                NbElement=@NbElement," & vbNewLine &
                    "                CdTarifArticle=@CdTarifArticle," & vbNewLine &
                    "                Observations=@Observations" & vbNewLine &
                    "            WHERE IdArticleCommande=@IdArticleCommande;" & vbNewLine & vbNewLine &
                    "     IF (@MODE='D')" & vbNewLine &
                    "            DELETE FROM dbo.FAC_CDE_ARTICLE" & vbNewLine &
                    "            WHERE IdArticleCommande = @IdArticleCommande;" & vbNewLine & vbNewLine &
                    "END")

            ' The insert path fills IdArticleCommande from SCOPE_IDENTITY(), so this lookup
            ' normally returns one row. An unknown Id returns an empty result set.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_CDE_ARTICLE" & vbNewLine &
                    "       @IdArticleCommande int" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_ARTICLE" & vbNewLine &
                    "     WHERE IdArticleCommande=@IdArticleCommande" & vbNewLine &
                    "END")

            ' Returns every article line of one order. There is no ORDER BY, so row order is not
            ' guaranteed, and an order with no lines gives an empty result set.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CDE_ARTICLE" & vbNewLine &
                    "       @CdCommande int" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_ARTICLE" & vbNewLine &
                    "     WHERE CdCommande=@CdCommande" & vbNewLine &
                    "END")

        End Sub

        ''' <summary>
        ''' Queues the FAC_CDE_COMMANDE procedures: the Action_ write procedure, two single-order
        ''' lookups, several filtered collections, and the highest NumCommande for a year and
        ''' organisme.
        ''' </summary>
        Private Sub sp_FAC_CDE_COMMANDE()

            ' Follows the same @MODE rules as Action_FAC_CDE_ARTICLE. The 'U' branch overwrites
            ' every data column, so a caller changing one field must pass the current values of
            ' all the others, or they are replaced, with NULL if that is what is passed. Setting
            ' CdLotCommandes here attaches the order to a lot, and that removes it from the
            ' sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde results.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_CDE_COMMANDE" & vbNewLine &
                    "       @MODE char(1)," & vbNewLine &
                    "       @IdCommande int OUTPUT," & vbNewLine &
                    "       @NumCommande smallint," & vbNewLine &
                    "       @CdAnnee char(2)," & vbNewLine &
                    "       @CdPrestation int," & vbNewLine &
                    "       @TypeTiers int," & vbNewLine &
                    "       @CpTiers char(2)," & vbNewLine &
                    "       @NumTiers char(8)," & vbNewLine &
                    "       @DtSaisie datetime," & vbNewLine &
                    "       @CdFabricant varchar(1)," & vbNewLine &
                    "       @TypeFacture char(1)," & vbNewLine &
                    "       @TypePaiement varchar(1)," & vbNewLine &
                    "       @DetailPaiement varchar(50)," & vbNewLine &
                    "       @Commentaire varchar(255)," & vbNewLine &
                    "       @CdOrganisme char(5)," & vbNewLine &
                    "       @CdLotCommandes int," & vbNewLine &
                    "       @MoisCL varchar(6)," & vbNewLine &
                    "       @SectCL varchar(3)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     IF (@MODE='I')" & vbNewLine &
                    "            BEGIN" & vbNewLine &
                    "            INSERT INTO dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "                   (NumCommande," & vbNewLine &
                    "                    CdAnnee," & vbNewLine &
                    "                    CdPrestation," & vbNewLine &
                    "                    TypeTiers," & vbNewLine &
                    "                    CpTiers," & vbNewLine &
                    "                    NumTiers," & vbNewLine &
                    "                    DtSaisie," & vbNewLine &
                    "                    CdFabricant," & vbNewLine &
                    "                    TypeFacture," & vbNewLine &
                    "                    TypePaiement," & vbNewLine &
                    "                    DetailPaiement," & vbNewLine &
                    "                    Commentaire," & vbNewLine &
                    "                    CdOrganisme," & vbNewLine &
                    "                    CdLotCommandes," & vbNewLine &
                    "                    MoisCL," & vbNewLine &
                    "                    SectCL)" & vbNewLine &
                    "            VALUES" & vbNewLine &
                    "                   (@NumCommande," & vbNewLine &
                    "                    @CdAnnee," & vbNewLine &
                    "                    @CdPrestation," & vbNewLine &
                    "                    @TypeTiers," & vbNewLine &
                    "                    @CpTiers," & vbNewLine &
                    "                    @NumTiers," & vbNewLine &
                    "                    @DtSaisie," & vbNewLine &
                    "                    @CdFabricant," & vbNewLine &
                    "                    @TypeFacture," & vbNewLine &
                    "                    @TypePaiement," & vbNewLine &
                    "                    @DetailPaiement," & vbNewLine &
                    "                    @Commentaire," & vbNewLine &
                    "                    @CdOrganisme," & vbNewLine &
                    "                    @CdLotCommandes," & vbNewLine &
                    "                    @MoisCL," & vbNewLine &
                    "                    @SectCL);" & vbNewLine &
                    "            SET @IdCommande = SCOPE_IDENTITY();" & vbNewLine &
                    "            END" & vbNewLine & vbNewLine &
                    "     IF (@MODE='U')" & vbNewLine &
                    "            UPDATE dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "            SET NumCommande=@NumCommande," & vbNewLine &
                    "                CdAnnee=@CdAnnee," & vbNewLine &
                    "                CdPrestation=@CdPrestation," & vbNewLine &
                    "                TypeTiers=@TypeTiers," & vbNewLine &
                    "                CpTiers=@CpTiers," & vbNewLine &
                    "                NumTiers=@NumTiers," & vbNewLine &
                    "                DtSaisie=@DtSaisie," & vbNewLine &
                    "                CdFabricant=@CdFabricant," & vbNewLine &
                    "                TypeFacture=@TypeFacture," & vbNewLine &
                    "                TypePaiement=@TypePaiement," & vbNewLine &
                    "                DetailPaiement=@DetailPaiement," & vbNewLine &
                    "                Commentaire=@Commentaire," & vbNewLine &
                    "                CdOrganisme=@CdOrganisme," & vbNewLine &
                    "                CdLotCommandes=@CdLotCommandes," & vbNewLine &
                    "                MoisCL=@MoisCL," & vbNewLine &
                    "                SectCL=@SectCL" & vbNewLine &
                    "            WHERE IdCommande=@IdCommande;" & vbNewLine & vbNewLine &
                    "     IF (@MODE='D')" & vbNewLine &
                    "            DELETE FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "            WHERE IdCommande = @IdCommande;" & vbNewLine & vbNewLine &
                    "END")

            ' Looks up an order by its identity key. sp_get_FAC_CDE_COMMANDE_Num finds an order by
            ' its number within a year and organisme instead.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_CDE_COMMANDE_Id" & vbNewLine &
                    "       @IdCommande int" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "     WHERE IdCommande=@IdCommande" & vbNewLine &
                    "END")

            ' The number is matched together with CdAnnee and CdOrganisme, the same pair that
            ' sp_getmax_FAC_CDE_COMMANDE groups by. For example, NumCommande 12 of year '08' is a
            ' different order from NumCommande 12 of year '09' in the same organisme.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_CDE_COMMANDE_Num" & vbNewLine &
                    "       @NumCommande smallint," & vbNewLine &
                    "       @CdAnnee char(2)," & vbNewLine &
                    "       @CdOrganisme char(5)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "     WHERE ((NumCommande=@NumCommande) AND (CdAnnee=@CdAnnee) AND (CdOrganisme=@CdOrganisme))" & vbNewLine &
                    "END")

            ' SQL Server ignores trailing spaces when it compares char values. A one-letter type
            ' such as 'R' passed in this char(4) parameter is padded to four characters and still
            ' matches the stored TypeFacture.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_AnneeTypeOrganisme" & vbNewLine &
                    "       @TypeFacture char(4)," & vbNewLine &
                    "       @CdAnnee char(2)," & vbNewLine &
                    "       @CdOrganisme char(5)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "     WHERE ((TypeFacture=@TypeFacture) AND (CdAnnee=@CdAnnee) AND (CdOrganisme=@CdOrganisme))" & vbNewLine &
                    "END")

            ' Identifies a tiers by all three of TypeTiers, CpTiers and NumTiers and returns its
            ' orders newest DtSaisie first. Orders with the same DtSaisie come back in no fixed
            ' order.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_Tiers" & vbNewLine &
                    "       @TypeTiers int," & vbNewLine &
                    "       @CpTiers char(2)," & vbNewLine &
                    "       @NumTiers char(8)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers)) ORDER BY DtSaisie DESC" & vbNewLine &
                    "END")

            ' Lists orders of one year and organisme that are not yet in a lot and whose
            ' prestation belongs to @CdCategorie. An order whose type is not 'R' qualifies while
            ' its invoice has no CdDemandeFact, and a type 'R' order qualifies while its invoice
            ' has no CdLotPaiements. Example: a type 'R' order whose invoice has CdDemandeFact set
            ' and CdLotPaiements null is still listed. A null TypeFacture fails both tests, and an
            ' order with no FAC_FACTURE row never appears. The subquery is not made distinct, so
            ' an order with two qualifying invoices is returned twice.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde" & vbNewLine &
                    "       @CdCategorie varchar(5)," & vbNewLine &
                    "       @CdAnnee char(2)," & vbNewLine &
                    "       @CdOrganisme char(5)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT dbo.FAC_CDE_COMMANDE.*" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "     INNER JOIN" & vbNewLine &
                    "     (SELECT dbo.FAC_CDE_COMMANDE.IdCommande" & vbNewLine &
                    "      FROM (dbo.FAC_FACTURE INNER JOIN dbo.FAC_CDE_COMMANDE ON dbo.FAC_FACTURE.CdCommande = dbo.FAC_CDE_COMMANDE.IdCommande)" & vbNewLine &
                    "      INNER JOIN dbo.FAC_PRESTATIONS ON dbo.FAC_CDE_COMMANDE.CdPrestation = dbo.FAC_PRESTATIONS.IdPrestation" & vbNewLine &
                    "      WHERE ((dbo.FAC_FACTURE.CdDemandeFact Is Null)" & vbNewLine &
                    "         AND (dbo.FAC_CDE_COMMANDE.TypeFacture<>'R')" & vbNewLine &
                    "         AND (dbo.FAC_CDE_COMMANDE.CdLotCommandes Is Null)" & vbNewLine &
                    "         AND (dbo.FAC_PRESTATIONS.CdCategorie=@CdCategorie)" & vbNewLine &
                    "            )" & vbNewLine &
                    "         OR" & vbNewLine &
                    "            (" & vbNewLine &
                    "             (dbo.FAC_CDE_COMMANDE.TypeFacture='R')" & vbNewLine &
                    "         AND (dbo.FAC_FACTURE.CdLotPaiements Is Null)" & vbNewLine &
                    "         AND (dbo.FAC_CDE_COMMANDE.CdLotCommandes Is Null)" & vbNewLine &
                    "         AND (dbo.FAC_PRESTATIONS.CdCategorie=@CdCategorie)" & vbNewLine &
                    "            )" & vbNewLine &
                    "     ) AS CdeEnCours" & vbNewLine &
                    "     ON dbo.FAC_CDE_COMMANDE.IdCommande = CdeEnCours.IdCommande" & vbNewLine &
                    "     WHERE ((dbo.FAC_CDE_COMMANDE.CdAnnee=@CdAnnee) AND (dbo.FAC_CDE_COMMANDE.CdOrganisme=@CdOrganisme))" & vbNewLine &
                    "END")

            ' Lists type 'R' orders of one organisme, from year @CdAnneeMin onward, whose invoice
            ' has no CdLotPaiements and whose prestation is linked to @CdCompte by a link active
            ' at @DT. The two OR branches differ only in the end date: a link is active when
            ' DtDebRatt <= @DT and DtFinRatt is null or strictly after @DT. So a link ending at D
            ' counts for @DT one day before D but not for @DT = D. CdAnnee is compared as text, so
            ' '10' >= '09' holds. An order matched through several invoices or links is repeated.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotPaiements" & vbNewLine &
                    "       @CdCompte int," & vbNewLine &
                    "       @DT datetime," & vbNewLine &
                    "       @CdAnneeMin char(2)," & vbNewLine &
                    "       @CdOrganisme char(5)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT dbo.FAC_CDE_COMMANDE.*" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "     INNER JOIN" & vbNewLine &
                    "     (SELECT dbo.FAC_CDE_COMMANDE.IdCommande" & vbNewLine &
                    "      FROM ((dbo.FAC_FACTURE INNER JOIN dbo.FAC_CDE_COMMANDE ON dbo.FAC_FACTURE.CdCommande = dbo.FAC_CDE_COMMANDE.IdCommande)" & vbNewLine &
                    "      INNER JOIN dbo.FAC_PRESTATIONS ON dbo.FAC_CDE_COMMANDE.CdPrestation = dbo.FAC_PRESTATIONS.IdPrestation)" & vbNewLine &
                    "      INNER JOIN dbo.FAC_RATT_COMPTES ON dbo.FAC_PRESTATIONS.IdPrestation = dbo.FAC_RATT_COMPTES.CdPrestation" & vbNewLine &
                    "      WHERE ((dbo.FAC_CDE_COMMANDE.TypeFacture='R')" & vbNewLine &
                    "         AND (dbo.FAC_FACTURE.CdLotPaiements Is Null)" & vbNewLine &
                    "         AND (dbo.FAC_RATT_COMPTES.CdCompte=@CdCompte)" & vbNewLine &
                    "         AND (dbo.FAC_RATT_COMPTES.DtDebRatt<=@DT)" & vbNewLine &
                    "         AND (dbo.FAC_RATT_COMPTES.DtFinRatt Is Null)" & vbNewLine &
                    "            )" & vbNewLine &
                    "         OR" & vbNewLine &
                    "            (" & vbNewLine &
                    "             (dbo.FAC_CDE_COMMANDE.TypeFacture='R')" & vbNewLine &
                    "         AND (dbo.FAC_FACTURE.CdLotPaiements Is Null)" & vbNewLine &
                    "         AND (dbo.FAC_RATT_COMPTES.CdCompte=@CdCompte)" & vbNewLine &
                    "         AND (dbo.FAC_RATT_COMPTES.DtDebRatt<=@DT)" & vbNewLine &
                    "         AND (dbo.FAC_RATT_COMPTES.DtFinRatt>@DT)" & vbNewLine &
                    "            )" & vbNewLine &
                    "     ) AS CdeEnCours" & vbNewLine &
                    "     ON dbo.FAC_CDE_COMMANDE.IdCommande = CdeEnCours.IdCommande" & vbNewLine &
                    "     WHERE ((dbo.FAC_CDE_COMMANDE.CdAnnee>=@CdAnneeMin) AND (dbo.FAC_CDE_COMMANDE.CdOrganisme=@CdOrganisme))" & vbNewLine &
                    "END")

            ' Returns the orders assigned to one lot. Under the default ANSI_NULLS setting, = NULL
            ' is never true, so passing a null @CdLotCommandes does not return the orders that
            ' have no lot.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_Lot" & vbNewLine &
                    "       @CdLotCommandes int" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "     WHERE CdLotCommandes=@CdLotCommandes" & vbNewLine &
                    "END")

            ' The payment lot is stored on FAC_FACTURE and not on the order, so orders are reached
            ' through their invoices. An order with several invoices in the same payment lot is
            ' returned once for each invoice.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_LotPaiements" & vbNewLine &
                    "       @CdLotPaiements int" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT dbo.FAC_CDE_COMMANDE.*" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_FACTURE.CdCommande = dbo.FAC_CDE_COMMANDE.IdCommande" & vbNewLine &
                    "     WHERE CdLotPaiements=@CdLotPaiements" & vbNewLine &
                    "END")

            ' Returns one row holding the highest NumCommande for the year and organisme, or NULL
            ' when that pair has no orders yet, so a caller deriving the next number must handle
            ' NULL. Example: with numbers 3 and 7 recorded, the result is 7. NumCommande is
            ' smallint, which caps numbering within one pair at 32767.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getmax_FAC_CDE_COMMANDE" & vbNewLine &
                    "       @CdAnnee char(2)," & vbNewLine &
                    "       @CdOrganisme char(5)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT Max(NumCommande)" & vbNewLine &
                    "     FROM dbo.FAC_CDE_COMMANDE" & vbNewLine &
                    "     WHERE ((CdAnnee=@CdAnnee) AND (CdOrganisme=@CdOrganisme))" & vbNewLine &
                    "END")

        End Sub

        ''' <summary>
        ''' Queues the FAC_CDE_LOTCOMMANDES procedures, which follow the order procedures' pattern:
        ''' an Action_ write procedure, lookups by year and organisme, by Id and by lot number, and
        ''' the highest lot number.
        ''' </summary>
        Private Sub sp_FAC_CDE_LOTCOMMANDES()

            ' 'I' returns the new IdLotCommande, 'U' rewrites every column of the lot named by
            ' @IdLotCommande, 'D' removes that lot, and any other mode does nothing. Deleting a
            ' lot does not change FAC_CDE_COMMANDE here, so its orders keep their CdLotCommandes
            ' value unless the caller clears it.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_CDE_LOTCOMMANDES" & vbNewLine &
                   "       @MODE char(1)," & vbNewLine &
                   "       @IdLotCommande int OUTPUT," & vbNewLine &
                   "       @CdOrganisme char(5)," & vbNewLine &
                   "       @Annee char(2)," & vbNewLine &
                   "       @NumLot smallint," & vbNewLine &
                   "       @CdCategoriePrestation varchar(5)," & vbNewLine &
                   "       @DtCreation datetime," & vbNewLine &
                   "       @RefExterne varchar(20)," & vbNewLine &
                   "       @Commentaire varchar(255)" & vbNewLine &
                   "AS" & vbNewLine &
                   "BEGIN" & vbNewLine &
                   "     IF (@MODE='I')" & vbNewLine &
                   "            BEGIN" & vbNewLine &
                   "            INSERT INTO dbo.FAC_CDE_LOTCOMMANDES" & vbNewLine &
                   "                   (CdOrganisme," & vbNewLine &
                   "                    Annee," & vbNewLine &
                   "                    NumLot," & vbNewLine &
                   "                    CdCategoriePrestation," & vbNewLine &
                   "                    DtCreation," & vbNewLine &
                   "                    RefExterne," & vbNewLine &
                   "                    Commentaire)" & vbNewLine &
                   "            VALUES" & vbNewLine &
                   "                   (@CdOrganisme," & vbNewLine &
                   "                    @Annee," & vbNewLine &
                   "                    @NumLot," & vbNewLine &
                   "                    @CdCategoriePrestation," & vbNewLine &
                   "                    @DtCreation," & vbNewLine &
                   "                    @RefExterne," & vbNewLine &
                   "                    @Commentaire);" & vbNewLine &
                   "            SET @IdLotCommande = SCOPE_IDENTITY();" & vbNewLine &
                   "            END" & vbNewLine & vbNewLine &
                   "     IF (@MODE='U')" & vbNewLine &
                   "            UPDATE dbo.FAC_CDE_LOTCOMMANDES" & vbNewLine &
                   "            SET CdOrganisme=@CdOrganisme," & vbNewLine &
                   "                Annee=@Annee," & vbNewLine &
                   "                NumLot=@NumLot," & vbNewLine &
                   "                CdCategoriePrestation=@CdCategoriePrestation," & vbNewLine &
                   "                DtCreation=@DtCreation," & vbNewLine &
                   "                RefExterne=@RefExterne," & vbNewLine &
                   "                Commentaire=@Commentaire" & vbNewLine &
                   "            WHERE IdLotCommande=@IdLotCommande;" & vbNewLine & vbNewLine &
                   "     IF (@MODE='D')" & vbNewLine &
                   "            DELETE FROM dbo.FAC_CDE_LOTCOMMANDES" & vbNewLine &
                   "            WHERE IdLotCommande = @IdLotCommande;" & vbNewLine & vbNewLine &
                   "END")

            ' Despite the sp_get_ prefix, this returns every lot of the year and organisme. That
            ' can be many rows, and they come back in no fixed order.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_CDE_LOTCOMMANDES_AnneeOrga" & vbNewLine &
                    "       @Annee char(2)," & vbNewLine &
                    "       @CdOrganisme char(5)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_LOTCOMMANDES" & vbNewLine &
                    "     WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & vbNewLine &
                    "END")

            ' Returns the lot with this identity, or an empty result set when the Id is unknown.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_CDE_LOTCOMMANDES_id" & vbNewLine &
                    "       @IdLotCommande int" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_LOTCOMMANDES" & vbNewLine &
                    "     WHERE IdLotCommande=@IdLotCommande" & vbNewLine &
                    "END")

            ' Lot numbers are matched within a year and organisme, the same pair that
            ' sp_getmax_FAC_CDE_LOTCOMMANDES groups by. For example, NumLot 1 can exist once for
            ' each year of each organisme.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_CDE_LOTCOMMANDES_num" & vbNewLine &
                    "       @NumLot smallint," & vbNewLine &
                    "       @Annee char(2)," & vbNewLine &
                    "       @CdOrganisme char(5)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT *" & vbNewLine &
                    "     FROM dbo.FAC_CDE_LOTCOMMANDES" & vbNewLine &
                    "     WHERE ((NumLot=@NumLot) AND (Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & vbNewLine &
                    "END")

            ' Returns one row holding the highest NumLot for the pair, or NULL when the pair has
            ' no lot yet. NumLot is smallint, so numbering within one pair stops at 32767.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getmax_FAC_CDE_LOTCOMMANDES" & vbNewLine &
                    "       @Annee char(2)," & vbNewLine &
                    "       @CdOrganisme char(5)" & vbNewLine &
                    "AS" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "     SELECT Max(NumLot)" & vbNewLine &
                    "     FROM dbo.FAC_CDE_LOTCOMMANDES" & vbNewLine &
                    "     WHERE ((Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & vbNewLine &
                    "END")

        End Sub

    End Class

End Namespace
