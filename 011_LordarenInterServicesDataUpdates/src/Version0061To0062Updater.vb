' Upgrades an InterServices SQL Server database from schema version 61 to version 62 by adding
' commands to the queue of BaseSqlServerUpdater. FillSqlCommands, an override of the base updater,
' calls three helpers in a fixed order, and each helper adds new columns or views before the
' statements that depend on them. Two procedures read a new payment/bordereau view. Three
' procedures are altered to read or write the new columns. The class holds no state of its own,
' and everything it produces goes through the base class Enqueue methods.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
  ''' <summary>
  ''' The class is sealed and Friend, so only this assembly can build it, and it has no fields.
  ''' </summary>
  Friend NotInheritable Class Version0061To0062Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' The values 61 and 62 match the From/To pair in the class name. A fresh checker and a
      ' worker from InterServicesDataWorker.NewInstance go to the base constructor with them.
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 61, 62)
    End Sub

    ''' <summary>
    ''' The helpers add commands in the order they are called here, so a later helper's commands
    ''' come after those of an earlier one; new version-62 steps belong in a helper called from this
    ''' method.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      MajCommande()
      MajElementsForBordereauATM()
      MajComptabilite()
    End Sub

#Region "Migration Method"
    Private Sub MajCommande()
      ' BonCommandeUid must exist on FAC_CDE_COMMANDE before the ALTER PROCEDURE below is
      ' compiled, because SQL Server rejects a procedure that names an unknown column of an
      ' existing table; that is why the column is queued first.
      EnqueueCreateColumn("dbo", "FAC_CDE_COMMANDE", "BonCommandeUid", "varchar(20)", True)
      ' The procedure branches on @MODE. With 'I' it inserts a row with DtCreation set by
      ' GETDATE() and returns the new key in @IdCommande through SCOPE_IDENTITY. With 'U' it
      ' overwrites every column except DtCreation on the row matching @IdCommande, with 'D' it
      ' deletes that row, and any other value does nothing. @BonCommandeUid is declared without a
      ' default, so every caller must now pass it or the call fails.
      EnqueueWithInfo(
        "ALTER PROCEDURE dbo.Action_FAC_CDE_COMMANDE" & Environment.NewLine &
        "       @MODE char(1)," & Environment.NewLine &
        "       @IdCommande int OUTPUT," & Environment.NewLine &
        "       @NumCommande smallint," & Environment.NewLine &
        "       @CdAnnee char(2)," & Environment.NewLine &
        "       @CdPrestation int," & Environment.NewLine &
        "       @TypeTiers int," & Environment.NewLine &
        "       @CpTiers char(2)," & Environment.NewLine &
        "       @NumTiers char(8)," & Environment.NewLine &
        "       @CdFabricant varchar(1)," & Environment.NewLine &
        "       @TypeFacture char(1)," & Environment.NewLine &
        "       @TypePaiement varchar(1)," & Environment.NewLine &
        "       @DetailPaiement varchar(50)," & Environment.NewLine &
        "       @Commentaire varchar(255)," & Environment.NewLine &
        "       @CdOrganisme char(5)," & Environment.NewLine &
        "       @CdLotCommandes int," & Environment.NewLine &
        "       @MoisCL varchar(6)," & Environment.NewLine &
        "       @SectCL varchar(3)," & Environment.NewLine &
        "       @DtValeur datetime," & Environment.NewLine &
        "       @DtRealisationPrestation datetime," & Environment.NewLine &
        "       @NumDetenteur varchar(12)," & Environment.NewLine &
        "       @BonCommandeUid varchar(20)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        "     IF (@MODE='I')" & Environment.NewLine &
        "            BEGIN" & Environment.NewLine &
        "            INSERT INTO dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
        "                   (NumCommande," & Environment.NewLine &
        "                    CdAnnee," & Environment.NewLine &
        "                    CdPrestation," & Environment.NewLine &
        "                    TypeTiers," & Environment.NewLine &
        "                    CpTiers," & Environment.NewLine &
        "                    NumTiers," & Environment.NewLine &
        "                    DtCreation," & Environment.NewLine &
        "                    CdFabricant," & Environment.NewLine &
        "                    TypeFacture," & Environment.NewLine &
        "                    TypePaiement," & Environment.NewLine &
        "                    DetailPaiement," & Environment.NewLine &
        "                    Commentaire," & Environment.NewLine &
        "                    CdOrganisme," & Environment.NewLine &
        "                    CdLotCommandes," & Environment.NewLine &
        "                    MoisCL," & Environment.NewLine &
        "                    SectCL," & Environment.NewLine &
        "                    DtValeur," & Environment.NewLine &
        "                    DtRealisationPrestation," & Environment.NewLine &
        "                    NumDetenteur," & Environment.NewLine &
        "                    BonCommandeUid)" & Environment.NewLine &
        "            VALUES" & Environment.NewLine &
        "                   (@NumCommande," & Environment.NewLine &
        "                    @CdAnnee," & Environment.NewLine &
        "                    @CdPrestation," & Environment.NewLine &
        "                    @TypeTiers," & Environment.NewLine &
        "                    @CpTiers," & Environment.NewLine &
        "                    @NumTiers," & Environment.NewLine &
        "                    GETDATE()," & Environment.NewLine &
        "                    @CdFabricant," & Environment.NewLine &
        "                    @TypeFacture," & Environment.NewLine &
        "                    @TypePaiement," & Environment.NewLine &
        "                    @DetailPaiement," & Environment.NewLine &
        "                    @Commentaire," & Environment.NewLine &
        "                    @CdOrganisme," & Environment.NewLine &
        "                    @CdLotCommandes," & Environment.NewLine &
        "                    @MoisCL," & Environment.NewLine &
        "                    @SectCL," & Environment.NewLine &
        "                    @DtValeur," & Environment.NewLine &
        "                    @DtRealisationPrestation," & Environment.NewLine &
        "                    @NumDetenteur," & Environment.NewLine &
        "                    @BonCommandeUid);" & Environment.NewLine &
        "            SET @IdCommande = SCOPE_IDENTITY();" & Environment.NewLine &
        "            END" & Environment.NewLine &
        Environment.NewLine &
        "     IF (@MODE='U')" & Environment.NewLine &
        "            UPDATE dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
        "            SET NumCommande=@NumCommande," & Environment.NewLine &
        "                CdAnnee=@CdAnnee," & Environment.NewLine &
        "                CdPrestation=@CdPrestation," & Environment.NewLine &
        "                TypeTiers=@TypeTiers," & Environment.NewLine &
        "                CpTiers=@CpTiers," & Environment.NewLine &
        "                NumTiers=@NumTiers," & Environment.NewLine &
        "                CdFabricant=@CdFabricant," & Environment.NewLine &
        "                TypeFacture=@TypeFacture," & Environment.NewLine &
        "                TypePaiement=@TypePaiement," & Environment.NewLine &
        "                DetailPaiement=@DetailPaiement," & Environment.NewLine &
        "                Commentaire=@Commentaire," & Environment.NewLine &
        "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
        "                CdLotCommandes=@CdLotCommandes," & Environment.NewLine &
        "                MoisCL=@MoisCL," & Environment.NewLine &
        "                SectCL=@SectCL," & Environment.NewLine &
        "                DtValeur=@DtValeur," & Environment.NewLine &
        "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine &
        "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
        "                BonCommandeUid=@BonCommandeUid" & Environment.NewLine &
        "            WHERE IdCommande=@IdCommande;" & Environment.NewLine &
        Environment.NewLine &
        "     IF (@MODE='D')" & Environment.NewLine &
        "            DELETE FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
        "            WHERE IdCommande = @IdCommande;" & Environment.NewLine &
        Environment.NewLine &
        "END")
    End Sub

    ''' <summary>
    ''' Adds a view that pairs each payment with its bordereau, then rewrites both DisponibleATM
    ''' queries. An invoice is now left out when any of its payments sits on a bordereau with a
    ''' non-null CdBordereauATM, on top of the check on the invoice's own CdBordereauATM.
    ''' </summary>
    Private Sub MajElementsForBordereauATM()
      ' WITH SCHEMABINDING requires the two-part dbo names and the explicit column list used here,
      ' and while the view exists it blocks changes to FAC_PAIEMENT or FAC_BORDEREAU that would
      ' affect these columns. The INNER JOIN drops payments with no matching bordereau, so the
      ' view lists only payments already on a bordereau. b.DtValidation is aliased because
      ' p.DtValidation already uses that name. CREATE VIEW must be the only statement in its
      ' batch, so it is added as a command of its own.
      EnqueueWithInfo(
        "CREATE VIEW dbo.V_FAC_PAIEMENT_BORDEREAU" & Environment.NewLine &
        "WITH SCHEMABINDING" & Environment.NewLine &
        "AS" & Environment.NewLine &
        Environment.NewLine &
        "  SELECT p.IdPaiement," & Environment.NewLine &
        "  " & vbTab & vbTab & " p.CdFacture," & Environment.NewLine &
        "         p.DtPaiement," & Environment.NewLine &
        "         p.MontantPaye," & Environment.NewLine &
        "         p.DtValidation," & Environment.NewLine &
        "         p.CdTypeValidation," & Environment.NewLine &
        "         p.Detail," & Environment.NewLine &
        "         p.EstAutomatique," & Environment.NewLine &
        "         b.IdBordereau," & Environment.NewLine &
        "         b.AnneeCompta," & Environment.NewLine &
        "         b.NumOrdre," & Environment.NewLine &
        "         b.TypeBordereau," & Environment.NewLine &
        "         b.DtEmission," & Environment.NewLine &
        "         b.DtValidation as DtValidationBordereau," & Environment.NewLine &
        "         b.CdOrganisme," & Environment.NewLine &
        "         b.CdTypeCotisation," & Environment.NewLine &
        "         b.CdBordereauATM" & Environment.NewLine &
        "  FROM dbo.FAC_PAIEMENT p" & Environment.NewLine &
        "  INNER JOIN dbo.FAC_BORDEREAU b" & Environment.NewLine &
        "  ON p.CdBordereau = b.IdBordereau;"
      )

      ' Returns bilan rows for invoices of one organisme and title year that have a title number,
      ' have nothing left to pay, have no ATM bordereau of their own and are not cancelled. The
      ' LEFT JOIN together with pa.CdBordereauATM IS NULL acts as an anti-join: an invoice with no
      ' payment on an ATM bordereau keeps its bilan rows with NULL pa columns, and an invoice with
      ' such a payment is dropped. A @FilterCdDemFact of 0 or below turns the filter off, 17 keeps
      ' only CdDemandeFact = 17, and NULL matches nothing because both comparisons are unknown.
      EnqueueWithInfo(
        "ALTER PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM" & Environment.NewLine &
        "       @CdOrganisme char(5)," & Environment.NewLine &
        "       @AnneeTitre char(2)," & Environment.NewLine &
        "       @FilterCdDemFact int /* Le filtre est actif si la valeur est supérieure à 0 */" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        Environment.NewLine &
        "     SELECT bil.*" & Environment.NewLine &
        "     FROM dbo.V_FAC_FACTURE fa" & Environment.NewLine &
        "     INNER JOIN dbo.V_FAC_BILAN_CVO_Facture bil ON fa.IdFacture = bil.CdFacture" & Environment.NewLine &
        "     LEFT JOIN dbo.V_FAC_PAIEMENT_BORDEREAU pa ON pa.CdFacture = fa.IdFacture AND pa.CdBordereauATM IS NOT NULL" & Environment.NewLine &
        "     WHERE ((fa.AnneeTitre=@AnneeTitre)" & Environment.NewLine &
        "        AND (fa.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
        "        AND (fa.NumTitre IS NOT NULL)" & Environment.NewLine &
        "        AND (fa.ResteAPayer=0)" & Environment.NewLine &
        "        AND (fa.CdBordereauATM IS NULL)" & Environment.NewLine &
        "        AND (fa.Annule=0)" & Environment.NewLine &
        "        AND (pa.CdBordereauATM IS NULL)" & Environment.NewLine &
        "        AND ((@FilterCdDemFact<=0) OR ((@FilterCdDemFact>0) AND (fa.CdDemandeFact=@FilterCdDemFact))))" & Environment.NewLine &
        "     ORDER BY fa.NumTitre ASC;" & Environment.NewLine &
        Environment.NewLine &
        "END"
      )

      ' The inner query keeps invoices with at least one article whose reference TypeSpecial
      ' matches @TypeSpecial through LIKE, so wildcards such as '%' work. GROUP BY IdFacture
      ' collapses invoices with several matching articles into one id, so each available invoice
      ' appears once. The outer query reads its columns from the FAC_FACTURE table rather than the
      ' view. It then applies the organisme and year checks, the same payment anti-join and the
      ' same CdDemandeFact filter as the bilan procedure, and orders by NumTitre ascending.
      EnqueueWithInfo(
        "ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_DisponibleATM" & Environment.NewLine &
        "       @CdOrganisme char(5)," & Environment.NewLine &
        "       @AnneeTitre char(2)," & Environment.NewLine &
        "       @TypeSpecial varchar(6)," & Environment.NewLine &
        "       @FilterCdDemFact int /* Le filtre est actif si la valeur est supérieure à 0 */" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        Environment.NewLine &
        "     SELECT fa.*" & Environment.NewLine &
        "     FROM (SELECT f.IdFacture" & Environment.NewLine &
        "           FROM (((dbo.V_FAC_FACTURE f" & Environment.NewLine &
        "           INNER JOIN dbo.FAC_ARTICLE a ON f.IdFacture = a.CdFacture)" & Environment.NewLine &
        "           INNER JOIN dbo.FAC_TARIF_ARTICLE t ON a.CdTarifArticle = t.IdTarifArticle)" & Environment.NewLine &
        "           INNER JOIN dbo.FAC_REFERENCE_ARTICLES r ON (t.CdReference = r.IdReference) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdCategorie = r.CdCategorie))" & Environment.NewLine &
        "           WHERE ((r.TypeSpecial LIKE @TypeSpecial) AND (f.NumTitre IS NOT NULL) AND (f.ResteAPayer=0) AND (f.CdBordereauATM IS NULL) AND (f.Annule=0))" & Environment.NewLine &
        "           GROUP BY f.IdFacture) AS FactDispo" & Environment.NewLine &
        "     INNER JOIN dbo.FAC_FACTURE fa ON FactDispo.IdFacture = fa.IdFacture" & Environment.NewLine &
        "     LEFT JOIN dbo.V_FAC_PAIEMENT_BORDEREAU pa ON pa.CdFacture = fa.IdFacture AND pa.CdBordereauATM IS NOT NULL" & Environment.NewLine &
        "     WHERE ((fa.AnneeTitre=@AnneeTitre)" & Environment.NewLine &
        "        AND (fa.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
        "        AND (pa.CdBordereauATM IS NULL)" & Environment.NewLine &
        "        AND ((@FilterCdDemFact<=0) OR ((@FilterCdDemFact>0) AND (fa.CdDemandeFact=@FilterCdDemFact))))" & Environment.NewLine &
        "     ORDER BY fa.NumTitre;" & Environment.NewLine &
        Environment.NewLine &
        "END"
      )
    End Sub

    Private Sub MajComptabilite()
      ' Both new columns are queued before Action_REF_COMPTABILITE is altered, because the
      ' procedure's INSERT and UPDATE name them and would not compile against the table without
      ' them.
      EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "DtMajEtatRestes", "datetime", True)
      EnqueueCreateColumn("dbo", "REF_COMPTABILITE", "UserMajEtatRestes", "varchar(50)", True)
      ' With 'I' the procedure inserts all eleven columns, including the key IdComptabilite that
      ' the caller supplies. With 'U' it overwrites every column except IdComptabilite, including
      ' DtMajEtatRestes and UserMajEtatRestes, so a caller that only edits other fields must
      ' resend the current values of these two to keep them. 'D' deletes the row, and any other
      ' mode does nothing. Neither new parameter has a default, so every call must now pass both.
      EnqueueWithInfo(
        "ALTER PROCEDURE dbo.Action_REF_COMPTABILITE" & Environment.NewLine &
        "       @MODE char(1)," & Environment.NewLine &
        "       @IdComptabilite varchar(3)," & Environment.NewLine &
        "       @Libelle varchar(100)," & Environment.NewLine &
        "       @CodeLogiciel varchar(4)," & Environment.NewLine &
        "       @NumEmetteurPrelAuto varchar(6)," & Environment.NewLine &
        "       @Rib varchar(100)," & Environment.NewLine &
        "       @Iban varchar(100)," & Environment.NewLine &
        "       @Bic varchar(100)," & Environment.NewLine &
        "       @DomiciliationRib varchar(100)," & Environment.NewLine &
        "       @OrdreCheque varchar(100)," & Environment.NewLine &
        "       @DtMajEtatRestes datetime," & Environment.NewLine &
        "       @UserMajEtatRestes varchar(50)" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        Environment.NewLine &
        "     IF (@MODE='I')" & Environment.NewLine &
        "     BEGIN" & Environment.NewLine &
        "            INSERT INTO dbo.REF_COMPTABILITE" & Environment.NewLine &
        "                   (IdComptabilite," & Environment.NewLine &
        "                    Libelle," & Environment.NewLine &
        "                    CodeLogiciel," & Environment.NewLine &
        "                    NumEmetteurPrelAuto," & Environment.NewLine &
        "                    Rib," & Environment.NewLine &
        "                    Iban," & Environment.NewLine &
        "                    Bic," & Environment.NewLine &
        "                    DomiciliationRib," & Environment.NewLine &
        "                    OrdreCheque," & Environment.NewLine &
        "                    DtMajEtatRestes," & Environment.NewLine &
        "                    UserMajEtatRestes)" & Environment.NewLine &
        "            VALUES" & Environment.NewLine &
        "                   (@IdComptabilite," & Environment.NewLine &
        "                    @Libelle," & Environment.NewLine &
        "                    @CodeLogiciel," & Environment.NewLine &
        "                    @NumEmetteurPrelAuto," & Environment.NewLine &
        "                    @Rib," & Environment.NewLine &
        "                    @Iban," & Environment.NewLine &
        "                    @Bic," & Environment.NewLine &
        "                    @DomiciliationRib," & Environment.NewLine &
        "                    @OrdreCheque," & Environment.NewLine &
        "                    @DtMajEtatRestes," & Environment.NewLine &
        "                    @UserMajEtatRestes);" & Environment.NewLine &
        "     END" & Environment.NewLine &
        Environment.NewLine &
        "     IF (@MODE='U')" & Environment.NewLine &
        "            UPDATE dbo.REF_COMPTABILITE" & Environment.NewLine &
        "            SET CodeLogiciel=@CodeLogiciel," & Environment.NewLine &
        "                Libelle=@Libelle," & Environment.NewLine &
        "                NumEmetteurPrelAuto=@NumEmetteurPrelAuto," & Environment.NewLine &
        "                Rib=@Rib," & Environment.NewLine &
        "                Iban=@Iban," & Environment.NewLine &
        "                Bic=@Bic," & Environment.NewLine &
        "                DomiciliationRib=@DomiciliationRib," & Environment.NewLine &
        "                OrdreCheque=@OrdreCheque," & Environment.NewLine &
        "                DtMajEtatRestes=@DtMajEtatRestes," & Environment.NewLine &
        "                UserMajEtatRestes=@UserMajEtatRestes" & Environment.NewLine &
        "            WHERE IdComptabilite=@IdComptabilite;" & Environment.NewLine &
        Environment.NewLine &
        "     IF (@MODE='D')" & Environment.NewLine &
        "            DELETE FROM dbo.REF_COMPTABILITE" & Environment.NewLine &
        "            WHERE IdComptabilite = @IdComptabilite;" & Environment.NewLine &
        Environment.NewLine &
        "END")
    End Sub
#End Region

  End Class
End Namespace
