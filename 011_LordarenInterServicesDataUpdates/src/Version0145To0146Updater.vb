Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' This step upgrades the InterServices schema from version 145 to version 146. It does so by
    ''' filling the base updater's command queue in FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0145To0146Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Nothing else is configured when the updater is built. The base class receives the worker
        ''' from InterServicesDataWorker.NewInstance(), a fresh InterServicesDataChecker and both
        ''' version numbers, and every SQL statement this step runs comes from FillSqlCommands. Any
        ''' new statement for this schema change therefore belongs in Maj_Vues or Maj_Facture, not
        ''' here.
        ''' </summary>
        Public Sub New()
            ' 145 and 146 are the schema versions this step moves from and to, as the class name
            ' states.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 145, 146)
        End Sub

        ''' <summary>
        ''' Maj_Vues only touches V_FAC_A_FACTURER, which reads FAC_FACTURE and FAC_PRESTATIONS. It
        ''' does not depend on the views dropped and rebuilt in Maj_Facture.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Maj_Vues comes first, so the new V_FAC_A_FACTURER definition sits ahead of every
            ' command from Maj_Facture. It does not read the two columns added there. Under its
            ' filter, an invoice of type 'F' with no CdComplCotisation, no DtMiseEnFact, no
            ' CdDemandeFact, Annule 0, TotalPaye 0 and NetTTC 12.50 is listed. A cotisation
            ' invoice with the same values is also listed even after DtMiseEnFact is set, but only
            ' while its CdMuseTitre is NULL.
            Me.Maj_Vues()
            ' Maj_Facture rewrites Action_FAC_FACTURE, which acts on @MODE. 'I' inserts and
            ' returns the new key through @IdFacture. 'U' rewrites the row matching @IdFacture but
            ' leaves DtCreation, UserCreation, OrigineCreation and NumOrdre untouched. 'D' deletes
            ' that row, and any other mode changes nothing. NumOrdre counts per CdOrganisme and
            ' Annee: the first invoice of a pair gets 1, since a NULL maximum becomes 0, and after
            ' a highest NumOrdre of 41 the next gets 42.
            Me.Maj_Facture()
        End Sub

        ''' <summary>
        ''' Redefines the list of invoices still waiting to be billed. The column list is unchanged,
        ''' and only the filter is restated here.
        ''' </summary>
        Private Sub Maj_Vues()
            ' ALTER VIEW replaces the whole definition, options included. WITH SCHEMABINDING has
            ' to be restated, or the view would silently lose it. Altering instead of dropping
            ' keeps the permissions already granted on the view.
            Me.EnqueueWithInfo(
                "ALTER VIEW dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT p.IdPrestation," & Environment.NewLine &
                "         p.CodePrestation," & Environment.NewLine &
                "         p.CdOrganisme AS CdOrganismePrest," & Environment.NewLine &
                "         p.CdCategorie," & Environment.NewLine &
                "         p.LibPrestation," & Environment.NewLine &
                "         f.Annee," & Environment.NewLine &
                "         f.TypeFacture," & Environment.NewLine &
                "         f.IDFacture," & Environment.NewLine &
                "         f.CdOrganisme AS CdOrganismeFact" & Environment.NewLine &
                "  FROM dbo.FAC_PRESTATIONS p" & Environment.NewLine &
                "  INNER JOIN dbo.FAC_FACTURE f ON p.IdPrestation = f.CdPrestation" & Environment.NewLine &
                "  WHERE ((f.CdComplCotisation Is Null)" & Environment.NewLine &
                "     AND (f.TypeFacture IN ('F','P','O'))" & Environment.NewLine &
                "     AND (f.DtMiseEnFact Is Null)" & Environment.NewLine &
                "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
                "     AND (f.Annule=0)" & Environment.NewLine &
                "     AND (f.TotalPaye=0)" & Environment.NewLine &
                "     AND (f.NetTTC>0))" & Environment.NewLine &
                "  OR ((f.CdComplCotisation Is Not Null)" & Environment.NewLine &
                "     AND (f.TypeFacture IN ('F','P','O'))" & Environment.NewLine &
                "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
                "     AND (f.CdMuseTitre Is Null)" & Environment.NewLine &
                "     AND (f.Annule=0)" & Environment.NewLine &
                "     AND (f.TotalPaye=0)" & Environment.NewLine &
                "     AND (f.NetTTC>0))")
        End Sub

        ''' <summary>
        ''' The steps here depend on one another in this order. The dependent view is dropped, then
        ''' the base view, then the columns are added, then the procedure is altered, and finally
        ''' the base view is created followed by the dependent one.
        ''' </summary>
        Private Sub Maj_Facture()
            ' Both views are dropped here and created again with CREATE further down, which fails
            ' if a view of that name still exists. V_FAC_FACTURE_COTISATION is schema-bound to
            ' V_FAC_FACTURE, so SQL Server refuses to drop V_FAC_FACTURE while it exists. It must
            ' therefore go first, and it must be recreated last.
            Me.EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)
            ' V_FAC_FACTURE is rebuilt with CREATE so that its column list can gain
            ' f.BellemexCleRdo and f.BellemexUserCreation. In SQL Server, dropping a view also
            ' drops the permissions granted on it, so none carry over to the new view, unlike the
            ' ALTER used for V_FAC_A_FACTURER. In the rebuilt views, the title columns are NULL
            ' when CdMuseTitre has no match. TauxNotifElectronique gives 0.25 for 3 paper and 1
            ' electronic movements (NbMvtTotal 4). When both counts are NULL or zero, it yields 0
            ' instead of dividing by zero.
            Me.EnqueueDropView("dbo.V_FAC_FACTURE", True)           ' Cette vue est utilisée par V_FAC_FACTURE_COTISATION
            ' The two columns must exist before the procedure and the views below are queued. The
            ' schema-bound views name them explicitly. The procedure's column lists are checked
            ' against the existing FAC_FACTURE table when it is altered.
            Me.EnqueueCreateColumn("dbo", "FAC_FACTURE", "BellemexCleRdo", "varchar(50)", False)
            ' Both new columns appear by name in the procedure's INSERT column list and UPDATE SET
            ' clause and in both views' select lists. Renaming either one means changing all four
            ' places. The column holds up to 50 characters, but the procedure's
            ' @BellemexUserCreation parameter is declared varchar(20). Values written through
            ' Action_FAC_FACTURE therefore carry at most 20 characters, while @BellemexCleRdo
            ' matches its column at varchar(50).
            Me.EnqueueCreateColumn("dbo", "FAC_FACTURE", "BellemexUserCreation", "varchar(50)", False)

            ' The parameter list is rewritten in full, and @BellemexCleRdo and @BellemexUserCreation
            ' have no defaults. Once this runs, every caller must supply both of them, or SQL
            ' Server rejects the call for a missing parameter.
            Me.EnqueueWithInfo(
                "ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdFacture int OUTPUT," & Environment.NewLine &
                "       @TypeTiers int," & Environment.NewLine &
                "       @Annee char(2)," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @UserCreation varchar(10)," & Environment.NewLine &
                "       @OrigineCreation char(1)," & Environment.NewLine &
                "       @DtMiseEnFact datetime," & Environment.NewLine &
                "       @CdDemandeFact int," & Environment.NewLine &
                "       @DtLimitePaiement datetime," & Environment.NewLine &
                "       @Annule bit," & Environment.NewLine &
                "       @DtAnnulation datetime," & Environment.NewLine &
                "       @MotifAnnulation varchar(50)," & Environment.NewLine &
                "       @UserAnnulation varchar(10)," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @CdComplCotisation int," & Environment.NewLine &
                "       @TypeFacture char(1)," & Environment.NewLine &
                "       @CdCommande int," & Environment.NewLine &
                "       @CdPrestation int," & Environment.NewLine &
                "       @CdLotPaiements int," & Environment.NewLine &
                "       @OrdreLotPaiements smallint," & Environment.NewLine &
                "       @MoisCL varchar(6)," & Environment.NewLine &
                "       @Observations varchar(255)," & Environment.NewLine &
                "       @DtValeur datetime," & Environment.NewLine &
                "       @Statut varchar(2)," & Environment.NewLine &
                "       @BrutHT decimal(8,2)," & Environment.NewLine &
                "       @BrutTVA decimal(8,2)," & Environment.NewLine &
                "       @BrutTTC decimal(8,2)," & Environment.NewLine &
                "       @RemiseHT decimal(8,2)," & Environment.NewLine &
                "       @RemiseTVA decimal(8,2)," & Environment.NewLine &
                "       @RemiseTTC decimal(8,2)," & Environment.NewLine &
                "       @NetHT decimal(8,2)," & Environment.NewLine &
                "       @NetTVA decimal(8,2)," & Environment.NewLine &
                "       @NetTTC decimal(8,2)," & Environment.NewLine &
                "       @TotalPaye decimal(8,2)," & Environment.NewLine &
                "       @ResteAPayer decimal(8,2)," & Environment.NewLine &
                "       @NbArticles int," & Environment.NewLine &
                "       @NbPaiements int," & Environment.NewLine &
                "       @DerniereDatePaiement datetime," & Environment.NewLine &
                "       @DtRealisationPrestation datetime," & Environment.NewLine &
                "       @NumDetenteur varchar(12)," & Environment.NewLine &
                "       @CdBordereauATM int," & Environment.NewLine &
                "       @CdMuseTitre int," & Environment.NewLine &
                "       @AjustementSuiteTitre decimal(9,3)," & Environment.NewLine &
                "       @TauxRemise decimal(5,3)," & Environment.NewLine &
                "       @NumeroTiers varchar(16)," & Environment.NewLine &
                "       @Destinataire1 varchar(38)," & Environment.NewLine &
                "       @Destinataire2 varchar(38)," & Environment.NewLine &
                "       @ComplAdresse varchar(38)," & Environment.NewLine &
                "       @AdresseVoie varchar(100)," & Environment.NewLine &
                "       @DistribSpeciale varchar(38)," & Environment.NewLine &
                "       @CPostal varchar(10)," & Environment.NewLine &
                "       @Commune varchar(100)," & Environment.NewLine &
                "       @Pays varchar(100)," & Environment.NewLine &
                "       @DiminutionHT decimal(8, 2)," & Environment.NewLine &
                "       @DiminutionTVA decimal(8, 2)," & Environment.NewLine &
                "       @DiminutionTTC decimal(8, 2)," & Environment.NewLine &
                "       @TotalHT decimal(8, 2)," & Environment.NewLine &
                "       @TotalTVA decimal(8, 2)," & Environment.NewLine &
                "       @TotalTTC decimal(8, 2)," & Environment.NewLine &
                "       @BellemexCleRdo varchar(50)," & Environment.NewLine &
                "       @BellemexUserCreation varchar(20)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
                "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(NumOrdre)" & Environment.NewLine &
                "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_FACTURE" & Environment.NewLine &
                "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & Environment.NewLine &
                "               " & vbTab & "             )" & Environment.NewLine &
                "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                "            INSERT INTO dbo.FAC_FACTURE" & Environment.NewLine &
                "                   (TypeTiers," & Environment.NewLine &
                "                    Annee," & Environment.NewLine &
                "                    NumOrdre," & Environment.NewLine &
                "                    CdOrganisme," & Environment.NewLine &
                "                    DtCreation," & Environment.NewLine &
                "                    UserCreation," & Environment.NewLine &
                "                    OrigineCreation," & Environment.NewLine &
                "                    DtMiseEnFact," & Environment.NewLine &
                "                    CdDemandeFact," & Environment.NewLine &
                "                    DtLimitePaiement," & Environment.NewLine &
                "                    Annule," & Environment.NewLine &
                "                    DtAnnulation," & Environment.NewLine &
                "                    MotifAnnulation," & Environment.NewLine &
                "                    UserAnnulation," & Environment.NewLine &
                "                    SectCL," & Environment.NewLine &
                "                    CdComplCotisation," & Environment.NewLine &
                "                    TypeFacture," & Environment.NewLine &
                "                    CdCommande," & Environment.NewLine &
                "                    CdPrestation," & Environment.NewLine &
                "                    CdLotPaiements," & Environment.NewLine &
                "                    OrdreLotPaiements," & Environment.NewLine &
                "                    MoisCL," & Environment.NewLine &
                "                    Observations," & Environment.NewLine &
                "                    DtValeur," & Environment.NewLine &
                "                    Statut," & Environment.NewLine &
                "                    BrutHT," & Environment.NewLine &
                "                    BrutTVA," & Environment.NewLine &
                "                    BrutTTC," & Environment.NewLine &
                "                    RemiseHT," & Environment.NewLine &
                "                    RemiseTVA," & Environment.NewLine &
                "                    RemiseTTC," & Environment.NewLine &
                "                    NetHT," & Environment.NewLine &
                "                    NetTVA," & Environment.NewLine &
                "                    NetTTC," & Environment.NewLine &
                "                    TotalPaye," & Environment.NewLine &
                "                    ResteAPayer," & Environment.NewLine &
                "                    NbArticles," & Environment.NewLine &
                "                    NbPaiements," & Environment.NewLine &
                "                    DerniereDatePaiement," & Environment.NewLine &
                "                    DtRealisationPrestation," & Environment.NewLine &
                "                    NumDetenteur," & Environment.NewLine &
                "                    CdBordereauATM," & Environment.NewLine &
                "                    CdMuseTitre," & Environment.NewLine &
                "                    AjustementSuiteTitre," & Environment.NewLine &
                "                    TauxRemise," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "NumeroTiers," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "Destinataire1," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "Destinataire2," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "ComplAdresse," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "AdresseVoie," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "DistribSpeciale," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "CPostal," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "Commune," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "Pays," & Environment.NewLine &
                "                    DiminutionHT," & Environment.NewLine &
                "                    DiminutionTVA," & Environment.NewLine &
                "                    DiminutionTTC," & Environment.NewLine &
                "                    TotalHT," & Environment.NewLine &
                "                    TotalTVA," & Environment.NewLine &
                "                    TotalTTC," & Environment.NewLine &
                "                    BellemexCleRdo," & Environment.NewLine &
                "                    BellemexUserCreation)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@TypeTiers," & Environment.NewLine &
                "                    @Annee," & Environment.NewLine &
                "                    @NextNum + 1," & Environment.NewLine &
                "                    @CdOrganisme," & Environment.NewLine &
                "                    GETDATE()," & Environment.NewLine &
                "                    @UserCreation," & Environment.NewLine &
                "                    @OrigineCreation," & Environment.NewLine &
                "                    @DtMiseEnFact," & Environment.NewLine &
                "                    @CdDemandeFact," & Environment.NewLine &
                "                    @DtLimitePaiement," & Environment.NewLine &
                "                    @Annule," & Environment.NewLine &
                "                    @DtAnnulation," & Environment.NewLine &
                "                    @MotifAnnulation," & Environment.NewLine &
                "                    @UserAnnulation," & Environment.NewLine &
                "                    @SectCL," & Environment.NewLine &
                "                    @CdComplCotisation," & Environment.NewLine &
                "                    @TypeFacture," & Environment.NewLine &
                "                    @CdCommande," & Environment.NewLine &
                "                    @CdPrestation," & Environment.NewLine &
                "                    @CdLotPaiements," & Environment.NewLine &
                "                    @OrdreLotPaiements," & Environment.NewLine &
                "                    @MoisCL," & Environment.NewLine &
                "                    @Observations," & Environment.NewLine &
                "                    @DtValeur," & Environment.NewLine &
                "                    @Statut," & Environment.NewLine &
                "                    @BrutHT," & Environment.NewLine &
                "                    @BrutTVA," & Environment.NewLine &
                "                    @BrutTTC," & Environment.NewLine &
                "                    @RemiseHT," & Environment.NewLine &
                "                    @RemiseTVA," & Environment.NewLine &
                "                    @RemiseTTC," & Environment.NewLine &
                "                    @NetHT," & Environment.NewLine &
                "                    @NetTVA," & Environment.NewLine &
                "                    @NetTTC," & Environment.NewLine &
                "                    @TotalPaye," & Environment.NewLine &
                "                    @ResteAPayer," & Environment.NewLine &
                "                    @NbArticles," & Environment.NewLine &
                "                    @NbPaiements," & Environment.NewLine &
                "                    @DerniereDatePaiement," & Environment.NewLine &
                "                    @DtRealisationPrestation," & Environment.NewLine &
                "                    @NumDetenteur," & Environment.NewLine &
                "                    @CdBordereauATM," & Environment.NewLine &
                "                    @CdMuseTitre," & Environment.NewLine &
                "                    @AjustementSuiteTitre," & Environment.NewLine &
                "                    @TauxRemise," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@NumeroTiers," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@Destinataire1," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@Destinataire2," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@ComplAdresse," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@AdresseVoie," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@DistribSpeciale," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@CPostal," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@Commune," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & vbTab & "@Pays," & Environment.NewLine &
                "                    @DiminutionHT," & Environment.NewLine &
                "                    @DiminutionTVA," & Environment.NewLine &
                "                    @DiminutionTTC," & Environment.NewLine &
                "                    @TotalHT," & Environment.NewLine &
                "                    @TotalTVA," & Environment.NewLine &
                "                    @TotalTTC," & Environment.NewLine &
                "                    @BellemexCleRdo," & Environment.NewLine &
                "                    @BellemexUserCreation);" & Environment.NewLine &
                "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
                "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                "                Annee=@Annee," & Environment.NewLine &
                "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                DtMiseEnFact=@DtMiseEnFact," & Environment.NewLine &
                "                CdDemandeFact=@CdDemandeFact," & Environment.NewLine &
                "                DtLimitePaiement=@DtLimitePaiement," & Environment.NewLine &
                "                Annule=@Annule," & Environment.NewLine &
                "                DtAnnulation=@DtAnnulation," & Environment.NewLine &
                "                MotifAnnulation=@MotifAnnulation," & Environment.NewLine &
                "                UserAnnulation=@UserAnnulation," & Environment.NewLine &
                "                SectCL=@SectCL," & Environment.NewLine &
                "                CdComplCotisation=@CdComplCotisation," & Environment.NewLine &
                "                TypeFacture=@TypeFacture," & Environment.NewLine &
                "                CdCommande=@CdCommande," & Environment.NewLine &
                "                CdPrestation=@CdPrestation," & Environment.NewLine &
                "                CdLotPaiements=@CdLotPaiements," & Environment.NewLine &
                "                OrdreLotPaiements=@OrdreLotPaiements," & Environment.NewLine &
                "                MoisCL=@MoisCL," & Environment.NewLine &
                "                Observations=@Observations," & Environment.NewLine &
                "                DtValeur=@DtValeur," & Environment.NewLine &
                "                Statut=@Statut," & Environment.NewLine &
                "                BrutHT=@BrutHT," & Environment.NewLine &
                "                BrutTVA=@BrutTVA," & Environment.NewLine &
                "                BrutTTC=@BrutTTC," & Environment.NewLine &
                "                RemiseHT=@RemiseHT," & Environment.NewLine &
                "                RemiseTVA=@RemiseTVA," & Environment.NewLine &
                "                RemiseTTC=@RemiseTTC," & Environment.NewLine &
                "                NetHT=@NetHT," & Environment.NewLine &
                "                NetTVA=@NetTVA," & Environment.NewLine &
                "                NetTTC=@NetTTC," & Environment.NewLine &
                "                TotalPaye=@TotalPaye," & Environment.NewLine &
                "                ResteAPayer=@ResteAPayer," & Environment.NewLine &
                "                NbArticles=@NbArticles," & Environment.NewLine &
                "                NbPaiements=@NbPaiements," & Environment.NewLine &
                "                DerniereDatePaiement=@DerniereDatePaiement," & Environment.NewLine &
                "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine &
                "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
                "                CdMuseTitre=@CdMuseTitre," & Environment.NewLine &
                "                AjustementSuiteTitre=@AjustementSuiteTitre," & Environment.NewLine &
                "                TauxRemise=@TauxRemise," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "NumeroTiers=@NumeroTiers," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "Destinataire1=@Destinataire1," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "Destinataire2=@Destinataire2," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "ComplAdresse=@ComplAdresse," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "AdresseVoie=@AdresseVoie," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "DistribSpeciale=@DistribSpeciale," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "CPostal=@CPostal," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "Commune=@Commune," & Environment.NewLine &
                "       " & vbTab & vbTab & vbTab & "Pays=@Pays," & Environment.NewLine &
                "                DiminutionHT=@DiminutionHT," & Environment.NewLine &
                "                DiminutionTVA=@DiminutionTVA," & Environment.NewLine &
                "                DiminutionTTC=@DiminutionTTC," & Environment.NewLine &
                "                TotalHT=@TotalHT," & Environment.NewLine &
                "                TotalTVA=@TotalTVA," & Environment.NewLine &
                "                TotalTTC=@TotalTTC," & Environment.NewLine &
                "                BellemexCleRdo=@BellemexCleRdo," & Environment.NewLine &
                "                BellemexUserCreation=@BellemexUserCreation" & Environment.NewLine &
                "            WHERE IdFacture=@IdFacture;" & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
                "            WHERE IdFacture = @IdFacture;" & Environment.NewLine &
                "END")

            ' Every join except the one on FAC_MUSE_TITRE is an inner join. An invoice with no
            ' matching prestation, organisme, TypeFacture label, OrigineCreation label, or Statut
            ' label under both FASTAC and FASTAL is left out of this view. An invoice with a NULL
            ' CdPrestation is left out as well.
            Me.EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT f.IdFacture," & Environment.NewLine &
                "         f.TypeTiers," & Environment.NewLine &
                "         f.NumeroTiers," & Environment.NewLine &
                "         f.NumDetenteur," & Environment.NewLine &
                "         f.TypeFacture," & Environment.NewLine &
                "         f.Annee," & Environment.NewLine &
                "         f.NumOrdre," & Environment.NewLine &
                "         f.CdOrganisme," & Environment.NewLine &
                "         f.Destinataire1," & Environment.NewLine &
                "         f.Destinataire2," & Environment.NewLine &
                "         f.ComplAdresse," & Environment.NewLine &
                "         f.AdresseVoie," & Environment.NewLine &
                "         f.DistribSpeciale," & Environment.NewLine &
                "         f.CPostal," & Environment.NewLine &
                "         f.Commune," & Environment.NewLine &
                "         f.Pays," & Environment.NewLine &
                "         f.DtCreation," & Environment.NewLine &
                "         f.UserCreation," & Environment.NewLine &
                "         f.OrigineCreation," & Environment.NewLine &
                "         f.DtMiseEnFact," & Environment.NewLine &
                "         f.CdDemandeFact," & Environment.NewLine &
                "         f.DtLimitePaiement," & Environment.NewLine &
                "         f.Annule," & Environment.NewLine &
                "         f.DtValeur," & Environment.NewLine &
                "         f.Statut," & Environment.NewLine &
                "         f.DtAnnulation," & Environment.NewLine &
                "         f.MotifAnnulation," & Environment.NewLine &
                "         f.UserAnnulation," & Environment.NewLine &
                "         f.Observations," & Environment.NewLine &
                "         f.SectCL," & Environment.NewLine &
                "         f.MoisCL," & Environment.NewLine &
                "         f.DtRealisationPrestation," & Environment.NewLine &
                "         f.CdCommande," & Environment.NewLine &
                "         f.CdComplCotisation," & Environment.NewLine &
                "         f.CdPrestation," & Environment.NewLine &
                "         f.CdLotPaiements," & Environment.NewLine &
                "         f.OrdreLotPaiements," & Environment.NewLine &
                "         p.CodePrestation," & Environment.NewLine &
                "         p.CdCategorie AS CategoriePrestation," & Environment.NewLine &
                "         p.LibPrestation," & Environment.NewLine &
                "         RF_FATYFA.LibRef AS LibTypeFacture," & Environment.NewLine &
                "         RF_FAORIG.LibRef AS LibOrigineCreation," & Environment.NewLine &
                "         RF_FASTAL.LibRef AS LibStatutLong," & Environment.NewLine &
                "         RF_FASTAC.LibRef AS LibStatutCourt," & Environment.NewLine &
                "         o.CodeComptabilite," & Environment.NewLine &
                "         o.LibelleCourt AS LibOrganismeNomCourt," & Environment.NewLine &
                "         o.LibelleLong AS LibOrganismeNomLong," & Environment.NewLine &
                "         f.NbArticles," & Environment.NewLine &
                "         f.BrutHT," & Environment.NewLine &
                "         f.BrutTVA," & Environment.NewLine &
                "         f.BrutTTC," & Environment.NewLine &
                "         f.RemiseHT," & Environment.NewLine &
                "         f.RemiseTVA," & Environment.NewLine &
                "         f.RemiseTTC," & Environment.NewLine &
                "         f.NetHT," & Environment.NewLine &
                "         f.NetTVA," & Environment.NewLine &
                "         f.NetTTC," & Environment.NewLine &
                "         f.NbPaiements," & Environment.NewLine &
                "         f.DerniereDatePaiement," & Environment.NewLine &
                "         f.TotalPaye," & Environment.NewLine &
                "         f.ResteAPayer," & Environment.NewLine &
                "         f.CdBordereauATM," & Environment.NewLine &
                "         f.CdMuseTitre," & Environment.NewLine &
                "         f.AjustementSuiteTitre," & Environment.NewLine &
                "         f.BellemexCleRdo," & Environment.NewLine &
                "         f.BellemexUserCreation," & Environment.NewLine &
                "         tit.CdComptabilite," & Environment.NewLine &
                "         tit.Exercice," & Environment.NewLine &
                "         tit.DtTitre," & Environment.NewLine &
                "         tit.NumTitre," & Environment.NewLine &
                "         tit.ResteAPayer AS ResteAPayerTitre," & Environment.NewLine &
                "         tit.TotalTTC AS TotalTtcTitre," & Environment.NewLine &
                "         tit.DtDerniereRelance," & Environment.NewLine &
                "         tit.NiveauRelance" & Environment.NewLine &
                "  FROM ((((((dbo.FAC_FACTURE f" & Environment.NewLine &
                "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine &
                "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine &
                "  LEFT JOIN dbo.FAC_MUSE_TITRE tit ON f.CdMuseTitre = tit.IdMuseTitre)" & Environment.NewLine &
                "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine &
                "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine &
                "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine &
                "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

            ' Only invoices with a CdComplCotisation that matches a FAC_COMPL_COTISATION row
            ' appear here, because of the inner join. This view reads V_FAC_FACTURE's columns by
            ' their aliases (CategoriePrestation, LibTypeFacture, ResteAPayerTitre and so on).
            ' Renaming any of them there breaks this CREATE.
            Me.EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT f.IdFacture," & Environment.NewLine &
                "         f.TypeTiers," & Environment.NewLine &
                "         f.NumeroTiers," & Environment.NewLine &
                "         f.NumDetenteur," & Environment.NewLine &
                "         f.TypeFacture," & Environment.NewLine &
                "         f.Annee," & Environment.NewLine &
                "         f.NumOrdre," & Environment.NewLine &
                "         f.CdOrganisme," & Environment.NewLine &
                "         f.Destinataire1," & Environment.NewLine &
                "         f.Destinataire2," & Environment.NewLine &
                "         f.ComplAdresse," & Environment.NewLine &
                "         f.AdresseVoie," & Environment.NewLine &
                "         f.DistribSpeciale," & Environment.NewLine &
                "         f.CPostal," & Environment.NewLine &
                "         f.Commune," & Environment.NewLine &
                "         f.Pays," & Environment.NewLine &
                "         f.DtCreation," & Environment.NewLine &
                "         f.UserCreation," & Environment.NewLine &
                "         f.OrigineCreation," & Environment.NewLine &
                "         f.DtMiseEnFact," & Environment.NewLine &
                "         f.CdDemandeFact," & Environment.NewLine &
                "         f.DtLimitePaiement," & Environment.NewLine &
                "         f.Annule," & Environment.NewLine &
                "         f.DtValeur," & Environment.NewLine &
                "         f.Statut," & Environment.NewLine &
                "         f.DtAnnulation," & Environment.NewLine &
                "         f.MotifAnnulation," & Environment.NewLine &
                "         f.UserAnnulation," & Environment.NewLine &
                "         f.Observations," & Environment.NewLine &
                "         f.SectCL," & Environment.NewLine &
                "         f.MoisCL," & Environment.NewLine &
                "         f.DtRealisationPrestation," & Environment.NewLine &
                "         f.CdCommande," & Environment.NewLine &
                "         f.CdComplCotisation," & Environment.NewLine &
                "         f.CdPrestation," & Environment.NewLine &
                "         f.CdLotPaiements," & Environment.NewLine &
                "         f.OrdreLotPaiements," & Environment.NewLine &
                "         f.CodePrestation," & Environment.NewLine &
                "         f.CategoriePrestation," & Environment.NewLine &
                "         f.LibPrestation," & Environment.NewLine &
                "         f.LibTypeFacture," & Environment.NewLine &
                "         f.LibOrigineCreation," & Environment.NewLine &
                "         f.LibStatutLong," & Environment.NewLine &
                "         f.LibStatutCourt," & Environment.NewLine &
                "         f.CodeComptabilite," & Environment.NewLine &
                "         f.LibOrganismeNomCourt," & Environment.NewLine &
                "         f.LibOrganismeNomLong," & Environment.NewLine &
                "         f.NbArticles," & Environment.NewLine &
                "         f.BrutHT," & Environment.NewLine &
                "         f.BrutTVA," & Environment.NewLine &
                "         f.BrutTTC," & Environment.NewLine &
                "         f.RemiseHT," & Environment.NewLine &
                "         f.RemiseTVA," & Environment.NewLine &
                "         f.RemiseTTC," & Environment.NewLine &
                "         f.NetHT," & Environment.NewLine &
                "         f.NetTVA," & Environment.NewLine &
                "         f.NetTTC," & Environment.NewLine &
                "         f.NbPaiements," & Environment.NewLine &
                "         f.DerniereDatePaiement," & Environment.NewLine &
                "         f.TotalPaye," & Environment.NewLine &
                "         f.ResteAPayer," & Environment.NewLine &
                "         f.CdBordereauATM," & Environment.NewLine &
                "         f.CdMuseTitre," & Environment.NewLine &
                "         f.AjustementSuiteTitre," & Environment.NewLine &
                "         f.BellemexCleRdo," & Environment.NewLine &
                "         f.BellemexUserCreation," & Environment.NewLine &
                "         f.CdComptabilite," & Environment.NewLine &
                "         f.Exercice," & Environment.NewLine &
                "         f.DtTitre," & Environment.NewLine &
                "         f.NumTitre," & Environment.NewLine &
                "         f.TotalTtcTitre," & Environment.NewLine &
                "         f.ResteAPayerTitre," & Environment.NewLine &
                "         f.DtDerniereRelance," & Environment.NewLine &
                "         f.NiveauRelance," & Environment.NewLine &
                "         c.CdTypeCotisation," & Environment.NewLine &
                "         c.Commentaire," & Environment.NewLine &
                "         c.Categorie," & Environment.NewLine &
                "         c.AdhNotifElectronique," & Environment.NewLine &
                "         c.DtEditLivreBovin," & Environment.NewLine &
                "         c.NbBovins," & Environment.NewLine &
                "         c.NbPagesLivreBovin," & Environment.NewLine &
                "         c.NbMvtPapier," & Environment.NewLine &
                "         c.NbMvtElectronique," & Environment.NewLine &
                "         c.NbMvtIgnore," & Environment.NewLine &
                "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & Environment.NewLine &
                "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & Environment.NewLine &
                "          WHEN 0" & Environment.NewLine &
                "          THEN 0" & Environment.NewLine &
                "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & Environment.NewLine &
                "          END) AS TauxNotifElectronique," & Environment.NewLine &
                "         c.AvecRemise," & Environment.NewLine &
                "         c.QuantiteRemise," & Environment.NewLine &
                "         c.AvecRemiseNotifElectronique," & Environment.NewLine &
                "         c.AvecPartASDA," & Environment.NewLine &
                "         c.AvecPartGDS," & Environment.NewLine &
                "         c.AvecPartFDSEA," & Environment.NewLine &
                "         c.AvecPartEDE," & Environment.NewLine &
                "         c.AvecPartCaisseSolidarite," & Environment.NewLine &
                "         c.AvecRemboursementN98," & Environment.NewLine &
                "         c.NbTotalN98," & Environment.NewLine &
                "         c.NbRemboursementN98," & Environment.NewLine &
                "         c.AvecCvoBovins," & Environment.NewLine &
                "         c.UbeVache," & Environment.NewLine &
                "         c.UbeAutreBovins," & Environment.NewLine &
                "         c.AvecForfaitBovins," & Environment.NewLine &
                "         c.AvecNbBovins," & Environment.NewLine &
                "         c.AvecForfaitOC," & Environment.NewLine &
                "         c.AvecForfaitCvoOC," & Environment.NewLine &
                "         c.AvecCvoOvins," & Environment.NewLine &
                "         c.AvecCvoCaprins," & Environment.NewLine &
                "         c.AnneeRecensementOC," & Environment.NewLine &
                "         c.OvinsLaitReproducteurs," & Environment.NewLine &
                "         c.OvinsViandeReproducteurs," & Environment.NewLine &
                "         c.CaprinsLaitReproducteurs," & Environment.NewLine &
                "         c.CaprinsViandeReproducteurs," & Environment.NewLine &
                "         c.OvinsEngraissesAnneePassee," & Environment.NewLine &
                "         c.CaprinsEngraissesAnneePassee," & Environment.NewLine &
                "         c.ModeNbBovins," & Environment.NewLine &
                "         c.AvecAboNotifElec," & Environment.NewLine &
                "         c.EstAboEstElevageBovin," & Environment.NewLine &
                "         c.EstAboEstElevageOvin," & Environment.NewLine &
                "         c.EstAboSiteNeutreBovin," & Environment.NewLine &
                "         c.EstAboSiteNeutreOvin," & Environment.NewLine &
                "         c.EstAboFTP," & Environment.NewLine &
                "         c.AvecAboCPB," & Environment.NewLine &
                "         c.AvecDocCircOC," & Environment.NewLine &
                "         c.NbDocCircOC," & Environment.NewLine &
                "         c.CdTransfertDetteAtm," & Environment.NewLine &
                "         c.AvecForfaitElevageBovin," & Environment.NewLine &
                "         c.AvecForfaitElevageBovinGDS," & Environment.NewLine &
                "         c.AvecForfaitElevageVolaille," & Environment.NewLine &
                "         c.AvecCvoVolaille," & Environment.NewLine &
                "         c.AvecPartCaisseSolidarite2," & Environment.NewLine &
                "         c.AvecFactBouclesN10," & Environment.NewLine &
                "         c.NbBouclesN10HDX," & Environment.NewLine &
                "         c.NbBouclesN10FDX," & Environment.NewLine &
                "         c.AvecFactBouclesR2Elec," & Environment.NewLine &
                "         c.NbBouclesR2HDX," & Environment.NewLine &
                "         c.NbBouclesR2FDX," & Environment.NewLine &
                "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille," & Environment.NewLine &
                "         c.CdComplCotisTrfAtm," & Environment.NewLine &
                "         c.CdOrganismePrest," & Environment.NewLine &
                "         c.AvecForfaitCvoBovins," & Environment.NewLine &
                "         c.AvecPartGdsAsdaRech," & Environment.NewLine &
                "         c.AvecPartFMSE," & Environment.NewLine &
                "         c.AvecPartCaisseCoupDur," & Environment.NewLine &
                "         c.AvecForfaitElevageOcGds," & Environment.NewLine &
                "         c.AvecPartGdsOC," & Environment.NewLine &
                "         c.AvecPartFmseOC," & Environment.NewLine &
                "         c.AvecNewForfaitCvoOC," & Environment.NewLine &
                "         c.OvinsLaitNesAnneePassee," & Environment.NewLine &
                "         c.OvinsViandeNesAnneePassee," & Environment.NewLine &
                "         c.CaprinsLaitNesAnneePassee," & Environment.NewLine &
                "         c.CaprinsViandeNesAnneePassee," & Environment.NewLine &
                "         c.AvecCvoOvinsCaprins," & Environment.NewLine &
                "         c.AvecCaisseCoupDurVolaille," & Environment.NewLine &
                "         c.NbCaisseCoupDurVolaille," & Environment.NewLine &
                "         c.AvecFactMouvements," & Environment.NewLine &
                "         c.DtMinAboNotifBovin" & Environment.NewLine &
                "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
                "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
                "  ON vol.CdComplCotisation = c.IdComplCotisation;")
        End Sub

    End Class
End Namespace
