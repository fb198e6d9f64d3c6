Option Explicit On
Option Strict On

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
   ''' <summary>
   ''' Moves the schema from version 36 to 37. Statements run in the order they are queued, and
   ''' later steps rely on earlier ones: views bound to ede.EDI_HISTO are dropped before its columns
   ''' change, and are recreated only after the table has its final shape. Reordering the calls
   ''' below can leave the update failing halfway.
   ''' </summary>
   Friend NotInheritable Class Version0036To0037Updater
      Inherits BaseSqlServerUpdater

      ''' <summary>
      ''' Each updater gets its data worker from EdeDataWorker.NewInstance and a new EdeDataChecker,
      ''' and passes both to the base class together with the version pair.
      ''' </summary>
      Public Sub New()
         ' 36 is the schema version this update expects to find, and 37 is the version it leaves
         ' behind. Both numbers must match the class name and the neighbouring updaters, or the
         ' chain of updates skips or repeats a step.
         MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 36, 37)
      End Sub

      ''' <summary>
      ''' Queues every statement of the 36-to-37 update. Nothing is executed here. The order of the
      ''' calls is the execution order, so a new statement must go after everything it depends on
      ''' and before everything that depends on it.
      ''' </summary>
      Protected Overrides Sub FillSqlCommands()
         ' Dropping these objects is final for this version. Nothing below recreates them, so any
         ' code still using them stops working once the update has run.
         EnqueueDropView("dbo.V_CONTRAT_CL", False)
         ' This is dropped like the view above, and no statement queued later in this method
         ' refers to this name again.
         EnqueueDropView("dbo.V_GRC_CHP", False)
         ' This is the last of the three dbo views removed here, and nothing later in this method
         ' recreates it or reads from it.
         EnqueueDropView("dbo.V_GRC_EGET", False)
         ' This procedure is dropped without a replacement. Callers of this name fail after the
         ' update.
         EnqueueDropProcedure("dbo.sp_get_V_EntrepriseAgricole_AdresseCourrier", False)
         ' This view is not recreated. The two procedures dropped further down go too, so nothing
         ' in version 37 still uses this name.
         EnqueueDropView("ede.V_ClientAsTiers", False)

         ' stats.V_ETAT_STOCK_N98 is dropped right after this, but the view recreated further down
         ' keeps every column read here. A herd with cattle present qualifies by rule 1 (births in
         ' 12 months, females over one year, TauxStockRestant at most @TauxLimite) or by rule 2 (2
         ' to 4 births, females, StockTotal exactly 1, rate above @TauxLimite). Both rules also
         ' need no order form in the last six months, or none ever. With @TauxLimite=20, a herd at
         ' 15 with 3 births passes rule 1, and at 30 it passes only if StockTotal is 1. HCP also
         ' covers a NULL category.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_bon_commande_bovin_pretabule" & Environment.NewLine &
                         "      @Departement varchar(3)," & Environment.NewLine &
                         "      @AdhCPL bit," & Environment.NewLine &
                         "      @AdhCPV bit," & Environment.NewLine &
                         "      @AdhHCP bit," & Environment.NewLine &
                         "      @AdhCPLV bit," & Environment.NewLine &
                         "      @TauxLimite int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Initialisation de la date limite du dernier bon envoyé (J - 6 mois)" & Environment.NewLine &
                         "  DECLARE @DtLimiteDernierBonCommande datetime;" & Environment.NewLine &
                         "  SELECT @DtLimiteDernierBonCommande = DATEADD(month,-6,GETDATE());" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Requête d'extraction des cheptels au format <tiers>" & Environment.NewLine &
                         "  WITH" & Environment.NewLine &
                         "  tmp_Selection" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT Chept.*" & Environment.NewLine &
                         "      FROM stats.V_ETAT_STOCK_N98 et" & Environment.NewLine &
                         "      INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chept" & Environment.NewLine &
                         "      ON Chept.NumeroTiers=et.Cheptel" & Environment.NewLine &
                         "      WHERE (et.NbTotalBovins>0) AND /* On ne prend que les cheptels avec des bovins présents */" & Environment.NewLine &
                         "            (" & Environment.NewLine &
                         "             (/* Règle 1 : Cheptels avec femelles de plus de 1 an" & Environment.NewLine &
                         "                                     des naissances les 12 derniers mois" & Environment.NewLine &
                         "                                     moins de @TauxLimite de stock restant" & Environment.NewLine &
                         "                                     pas de bon édité depuis au moins 6 mois */" & Environment.NewLine &
                         "                  (et.NbNaissances12mois>0)" & Environment.NewLine &
                         "              AND (et.NbFemellesPlus1an>0)" & Environment.NewLine &
                         "              AND (et.TauxStockRestant<=@TauxLimite)" & Environment.NewLine &
                         "              AND ((et.DtDernierEnvoiBonCommande<@DtLimiteDernierBonCommande) OR (et.DtDernierEnvoiBonCommande is null))" & Environment.NewLine &
                         "             )" & Environment.NewLine &
                         "           OR" & Environment.NewLine &
                         "             (/* Règle 2 : Cheptels avec femelles de plus de 1 an" & Environment.NewLine &
                         "                                         de 2 à 4 naissances les 12 derniers mois" & Environment.NewLine &
                         "                                         1 boucle dans le stock restant et un stock supérieur à @TauxLimite des besoins" & Environment.NewLine &
                         "                                         pas de bon édité depuis au moins 6 mois */" & Environment.NewLine &
                         "                  (et.NbNaissances12mois>=2)" & Environment.NewLine &
                         "              AND (et.NbNaissances12mois<=4)" & Environment.NewLine &
                         "              AND (et.NbFemellesPlus1an>0)" & Environment.NewLine &
                         "              AND (et.StockTotal=1)" & Environment.NewLine &
                         "              AND (et.TauxStockRestant>@TauxLimite)" & Environment.NewLine &
                         "              AND ((et.DtDernierEnvoiBonCommande<@DtLimiteDernierBonCommande) OR (et.DtDernierEnvoiBonCommande is null))" & Environment.NewLine &
                         "             )" & Environment.NewLine &
                         "            )" & Environment.NewLine &
                         "     )" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
                         "  SELECT *" & Environment.NewLine &
                         "  FROM tmp_Selection" & Environment.NewLine &
                         "  WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                         "         OR" & Environment.NewLine &
                         "         ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                         "         OR" & Environment.NewLine &
                         "         (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                         "         OR" & Environment.NewLine &
                         "         ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                         "        AND (NumeroTiers LIKE @Departement)" & Environment.NewLine &
                         "  ORDER BY NumeroTiers;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' Both stock views are schema-bound to ede.V_EDI_HISTO. SQL Server refuses to drop a
         ' schema-bound view while another schema-bound view references it, so these two must go
         ' before V_EDI_HISTO.
         EnqueueDropView("stats.V_ETAT_STOCK_N98", False)
         ' This view has the same dependency as the previous one and must be dropped at the same
         ' point, before ede.V_EDI_HISTO.
         EnqueueDropView("stats.V_ETAT_STOCK_N98_For_Access", False)
         ' V_EDI_HISTO is schema-bound to ede.EDI_HISTO. Columns of EDI_HISTO cannot be added,
         ' dropped or altered while it exists, so it must be dropped before the column work below.
         EnqueueDropView("ede.V_EDI_HISTO", False)
         ' The column is added as nullable varchar(16). Existing rows only get a value from the
         ' UPDATE below. It becomes NOT NULL only after that copy has run.
         EnqueueCreateColumn("ede", "EDI_HISTO", "NumeroTiers", "varchar(16)", False)
         ' The UPDATE below copies values only for rows with TypeTiers=1. Existing rows therefore
         ' have to come out of this step holding 1. If they were left NULL, their NumeroTiers
         ' would stay NULL, and the NOT NULL alteration further down would fail.
         EnqueueCreateColumn("ede", "EDI_HISTO", "TypeTiers", "int", False, False, "1")
         ' This must run after both new columns exist and before NumTiers is dropped, because it
         ' is the only step that carries the old numbers into NumeroTiers. A row whose NumTiers is
         ' NULL, or whose TypeTiers is not 1, is left with a NULL NumeroTiers and blocks the NOT
         ' NULL alteration.
         Enqueue("UPDATE ede.EDI_HISTO SET NumeroTiers=NumTiers WHERE TypeTiers=1;")
         ' SQL Server refuses to drop a column used by an index. Dropping the index here lets
         ' NumTiers go. It also means NumeroTiers has no index on it while its type and
         ' nullability are changed.
         EnqueueDropIndex("ede.EDI_HISTO", "EDI_HISTO_idx", False)
         ' After this step the old number exists only in NumeroTiers. The copy above must
         ' therefore have succeeded before this runs; rerunning the copy afterwards is impossible.
         EnqueueDropColumn("ede", "EDI_HISTO", "NumTiers", False)
         ' CpTiers is removed with no copy. From version 37 on, a history row is identified only
         ' by TypeTiers plus NumeroTiers.
         EnqueueDropColumn("ede", "EDI_HISTO", "CpTiers", False)
         ' This fails if any row still has a NULL NumeroTiers. ALTER COLUMN applies the database
         ' default collation unless one is given, so the collation is set explicitly. Comparisons
         ' on NumeroTiers are case-insensitive whatever the database default is.
         Enqueue("ALTER TABLE [ede].[EDI_HISTO] ALTER COLUMN [NumeroTiers] varchar(16) COLLATE French_CI_AS NOT NULL;")
         ' The index is rebuilt only after NumeroTiers has reached its final type and nullability.
         ' TypeTiers is the leading column, so lookups that filter on both columns, like the
         ' sp_getcol procedures below, can use it.
         EnqueueCreateIndex("ede.EDI_HISTO", "EDI_HISTO_idx", "TypeTiers, NumeroTiers", "INDEX")

         ' SCHEMABINDING requires two-part names and an explicit column list, with no *. Because
         ' of that, the table's columns cannot change again while this view exists. The inner join
         ' returns one row per follow-up row in EDI_HISTO_SUIVI, so a history with ranks 0, 1 and
         ' 2 appears three times, and a history with no follow-up row does not appear at all. A
         ' TypeEdition other than 1, including NULL, is labelled 'Ponctuelle'. Rang 0 gives
         ' 'Initial' and Rang 2 gives 'Relance n°2'. LblSuivi is checked in this order:
         ' SuiviReponse=0 first, then a NULL CdReponse, then CdReponse='OK'. Any other answer code
         ' reads as a reminder. Style 103 writes the answer date as dd/mm/yyyy in exactly 10
         ' characters.
         EnqueueWithInfo("CREATE VIEW ede.V_EDI_HISTO" & Environment.NewLine &
                         "WITH SCHEMABINDING" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "SELECT ede.EDI_HISTO.IdEditHisto," & Environment.NewLine &
                         "       ede.EDI_HISTO.TypeTiers," & Environment.NewLine &
                         "       ede.EDI_HISTO.NumeroTiers," & Environment.NewLine &
                         "       ede.EDI_HISTO.CdEdition," & Environment.NewLine &
                         "       ede.EDI_HISTO.CdAnnee," & Environment.NewLine &
                         "       ede.EDI_HISTO.TypeEdition," & Environment.NewLine &
                         "       ede.EDI_HISTO.ExtLinkID," & Environment.NewLine &
                         "       ede.EDI_HISTO.ExtLinkType," & Environment.NewLine &
                         "       (case when ede.EDI_HISTO.TypeEdition=1 then 'Masse' else 'Ponctuelle' end) AS LblTypeEdition," & Environment.NewLine &
                         "       ede.EDI_HISTO.CdOrganisme," & Environment.NewLine &
                         "       ede.EDI_HISTO_SUIVI.Rang," & Environment.NewLine &
                         "       ede.EDI_HISTO_SUIVI.DtHeEdition," & Environment.NewLine &
                         "       ede.EDI_HISTO_SUIVI.SuiviReponse," & Environment.NewLine &
                         "       ede.EDI_HISTO_SUIVI.CdReponse," & Environment.NewLine &
                         "       ede.EDI_HISTO_SUIVI.DtReponse," & Environment.NewLine &
                         "       (case when ede.EDI_HISTO_SUIVI.Rang=0 then 'Initial' else 'Relance n°'+CONVERT(varchar(4),ede.EDI_HISTO_SUIVI.Rang,0) end) AS LblRelance," & Environment.NewLine &
                         "       (case when ede.EDI_HISTO_SUIVI.SuiviReponse=0 then '[Non suivi]' else case when ede.EDI_HISTO_SUIVI.CdReponse IS NULL then 'Attente de réponse' else case when ede.EDI_HISTO_SUIVI.CdReponse='OK' then 'Répondu le '+CONVERT(char(10),ede.EDI_HISTO_SUIVI.DtReponse,103) else 'Relancé le '+CONVERT(char(10),ede.EDI_HISTO_SUIVI.DtReponse,103) end end end) AS LblSuivi" & Environment.NewLine &
                         "FROM ede.EDI_HISTO" & Environment.NewLine &
                         "INNER JOIN ede.EDI_HISTO_SUIVI" & Environment.NewLine &
                         "ON ede.EDI_HISTO.IdEditHisto = ede.EDI_HISTO_SUIVI.CdEditHisto")

         ' This must be created after ede.V_EDI_HISTO, because a schema-bound view can only
         ' reference objects that already exist. The RIGHT JOIN keeps every row of ETAT_STOCK_N98.
         ' DtDernierEnvoiBonCommande is NULL for a herd with no matching edition, and the
         ' pre-tabulated order-form procedure counts that as eligible. The maximum is grouped by
         ' NumeroTiers alone, so editions for every TypeTiers sharing the same number count
         ' towards it. The list of edition codes is repeated in V_ETAT_STOCK_N98_For_Access and
         ' must be kept identical there.
         EnqueueWithInfo("CREATE VIEW stats.V_ETAT_STOCK_N98" & Environment.NewLine &
                         "WITH SCHEMABINDING" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT stats.ETAT_STOCK_N98.Cheptel," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.NbTotalBovins," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.NbNaissances12mois," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.NbFemellesPlus1an," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.StockActuel," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.StockEnCommande," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.StockTotal," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.StockPlus2ans," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.TauxStockRestant," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.DtMajMVT," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.DtMajSKB," & Environment.NewLine &
                         "         DernierBC.DtDernierEnvoiBonCommande" & Environment.NewLine &
                         "  FROM (SELECT ede.V_EDI_HISTO.NumeroTiers," & Environment.NewLine &
                         "               Max(ede.V_EDI_HISTO.DtHeEdition) AS DtDernierEnvoiBonCommande" & Environment.NewLine &
                         "        FROM ede.V_EDI_HISTO" & Environment.NewLine &
                         "        WHERE ede.V_EDI_HISTO.CdEdition IN (1,2,3,20001) -- tranche des éditions de bon de commnande bovins" & Environment.NewLine &
                         "        GROUP BY ede.V_EDI_HISTO.NumeroTiers" & Environment.NewLine &
                         "       ) DernierBC" & Environment.NewLine &
                         "  RIGHT JOIN stats.ETAT_STOCK_N98" & Environment.NewLine &
                         "  ON DernierBC.NumeroTiers = stats.ETAT_STOCK_N98.Cheptel;")

         ' This is the same query as stats.V_ETAT_STOCK_N98, with one difference: TauxStockRestant
         ' is returned as a float under the name TxStockRestant. Any change to the join, the
         ' edition code list or the columns has to be made in both views.
         EnqueueWithInfo("CREATE VIEW stats.V_ETAT_STOCK_N98_For_Access" & Environment.NewLine &
                         "WITH SCHEMABINDING" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT stats.ETAT_STOCK_N98.Cheptel," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.NbTotalBovins," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.NbNaissances12mois," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.NbFemellesPlus1an," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.StockActuel," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.StockEnCommande," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.StockTotal," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.StockPlus2ans," & Environment.NewLine &
                         "         CONVERT(float,stats.ETAT_STOCK_N98.TauxStockRestant) AS TxStockRestant," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.DtMajMVT," & Environment.NewLine &
                         "         stats.ETAT_STOCK_N98.DtMajSKB," & Environment.NewLine &
                         "         DernierBC.DtDernierEnvoiBonCommande" & Environment.NewLine &
                         "  FROM (SELECT ede.V_EDI_HISTO.NumeroTiers," & Environment.NewLine &
                         "               Max(ede.V_EDI_HISTO.DtHeEdition) AS DtDernierEnvoiBonCommande" & Environment.NewLine &
                         "        FROM ede.V_EDI_HISTO" & Environment.NewLine &
                         "        WHERE ede.V_EDI_HISTO.CdEdition IN (1,2,3,20001) -- tranche des éditions de bon de commnande bovins" & Environment.NewLine &
                         "        GROUP BY ede.V_EDI_HISTO.NumeroTiers" & Environment.NewLine &
                         "       ) DernierBC" & Environment.NewLine &
                         "  RIGHT JOIN stats.ETAT_STOCK_N98" & Environment.NewLine &
                         "  ON DernierBC.NumeroTiers = stats.ETAT_STOCK_N98.Cheptel;")

         ' Only the modes 'I', 'U' and 'D' do anything. Any other value, including NULL, runs no
         ' statement and raises no error. @IdEditHisto is written back only in mode 'I'.
         ' SCOPE_IDENTITY takes the identity generated in this scope, so an identity produced by a
         ' trigger does not replace it. Since the column was made NOT NULL above, inserting or
         ' updating with a NULL @NumeroTiers fails. Callers now have to pass @TypeTiers and
         ' @NumeroTiers in place of the old tiers parameters.
         EnqueueWithInfo("ALTER PROCEDURE ede.Action_EDI_HISTO" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdEditHisto int OUTPUT," & Environment.NewLine &
                         "       @CdEdition int," & Environment.NewLine &
                         "       @CdAnnee char(2)," & Environment.NewLine &
                         "       @TypeEdition tinyint," & Environment.NewLine &
                         "       @ExtLinkID int," & Environment.NewLine &
                         "       @ExtLinkType tinyint," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @TypeTiers int," & Environment.NewLine &
                         "       @NumeroTiers varchar(16)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO ede.EDI_HISTO" & Environment.NewLine &
                         "                   (CdEdition," & Environment.NewLine &
                         "                    CdAnnee," & Environment.NewLine &
                         "                    TypeEdition," & Environment.NewLine &
                         "                    ExtLinkID," & Environment.NewLine &
                         "                    ExtLinkType," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    TypeTiers," & Environment.NewLine &
                         "                    NumeroTiers)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CdEdition," & Environment.NewLine &
                         "                    @CdAnnee," & Environment.NewLine &
                         "                    @TypeEdition," & Environment.NewLine &
                         "                    @ExtLinkID," & Environment.NewLine &
                         "                    @ExtLinkType," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @TypeTiers," & Environment.NewLine &
                         "                    @NumeroTiers);" & Environment.NewLine &
                         "            SET @IdEditHisto = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE ede.EDI_HISTO" & Environment.NewLine &
                         "            SET CdEdition=@CdEdition," & Environment.NewLine &
                         "                CdAnnee=@CdAnnee," & Environment.NewLine &
                         "                TypeEdition=@TypeEdition," & Environment.NewLine &
                         "                ExtLinkID=@ExtLinkID," & Environment.NewLine &
                         "                ExtLinkType=@ExtLinkType," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                TypeTiers=@TypeTiers," & Environment.NewLine &
                         "                NumeroTiers=@NumeroTiers" & Environment.NewLine &
                         "            WHERE IdEditHisto=@IdEditHisto;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM ede.EDI_HISTO" & Environment.NewLine &
                         "            WHERE IdEditHisto = @IdEditHisto;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' Both key parts are required. A NULL @TypeTiers or @NumeroTiers matches nothing and
         ' returns an empty set, not every row.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_getcol_EDI_HISTO_Tiers" & Environment.NewLine &
                         "       @TypeTiers int," & Environment.NewLine &
                         "       @NumeroTiers varchar(16)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM ede.EDI_HISTO" & Environment.NewLine &
                         "     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers))" & Environment.NewLine &
                         "END")

         ' This is the key lookup above, further narrowed to one organism. A NULL @CdOrganisme
         ' returns no rows.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_getcol_EDI_HISTO_TiersOrganisme" & Environment.NewLine &
                         "       @TypeTiers int," & Environment.NewLine &
                         "       @NumeroTiers varchar(16)," & Environment.NewLine &
                         "       @CdOrganisme char(5)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM ede.EDI_HISTO" & Environment.NewLine &
                         "     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                         "END")

         ' This reads through V_EDI_HISTO, so it returns one row per follow-up rank. A history
         ' with no follow-up row is absent here even though sp_getcol_EDI_HISTO_Tiers returns it.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_getcol_V_EDI_HISTO_Tiers" & Environment.NewLine &
                         "       @TypeTiers int," & Environment.NewLine &
                         "       @NumeroTiers varchar(16)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM ede.V_EDI_HISTO" & Environment.NewLine &
                         "     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers))" & Environment.NewLine &
                         "END")

         ' This is the view lookup above, restricted to one organism, with the same
         ' one-row-per-rank result.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_getcol_V_EDI_HISTO_TiersOrganisme" & Environment.NewLine &
                         "       @TypeTiers int," & Environment.NewLine &
                         "       @NumeroTiers varchar(16)," & Environment.NewLine &
                         "       @CdOrganisme char(5)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM ede.V_EDI_HISTO" & Environment.NewLine &
                         "     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                         "END")

         ' The procedures that use ede.EDI_DIFFERE are dropped before the table. Procedures are
         ' not schema-bound, so they would not block the table drop, but they would remain and
         ' fail when called.
         EnqueueDropProcedure("ede.Action_EDI_DIFFERE", False)
         ' Like the previous drop, this removes a reader of ede.EDI_DIFFERE before the table
         ' itself goes.
         EnqueueDropProcedure("ede.sp_get_EDI_DIFFERE", False)
         ' This is the last procedure on ede.EDI_DIFFERE, so once it is gone the table drop leaves
         ' nothing that names it.
         EnqueueDropProcedure("ede.sp_getcol_EDI_DIFFERE", False)
         ' The table and its data are removed with no copy. No statement queued after this one
         ' refers to it.
         EnqueueDropTable("ede.EDI_DIFFERE", False)

         ' Most NULL flags are turned into 0, so a test flag left NULL means "do not filter on
         ' this criterion". @CheptelCPB and the min/max bounds are not defaulted. With a test flag
         ' on and its value NULL, the comparison is never true and the procedure returns nothing.
         ' @DtLimiteNaissance is computed only when the age test is on; for example,
         ' @AgeMinimumMois=18 keeps bulls born at least 18 months before today. BETWEEN includes
         ' both ends, so Min=2 and Max=5 keeps 2, 3, 4 and 5 descendants. The last-edition join
         ' matches on the herd number only. A herd never edited with @CdEdit gets a NULL
         ' LastEditListe and always passes. A NULL @DtMaxDernierEnvoi lets only those never-edited
         ' herds through. In the final category filter, HCP matches only 'HCP', unlike the other
         ' selection procedures, so herds with a NULL Categorie are never returned here.
         ' @Departement is a LIKE pattern and needs its own wildcard.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_liste_taureaux_adn" & Environment.NewLine &
                         "       @CdEdit int," & Environment.NewLine &
                         "       @DtMaxDernierEnvoi datetime," & Environment.NewLine &
                         "       @Departement varchar(3)," & Environment.NewLine &
                         "       @AdhCL bit," & Environment.NewLine &
                         "       @AdhCCBV bit," & Environment.NewLine &
                         "       @AdhHCP bit," & Environment.NewLine &
                         "       @AdhCLCCBV bit," & Environment.NewLine &
                         "       @bTestCheptelCPB bit," & Environment.NewLine &
                         "       @CheptelCPB bit," & Environment.NewLine &
                         "       @bTestAgeMinimumMois bit," & Environment.NewLine &
                         "       @AgeMinimumMois int," & Environment.NewLine &
                         "       @bTestNbDescendantsCPB bit," & Environment.NewLine &
                         "       @MinNbDescendantsCPB int," & Environment.NewLine &
                         "       @MaxNbDescendantsCPB int," & Environment.NewLine &
                         "       @bTestNbDescendantsIPG bit," & Environment.NewLine &
                         "       @MinNbDescendantsIPG int," & Environment.NewLine &
                         "       @MaxNbDescendantsIPG int," & Environment.NewLine &
                         "       @bTestAvecRefGen bit," & Environment.NewLine &
                         "       @AvecRefGen bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Initialisation des valeurs nulles" & Environment.NewLine &
                         "  IF (@AdhCL IS NULL) SET @AdhCL=0;" & Environment.NewLine &
                         "  IF (@AdhCCBV IS NULL) SET @AdhCCBV=0;" & Environment.NewLine &
                         "  IF (@AdhHCP IS NULL) SET @AdhHCP=0;" & Environment.NewLine &
                         "  IF (@AdhCLCCBV IS NULL) SET @AdhCLCCBV=0;" & Environment.NewLine &
                         "  IF (@bTestCheptelCPB IS NULL) SET @bTestCheptelCPB=0;" & Environment.NewLine &
                         "  IF (@bTestAgeMinimumMois IS NULL) SET @bTestAgeMinimumMois=0;" & Environment.NewLine &
                         "  IF (@bTestNbDescendantsCPB IS NULL) SET @bTestNbDescendantsCPB=0;" & Environment.NewLine &
                         "  IF (@bTestNbDescendantsIPG IS NULL) SET @bTestNbDescendantsIPG=0;" & Environment.NewLine &
                         "  IF (@bTestAvecRefGen IS NULL) SET @bTestAvecRefGen=0;" & Environment.NewLine &
                         "  IF (@AvecRefGen IS NULL) SET @AvecRefGen=0;" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Initialisation de la date limite de naissance des mâles (J - param)" & Environment.NewLine &
                         "  DECLARE @DtLimiteNaissance datetime;" & Environment.NewLine &
                         "  IF (@bTestAgeMinimumMois=1) SELECT @DtLimiteNaissance = DATEADD(month,@AgeMinimumMois*-1,GETDATE());" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Tables CTE d'extraction" & Environment.NewLine &
                         "  WITH" & Environment.NewLine &
                         "  tmp_TaureauxCPB /* On recherche tous les taureaux en fonction du statut CPB du cheptel détenteur */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT tx.*," & Environment.NewLine &
                         "             c.Categorie" & Environment.NewLine &
                         "      FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
                         "      INNER JOIN belterex.CHS c" & Environment.NewLine &
                         "      ON (tx.CpCheptelPresence=c.CpCheptel) AND (tx.NumCheptelPresence=c.Cheptel)" & Environment.NewLine &
                         "      WHERE (" & Environment.NewLine &
                         "             ((@bTestCheptelCPB=1) AND (c.AdhFil=@CheptelCPB))" & Environment.NewLine &
                         "             OR" & Environment.NewLine &
                         "             (@bTestCheptelCPB=0)" & Environment.NewLine &
                         "            )" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_Taureaux_Age /* On recherche tous les taureaux d'un certain age */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT *" & Environment.NewLine &
                         "      FROM tmp_TaureauxCPB" & Environment.NewLine &
                         "      WHERE (" & Environment.NewLine &
                         "             ((@bTestAgeMinimumMois=1) AND (DtNaissance<=@DtLimiteNaissance))" & Environment.NewLine &
                         "             OR" & Environment.NewLine &
                         "             (@bTestAgeMinimumMois=0)" & Environment.NewLine &
                         "            )" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_Taureaux_VeauxCPB /* On recherche tous les taureaux avec un certain nombre de veaux CPB */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT *" & Environment.NewLine &
                         "      FROM tmp_Taureaux_Age" & Environment.NewLine &
                         "      WHERE (" & Environment.NewLine &
                         "             ((@bTestNbDescendantsCPB=1) AND (NbDescendantsCPB BETWEEN @MinNbDescendantsCPB AND @MaxNbDescendantsCPB))" & Environment.NewLine &
                         "             OR" & Environment.NewLine &
                         "             (@bTestNbDescendantsCPB=0)" & Environment.NewLine &
                         "            )" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_Taureaux_VeauxIPG /* On recherche tous les taureaux avec un certain nombre de veaux IPG */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT *" & Environment.NewLine &
                         "      FROM tmp_Taureaux_VeauxCPB" & Environment.NewLine &
                         "      WHERE (" & Environment.NewLine &
                         "             ((@bTestNbDescendantsIPG=1) AND (NbDescendantsIPG BETWEEN @MinNbDescendantsIPG AND @MaxNbDescendantsIPG))" & Environment.NewLine &
                         "             OR" & Environment.NewLine &
                         "             (@bTestNbDescendantsIPG=0)" & Environment.NewLine &
                         "            )" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_Taureaux_RefGen /* On recherche tous les taureaux en fonction de la référence génétique */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT *" & Environment.NewLine &
                         "      FROM tmp_Taureaux_VeauxIPG" & Environment.NewLine &
                         "      WHERE (" & Environment.NewLine &
                         "             ((@bTestAvecRefGen=1)" & Environment.NewLine &
                         "              AND" & Environment.NewLine &
                         "              (" & Environment.NewLine &
                         "               ((@AvecRefGen=0) AND (DernRefGen IS NULL))" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               ((@AvecRefGen=1) AND (DernRefGen IS NOT NULL))" & Environment.NewLine &
                         "              )" & Environment.NewLine &
                         "             )" & Environment.NewLine &
                         "             OR" & Environment.NewLine &
                         "             (@bTestAvecRefGen=0)" & Environment.NewLine &
                         "            )" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_Cheptels /* On regroupe les taureaux sélectionnés par cheptel */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT CpCheptelPresence AS CpCheptel," & Environment.NewLine &
                         "             NumCheptelPresence AS NumCheptel," & Environment.NewLine &
                         "             Categorie," & Environment.NewLine &
                         "             COUNT(NumBovin) AS NbTaureaux" & Environment.NewLine &
                         "      FROM tmp_Taureaux_RefGen" & Environment.NewLine &
                         "      GROUP BY CpCheptelPresence, NumCheptelPresence, Categorie" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_CheptelsEdit /* On selectionne les cheptels par rapport à la derniere édition */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT c.*" & Environment.NewLine &
                         "      FROM tmp_Cheptels c" & Environment.NewLine &
                         "      LEFT JOIN (SELECT MAX(e.DtHeEdition) AS LastEditListe," & Environment.NewLine &
                         "                        e.NumeroTiers" & Environment.NewLine &
                         "                 FROM ede.V_EDI_HISTO e" & Environment.NewLine &
                         "                 WHERE (e.CdEdition=@CdEdit)" & Environment.NewLine &
                         "                 GROUP BY e.NumeroTiers" & Environment.NewLine &
                         "                ) AS ed" & Environment.NewLine &
                         "      ON (c.NumCheptel = ed.NumeroTiers)" & Environment.NewLine &
                         "      WHERE ((ed.LastEditListe<@DtMaxDernierEnvoi) OR (ed.LastEditListe IS NULL))" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_TiersSelectionnes /* Récupération des tiers */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT ti.*," & Environment.NewLine &
                         "             c.Categorie" & Environment.NewLine &
                         "      FROM belterex.V_CheptelAsTiers_DernierDet ti" & Environment.NewLine &
                         "      INNER JOIN tmp_CheptelsEdit c" & Environment.NewLine &
                         "      ON ti.NumeroTiers = c.NumCheptel" & Environment.NewLine &
                         "     )" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
                         "  SELECT *" & Environment.NewLine &
                         "  FROM tmp_TiersSelectionnes" & Environment.NewLine &
                         "  WHERE (((Categorie='CPL') AND (@AdhCL=1))" & Environment.NewLine &
                         "         OR" & Environment.NewLine &
                         "         ((Categorie='CPV') AND (@AdhCCBV=1))" & Environment.NewLine &
                         "         OR" & Environment.NewLine &
                         "         ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                         "         OR" & Environment.NewLine &
                         "         ((Categorie='CPLV') AND (@AdhCLCCBV=1)))" & Environment.NewLine &
                         "        AND (NumeroTiers LIKE @Departement)" & Environment.NewLine &
                         "  ORDER BY NumeroTiers;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' An edition counts as already done when its type matches one of the search flags, its
         ' CdEdition falls between @idEditDeb and @idEditFin inclusive, and its CdAnnee equals
         ' @CdAnnee. If both @SearchMasse and @SearchPonct are 0 or NULL, no edition counts, and
         ' every active OC breeder with a non-NULL Indic is returned. A NULL @OnlyI1SansI2 behaves
         ' like 0 and applies no filter. The date window is inclusive: a @DtFinVerifI1SansI2 at
         ' midnight excludes rows later that same day. The right join keeps breeders with no
         ' counted row, and only the @OnlyI1SansI2=1 branch removes them. @BcDefType='PT' also
         ' matches breeders whose BcDefType is NULL. Any other non-NULL value needs an exact
         ' match. A NULL @BcDefType applies no filter.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_OC_actifs" & Environment.NewLine &
                         "      @idEditDeb int," & Environment.NewLine &
                         "      @idEditFin int," & Environment.NewLine &
                         "      @Departement varchar(3)," & Environment.NewLine &
                         "      @SearchMasse bit," & Environment.NewLine &
                         "      @SearchPonct bit," & Environment.NewLine &
                         "      @CdAnnee Char(2)," & Environment.NewLine &
                         "      @BcDefType Char(2)," & Environment.NewLine &
                         "      @OnlyI1SansI2 bit," & Environment.NewLine &
                         "      @DtDebVerifI1SansI2 datetime," & Environment.NewLine &
                         "      @DtFinVerifI1SansI2 datetime" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
                         "  WITH" & Environment.NewLine &
                         "  tmp_EditMasseOC /* Selection des éditions faites */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT *" & Environment.NewLine &
                         "      FROM ede.EDI_HISTO" & Environment.NewLine &
                         "      WHERE (((@SearchMasse=1 and ede.EDI_HISTO.TypeEdition=1)" & Environment.NewLine &
                         "          OR (@SearchPonct=1 and ede.EDI_HISTO.TypeEdition=2))" & Environment.NewLine &
                         "         AND (ede.EDI_HISTO.CdEdition BETWEEN @idEditDeb AND @idEDitFin)" & Environment.NewLine &
                         "         AND (ede.EDI_HISTO.CdAnnee=@CdAnnee))" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_EleveurEditMasseOC /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT ElevOC.*" & Environment.NewLine &
                         "      FROM (SELECT *" & Environment.NewLine &
                         "            FROM belterex.V_ELEVEURS_OC_ACTIFS" & Environment.NewLine &
                         "            WHERE belterex.V_ELEVEURS_OC_ACTIFS.Indic IS NOT NULL" & Environment.NewLine &
                         "           ) AS ElevOC" & Environment.NewLine &
                         "      LEFT JOIN tmp_EditMasseOC" & Environment.NewLine &
                         "      ON ElevOC.Cheptel = tmp_EditMasseOC.NumeroTiers" & Environment.NewLine &
                         "      WHERE (tmp_EditMasseOC.IdEditHisto IS NULL)" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_EleveurAvecI1SansI2  /*Recherche les éleveurs qui ont des commandes I1 sans I2 sur la période */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT tmp_EleveurEditMasseOC.*," & Environment.NewLine &
                         "             ElevAvecI2.Nb" & Environment.NewLine &
                         "      FROM (SELECT Count(*) as Nb," & Environment.NewLine &
                         "                   Cheptel" & Environment.NewLine &
                         "            FROM belterex.V_REPOC_I1_SEUL" & Environment.NewLine &
                         "            WHERE (TDDateFic BETWEEN @DtDebVerifI1SansI2 AND @DtFinVerifI1SansI2)" & Environment.NewLine &
                         "            GROUP BY Cheptel" & Environment.NewLine &
                         "           ) AS ElevAvecI2" & Environment.NewLine &
                         "      RIGHT JOIN tmp_EleveurEditMasseOC" & Environment.NewLine &
                         "      ON ElevAvecI2.Cheptel = tmp_EleveurEditMasseOC.Cheptel" & Environment.NewLine &
                         "      WHERE ((ElevAvecI2.Nb IS NOT NULL) AND (@OnlyI1SansI2 = 1))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            (@OnlyI1SansI2 = 0) OR (@OnlyI1SansI2 IS NULL)" & Environment.NewLine &
                         Environment.NewLine &
                         "     )" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Lancement de la sélection de la catégorie d'éleveur restant à selectionner" & Environment.NewLine &
                         "  SELECT Det.*" & Environment.NewLine &
                         "  FROM belterex.V_CheptelAsTiers_DernierDet Det" & Environment.NewLine &
                         "  INNER JOIN tmp_EleveurAvecI1SansI2" & Environment.NewLine &
                         "  ON Det.NumeroTiers = tmp_EleveurAvecI1SansI2.Cheptel" & Environment.NewLine &
                         "  WHERE ((((@BcDefType='PT') AND ((tmp_EleveurAvecI1SansI2.BcDefType='PT') OR (tmp_EleveurAvecI1SansI2.BcDefType is Null)))" & Environment.NewLine &
                         "      OR (((@BcDefType<>'PT') AND (@BcDefType is not Null)) AND (tmp_EleveurAvecI1SansI2.BcDefType=@BcDefType))" & Environment.NewLine &
                         "      OR (@BcDefType IS NULL)))" & Environment.NewLine &
                         "    AND (Det.NumeroTiers LIKE @Departement)" & Environment.NewLine &
                         "  ORDER BY Det.TypeTiers, Det.NumeroTiers;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' The already-edited test is the same as in the OC procedure: type flags, an inclusive
         ' CdEdition range and the year. With both type flags 0, no breeder is excluded. The inner
         ' join to belterex.CHS drops any active pig breeder that has no CHS row. The edition join
         ' uses the herd number only. A NULL @AdhCOPVIAL keeps everyone. 0 keeps breeders whose
         ' AdhCOPVIAL is 0 or NULL. 1 keeps only breeders whose AdhCOPVIAL is 1.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_porcin_actif" & Environment.NewLine &
                         "      @idEditDeb int," & Environment.NewLine &
                         "      @idEditFin int," & Environment.NewLine &
                         "      @Departement varchar(3)," & Environment.NewLine &
                         "      @SearchMasse bit," & Environment.NewLine &
                         "      @SearchPonct bit," & Environment.NewLine &
                         "      @CdAnnee Char(2)," & Environment.NewLine &
                         "      @AdhCOPVIAL bit -- Valeur NULL si on veut ignorer ce critère" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
                         "  WITH" & Environment.NewLine &
                         "  tmp_EditPorcin /* Sélection des éditions faites */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT *" & Environment.NewLine &
                         "      FROM ede.EDI_HISTO" & Environment.NewLine &
                         "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
                         "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
                         "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
                         "     )," & Environment.NewLine &
                         "  tmp_EleveurEditMassePorcin /* Fusion des infos porcines actives et filtre des non édités */" & Environment.NewLine &
                         "  AS (" & Environment.NewLine &
                         "      SELECT belterex.V_ELEVEURS_PORCINS_ACTIFS.*," & Environment.NewLine &
                         "             belterex.CHS.PorcEngr," & Environment.NewLine &
                         "             belterex.CHS.PorcNais," & Environment.NewLine &
                         "             belterex.CHS.PorcNaisEng," & Environment.NewLine &
                         "             tmp_EditPorcin.IDEditHisto" & Environment.NewLine &
                         "      FROM (belterex.V_ELEVEURS_PORCINS_ACTIFS" & Environment.NewLine &
                         "            INNER JOIN belterex.CHS" & Environment.NewLine &
                         "            ON ((belterex.V_ELEVEURS_PORCINS_ACTIFS.CpCheptel=belterex.CHS.CpCheptel) AND (belterex.V_ELEVEURS_PORCINS_ACTIFS.Cheptel=belterex.CHS.Cheptel))" & Environment.NewLine &
                         "           )" & Environment.NewLine &
                         "      LEFT JOIN tmp_EditPorcin" & Environment.NewLine &
                         "      ON belterex.CHS.Cheptel=tmp_EditPorcin.NumeroTiers" & Environment.NewLine &
                         "      WHERE (IdEditHisto IS NULL)" & Environment.NewLine &
                         "     )" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
                         "  SELECT Chep.*" & Environment.NewLine &
                         "  FROM tmp_EleveurEditMassePorcin ChPorc" & Environment.NewLine &
                         "  INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chep" & Environment.NewLine &
                         "  ON Chep.NumeroTiers = ChPorc.Cheptel" & Environment.NewLine &
                         "  WHERE ((((ChPorc.AdhCOPVIAL=1) AND (@AdhCOPVIAL=1))" & Environment.NewLine &
                         "         OR" & Environment.NewLine &
                         "         (((ChPorc.AdhCOPVIAL=0) OR (ChPorc.AdhCOPVIAL IS NULL)) AND (@AdhCOPVIAL=0))" & Environment.NewLine &
                         "         OR" & Environment.NewLine &
                         "         (@AdhCOPVIAL IS NULL)))" & Environment.NewLine &
                         "    AND (Chep.NumeroTiers LIKE @Departement)" & Environment.NewLine &
                         "  ORDER BY Chep.TypeTiers, Chep.NumeroTiers;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' This lists unanswered follow-ups, for one edition and one year, that were printed
         ' strictly before @DtLimite and still have follow-up enabled. Because V_EDI_HISTO has one
         ' row per rank, a history whose initial print and first reminder are both unanswered and
         ' older than the limit comes back twice.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_non_reponse" & Environment.NewLine &
                         "      @idEdit int, -- IDEdition" & Environment.NewLine &
                         "      @CdAnnee char(2), -- Code de l'année" & Environment.NewLine &
                         "      @DtLimite Datetime -- Date en-dessous de laquelle le rappel est généré" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  SELECT *" & Environment.NewLine &
                         "  FROM ede.V_EDI_HISTO" & Environment.NewLine &
                         "  WHERE ((SuiviReponse=1)" & Environment.NewLine &
                         "         AND (CdEdition=@idEdit)" & Environment.NewLine &
                         "         AND (CdAnnee=@CdAnnee)" & Environment.NewLine &
                         "         AND (DtHeEdition<@DtLimite)" & Environment.NewLine &
                         "         AND (CdReponse Is Null))" & Environment.NewLine &
                         "  ORDER BY TypeTiers ASC, NumeroTiers ASC;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' A @MaxElev of 0 or NULL means "no cap" and becomes 100000. A breeder is active for the
         ' period when DACOCL is on or before the end of the period and DAFICL is NULL or after
         ' its start. For example, a breeder who stops in the middle of the period is still
         ' included. Breeders that already have an order for the same year, service and month are
         ' removed. TOP is applied after ORDER BY, so a cap of 50 returns the 50 lowest herd
         ' numbers. A herd with several qualifying ULTYCO rows appears once per row.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_Controle_Laitier_Quarelia" & Environment.NewLine &
                         "       @CdAnnee Char(2)," & Environment.NewLine &
                         "       @CdPrestation int," & Environment.NewLine &
                         "       @Departement varchar(3)," & Environment.NewLine &
                         "       @MaxElev int," & Environment.NewLine &
                         "       @Periode char(6)," & Environment.NewLine &
                         "       @DtDebPeriode datetime," & Environment.NewLine &
                         "       @DtFinPeriode datetime" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                         Environment.NewLine &
                         "     WITH" & Environment.NewLine &
                         "     tmp_Eleveurs /* Table temporaire des éleveurs actif en fin de mois à facturer */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM belterex.ULTYCO" & Environment.NewLine &
                         "         WHERE (((DACOCL<=@DtFinPeriode) AND (DAFICL Is Null))" & Environment.NewLine &
                         "             OR ((DACOCL<=@DtFinPeriode) AND (DAFICL>@DtDebPeriode)))" & Environment.NewLine &
                         "            AND (Cheptel like @Departement) AND (COSU=0)" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT tmp_Eleveurs.*" & Environment.NewLine &
                         "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                         "                      c.NumeroTiers" & Environment.NewLine &
                         "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                         "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                         "                  AND (c.CdPrestation=@CdPrestation)" & Environment.NewLine &
                         "                  AND (c.MoisCL=@Periode))" & Environment.NewLine &
                         "              ) AS Commandes" & Environment.NewLine &
                         "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumeroTiers = tmp_Eleveurs.Cheptel" & Environment.NewLine &
                         "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                         "        )" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Renvoi des données */" & Environment.NewLine &
                         "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                         "            tmp_Restant.*" & Environment.NewLine &
                         "     FROM tmp_Restant" & Environment.NewLine &
                         "     ORDER BY Cheptel, DACOCL;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' The @MaxElev cap works as in the other extraction procedures, with 0 or NULL meaning
         ' 100000. @CdAnnee is compared as a two-character string, so '07'<='08' and '10'>'08'. A
         ' NULL @CdAnnee matches neither branch and returns no rows. For '08' and earlier, only
         ' active members with no milk recording, or with milk recording ended, are kept. For
         ' later years, every active member is kept. For year '08', the existing-order check
         ' compares DtValeur with fixed literals chosen by today's date. For every other year, the
         ' check matches on c.CdAnnee. The LEFT JOIN to CL_UL repeats a herd once per UL row. HCP
         ' also covers a NULL Categorie. The department filter and the cap are applied last, after
         ' the category filter.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_ECB" & Environment.NewLine &
                         "      @CdAnnee Char(2)," & Environment.NewLine &
                         "      @AdhCPL bit," & Environment.NewLine &
                         "      @AdhCPV bit," & Environment.NewLine &
                         "      @AdhHCP bit," & Environment.NewLine &
                         "      @AdhCPLV bit," & Environment.NewLine &
                         "      @CdPrestation int," & Environment.NewLine &
                         "      @Departement varchar(3)," & Environment.NewLine &
                         "      @MaxElev int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "    IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                         Environment.NewLine &
                         "    WITH" & Environment.NewLine &
                         "    tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine &
                         "    AS (" & Environment.NewLine &
                         "        SELECT mv.Cheptel AS NumCheptel," & Environment.NewLine &
                         "               mv.NbBovin," & Environment.NewLine &
                         "               ec.TDDebCon AS DtDebECB," & Environment.NewLine &
                         "               ec.TDFinCon AS DtFinECB," & Environment.NewLine &
                         "               ul.TDaCrea AS DtDebCL," & Environment.NewLine &
                         "               ul.TDaCes AS DtFinCL," & Environment.NewLine &
                         "               ch.AdhFil," & Environment.NewLine &
                         "               ch.AdhCCBV," & Environment.NewLine &
                         "               ch.AdhCL," & Environment.NewLine &
                         "               ch.Categorie" & Environment.NewLine &
                         "       FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF mv" & Environment.NewLine &
                         "       INNER JOIN ((belterex.ECB ec LEFT JOIN belterex.CL_UL ul ON ec.Cheptel = ul.Cheptel)" & Environment.NewLine &
                         "       INNER JOIN belterex.CHS ch ON ec.Cheptel = ch.Cheptel) ON mv.Cheptel = ch.Cheptel" & Environment.NewLine &
                         "       WHERE (" & Environment.NewLine &
                         "              ((@CdAnnee<='08') AND (" & Environment.NewLine &
                         "                                     ((ec.TDFinCon Is Null) AND (ul.TDaCrea Is Null))" & Environment.NewLine &
                         "                                     OR" & Environment.NewLine &
                         "                                     ((ec.TDFinCon Is Null) AND (ul.TDaCes Is Not Null))" & Environment.NewLine &
                         "                                    ) -- Tous les adhérents actifs Hors CL" & Environment.NewLine &
                         "              )" & Environment.NewLine &
                         "              OR" & Environment.NewLine &
                         "              ((@CdAnnee>'08') AND (ec.TDFinCon Is Null)) -- Tous les adhérents actifs" & Environment.NewLine &
                         "             )" & Environment.NewLine &
                         "       )," & Environment.NewLine &
                         "    tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                         "    AS (" & Environment.NewLine &
                         "        SELECT e.*," & Environment.NewLine &
                         "               com.IDCommande" & Environment.NewLine &
                         "        FROM (SELECT c.IDCommande," & Environment.NewLine &
                         "                     c.NumeroTiers" & Environment.NewLine &
                         "              FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                         "              WHERE ((c.CdPrestation=@CdPrestation)" & Environment.NewLine &
                         "                     AND" & Environment.NewLine &
                         "                     (((@CdAnnee='08') AND (GETDATE()>'01/01/2009') AND (c.DtValeur>'20080701')) -- Facturation de l'année 2008 sur 2008 en janvier 2009" & Environment.NewLine &
                         "                     OR" & Environment.NewLine &
                         "                     ((@CdAnnee='08') AND (GETDATE()<'01/01/2009') AND (c.DtValeur<'20080701')) -- Facturation de l'année 2007 sur 2008 en juin 2008" & Environment.NewLine &
                         "                     OR" & Environment.NewLine &
                         "                     ((@CdAnnee<>'08') AND (c.CdAnnee=@CdAnnee)))" & Environment.NewLine &
                         "                    )" & Environment.NewLine &
                         "             ) AS com" & Environment.NewLine &
                         "        RIGHT JOIN tmp_Eleveurs e" & Environment.NewLine &
                         "        ON com.NumeroTiers = e.NumCheptel" & Environment.NewLine &
                         "        WHERE com.IDCommande Is Null" & Environment.NewLine &
                         "       )," & Environment.NewLine &
                         "    tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                         "    AS (" & Environment.NewLine &
                         "        SELECT *" & Environment.NewLine &
                         "        FROM tmp_Restant" & Environment.NewLine &
                         "        WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                         "              OR" & Environment.NewLine &
                         "              ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                         "              OR" & Environment.NewLine &
                         "              (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                         "              OR" & Environment.NewLine &
                         "              ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                         "       )" & Environment.NewLine &
                         Environment.NewLine &
                         "    /* Renvoi des données */" & Environment.NewLine &
                         "    SELECT TOP (@MaxElev)" & Environment.NewLine &
                         "           tmp_FiltreCategorie.*" & Environment.NewLine &
                         "    FROM tmp_FiltreCategorie" & Environment.NewLine &
                         "    WHERE (NumCheptel LIKE @Departement)" & Environment.NewLine &
                         "    ORDER BY NumCheptel;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' A book qualifies only if its TDaFinPer equals @DtFinLivre exactly, time of day
         ' included. With @AllowDoublon=1, herds that already have this contribution type are
         ' kept. They also come back once per existing contribution row, because the LEFT JOIN is
         ' not collapsed. A NULL @AllowDoublon satisfies neither branch and returns no rows. HCP
         ' also covers a NULL Categorie. @FiltreCheptel is a LIKE pattern, so '%' selects every
         ' herd and NULL selects none.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_LivreBovins" & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @DtFinLivre datetime," & Environment.NewLine &
                         "       @AdhHCP bit," & Environment.NewLine &
                         "       @AdhCPL bit," & Environment.NewLine &
                         "       @AdhCPV bit," & Environment.NewLine &
                         "       @AdhCPLV bit," & Environment.NewLine &
                         "       @FiltreCheptel varchar(8)," & Environment.NewLine &
                         "       @AllowDoublon bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     WITH" & Environment.NewLine &
                         "     tmp_LivreAnnee /* Recherche des livres des bovins réalisés */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT c.Cheptel," & Environment.NewLine &
                         "                c.Categorie" & Environment.NewLine &
                         "         FROM belterex.EDI e" & Environment.NewLine &
                         "         INNER JOIN belterex.CHS c" & Environment.NewLine &
                         "         ON c.Cheptel = e.Cheptel" & Environment.NewLine &
                         "         WHERE ((e.NbBovValid > 0)" & Environment.NewLine &
                         "            And ((e.TypDoc='B') or (e.TypDoc='O'))" & Environment.NewLine &
                         "            And (e.TDaFinPer = @DtFinLivre))" & Environment.NewLine &
                         "         GROUP BY c.Cheptel, c.Categorie" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM tmp_LivreAnnee l" & Environment.NewLine &
                         "         LEFT JOIN (SELECT IdComplCotisation, NumeroTiers" & Environment.NewLine &
                         "                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
                         "         ON l.Cheptel=co.NumeroTiers" & Environment.NewLine &
                         "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM tmp_FiltreCotisation" & Environment.NewLine &
                         "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                         "        )" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                         "     SELECT c.*" & Environment.NewLine &
                         "     FROM tmp_FiltreCategorie f" & Environment.NewLine &
                         "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                         "     ON f.Cheptel=c.NumeroTiers" & Environment.NewLine &
                         "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                         "     ORDER BY c.NumeroTiers;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' With @OnlyActifDtJour=0, a herd counts if it has a sheep or goat period that started by
         ' @DtActifOC and had not ended on that date. With 1, the period must also still be open.
         ' A NULL @OnlyActifDtJour returns nothing. NombreEspeces counts period rows, not distinct
         ' species, so two goat periods give 2. There is no category filter here, unlike the
         ' bovine extractions. The @AllowDoublon and @FiltreCheptel rules match the Livre Bovins
         ' procedure.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_OC" & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @DtActifOC datetime," & Environment.NewLine &
                         "       @OnlyActifDtJour bit," & Environment.NewLine &
                         "       @FiltreCheptel varchar(8)," & Environment.NewLine &
                         "       @AllowDoublon bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     WITH" & Environment.NewLine &
                         "     tmp_Actifs /* Recherche des éleveurs OC actifs à la date */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT Cheptel," & Environment.NewLine &
                         "                Count(Espece) AS NombreEspeces" & Environment.NewLine &
                         "         FROM belterex.PRD" & Environment.NewLine &
                         "         WHERE ((Espece IN ('O','C'))" & Environment.NewLine &
                         "            And (TDDebPr <= @DtActifOC)" & Environment.NewLine &
                         "            And (" & Environment.NewLine &
                         "                 ((@OnlyActifDtJour=0) And ((TDFinPr > @DtActifOC) or (TDFinPr IS NULL)))" & Environment.NewLine &
                         "                 or" & Environment.NewLine &
                         "                 ((@OnlyActifDtJour=1) And (TDFinPr IS NULL))" & Environment.NewLine &
                         "                )" & Environment.NewLine &
                         "               )" & Environment.NewLine &
                         "         GROUP BY Cheptel" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM tmp_Actifs l" & Environment.NewLine &
                         "         LEFT JOIN (SELECT IdComplCotisation, NumeroTiers" & Environment.NewLine &
                         "                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
                         "         ON l.Cheptel=co.NumeroTiers" & Environment.NewLine &
                         "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine &
                         "        )" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                         "     SELECT c.*" & Environment.NewLine &
                         "     FROM tmp_FiltreCotisation f" & Environment.NewLine &
                         "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                         "     ON f.Cheptel=c.NumeroTiers" & Environment.NewLine &
                         "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                         "     ORDER BY c.NumeroTiers;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' A herd qualifies when it has at least one QVAE value above zero for the given criterion
         ' code and @TrimestreSuiviAPCA. The GROUP BY keeps one row per herd and category, however
         ' many QVAE rows match. The duplicate, category and @FiltreCheptel rules match the Livre
         ' Bovins procedure.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_SuiviAPCA" & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @TrimestreSuiviAPCA varchar(6)," & Environment.NewLine &
                         "       @AdhHCP bit," & Environment.NewLine &
                         "       @AdhCPL bit," & Environment.NewLine &
                         "       @AdhCPV bit," & Environment.NewLine &
                         "       @AdhCPLV bit," & Environment.NewLine &
                         "       @FiltreCheptel varchar(8)," & Environment.NewLine &
                         "       @AllowDoublon bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     WITH" & Environment.NewLine &
                         "     tmp_Moyenne /* Recherche de la moyenne suivi APCA */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT c.Cheptel," & Environment.NewLine &
                         "                c.Categorie" & Environment.NewLine &
                         "         FROM belterex.QVAE s" & Environment.NewLine &
                         "         INNER JOIN belterex.CHS c" & Environment.NewLine &
                         "         ON c.Cheptel = s.Cheptel" & Environment.NewLine &
                         "         WHERE ((s.Valeur > 0)" & Environment.NewLine &
                         "            AND (s.Critere = 'TBE003')" & Environment.NewLine &
                         "            AND (s.Periode = @TrimestreSuiviAPCA))" & Environment.NewLine &
                         "         GROUP BY c.Cheptel, c.Categorie" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM tmp_Moyenne l" & Environment.NewLine &
                         "         LEFT JOIN (SELECT IdComplCotisation, NumeroTiers" & Environment.NewLine &
                         "                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
                         "         ON l.Cheptel=co.NumeroTiers" & Environment.NewLine &
                         "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM tmp_FiltreCotisation" & Environment.NewLine &
                         "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                         "               OR" & Environment.NewLine &
                         "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                         "        )" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                         "     SELECT c.*" & Environment.NewLine &
                         "     FROM tmp_FiltreCategorie f" & Environment.NewLine &
                         "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                         "     ON f.Cheptel=c.NumeroTiers" & Environment.NewLine &
                         "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                         "     ORDER BY c.NumeroTiers;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' Dropped without a replacement. Any caller of this name fails once the update has run.
         EnqueueDropProcedure("ede.sp_get_ClientAsTiers_Num", False)
         ' This goes together with the previous drop, and callers of this name fail in the same
         ' way.
         EnqueueDropProcedure("ede.sp_get_ClientAsTiers_Id", False)

         ' Each flag selects one category of extracted, not-yet-billed contributions, and the
         ' result is the union of the selected categories. All flags at 0 or NULL return nothing.
         ' The threshold is stored as a percentage and divided by 100 here: 25 becomes 0.25.
         ' Storing into decimal(5,2) rounds to two places, so 12.5 becomes 0.13. If the type has
         ' no threshold row, the threshold is 0, and @CotisNoRemiseElec can never match, since a
         ' rate cannot be both above 0 and below 0. If several rows share the id, the scalar
         ' subquery raises an error. NbBovinsCalcule counts animals that entered on or before
         ' @DtFinLivre and had not left by then. A herd with no present animal has a NULL
         ' NbBovinsDtJour and is reported only as "empty herd". When NbBovinsCalcule is NULL,
         ' neither the "OK" test nor the "different count" test is true. For example, 40 declared
         ' against 38 calculated falls under @CotisCalcDifNb.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_verif_cotisation_bovine_extraite_LivreBovin" & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @DtFinLivre datetime," & Environment.NewLine &
                         "       @CotisOK bit," & Environment.NewLine &
                         "       @CotisMaisCheptVide bit," & Environment.NewLine &
                         "       @CotisCalcDifNb bit," & Environment.NewLine &
                         "       @CotisNoRemiseElec bit," & Environment.NewLine &
                         "       @CotisNoSaisieElec bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                         "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
                         "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
                         "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine &
                         "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine &
                         "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine &
                         Environment.NewLine &
                         "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine &
                         "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine &
                         "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                         "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine &
                         Environment.NewLine &
                         "     WITH" & Environment.NewLine &
                         "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM INTER_SERVICES.dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                         "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                         "                AND" & Environment.NewLine &
                         "                (DtMiseEnFact is Null)" & Environment.NewLine &
                         "               )" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmpAvecEffectifLB /* Rajout de l'effectif calculé à @DtFinLivre */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT tmpCotExtraite.*," & Environment.NewLine &
                         "                effLB.NbBovinsCalcule" & Environment.NewLine &
                         "         FROM (" & Environment.NewLine &
                         "               SELECT Cheptel," & Environment.NewLine &
                         "                      Count(Bovin) AS NbBovinsCalcule" & Environment.NewLine &
                         "               FROM belterex.MVT" & Environment.NewLine &
                         "               WHERE ((TDentree<=@DtFinLivre)" & Environment.NewLine &
                         "                      AND" & Environment.NewLine &
                         "                      ((TDsortie Is Null) OR (TDsortie>@DtFinLivre))" & Environment.NewLine &
                         "                     )" & Environment.NewLine &
                         "               GROUP BY Cheptel" & Environment.NewLine &
                         "              ) AS effLB" & Environment.NewLine &
                         "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine &
                         "         ON (TmpCotExtraite.NumeroTiers = effLB.Cheptel)" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT tmpAvecEffectifLB.*," & Environment.NewLine &
                         "                eff.NbBovinsDtJour" & Environment.NewLine &
                         "         FROM (" & Environment.NewLine &
                         "               SELECT Cheptel," & Environment.NewLine &
                         "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine &
                         "               FROM belterex.MVT" & Environment.NewLine &
                         "               WHERE TDsortie Is Null" & Environment.NewLine &
                         "               GROUP BY Cheptel" & Environment.NewLine &
                         "              ) AS eff" & Environment.NewLine &
                         "         RIGHT JOIN tmpAvecEffectifLB" & Environment.NewLine &
                         "         ON (tmpAvecEffectifLB.NumeroTiers = eff.Cheptel)" & Environment.NewLine &
                         "        )" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                         "     SELECT c.*," & Environment.NewLine &
                         "            res.NbBovinsCalcule," & Environment.NewLine &
                         "            res.NbBovinsDtJour," & Environment.NewLine &
                         "            res.TauxNotifElectronique" & Environment.NewLine &
                         "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine &
                         "     INNER JOIN INTER_SERVICES.dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                         "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine &
                         "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine &
                         "           )" & Environment.NewLine &
                         "     ORDER BY NumeroTiers ASC;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' The flags, the threshold rounding and the "empty herd" rule are the same as in the
         ' Livre Bovins check. Here the expected count is the QVAE value for @PeriodeSuivi and the
         ' criterion code, not a count of movements. That subquery has no GROUP BY, so two QVAE
         ' rows for the same herd and period return the contribution twice.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_verif_cotisation_bovine_extraite_SuiviAPCA" & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @PeriodeSuivi varchar(6)," & Environment.NewLine &
                         "       @CotisOK bit," & Environment.NewLine &
                         "       @CotisMaisCheptVide bit," & Environment.NewLine &
                         "       @CotisCalcDifNb bit," & Environment.NewLine &
                         "       @CotisNoRemiseElec bit," & Environment.NewLine &
                         "       @CotisNoSaisieElec bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                         "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
                         "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
                         "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine &
                         "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine &
                         "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine &
                         Environment.NewLine &
                         "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine &
                         "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine &
                         "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                         "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine &
                         Environment.NewLine &
                         "     WITH" & Environment.NewLine &
                         "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT *" & Environment.NewLine &
                         "         FROM INTER_SERVICES.dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                         "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                         "                AND" & Environment.NewLine &
                         "                (DtMiseEnFact is Null)" & Environment.NewLine &
                         "               )" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmpAvecEffectifSQ /* Rajout de l'effectif SuiviQualité à @PeriodeSuivi */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT tmpCotExtraite.*," & Environment.NewLine &
                         "                effSQ.NbBovinsCalcule" & Environment.NewLine &
                         "         FROM (" & Environment.NewLine &
                         "               SELECT Cheptel," & Environment.NewLine &
                         "                      Valeur AS NbBovinsCalcule" & Environment.NewLine &
                         "               FROM belterex.QVAE" & Environment.NewLine &
                         "               WHERE ((Periode=@PeriodeSuivi)" & Environment.NewLine &
                         "                       AND" & Environment.NewLine &
                         "                      (Critere='TBE003')" & Environment.NewLine &
                         "                     )" & Environment.NewLine &
                         "              ) AS effSQ" & Environment.NewLine &
                         "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine &
                         "         ON (tmpCotExtraite.NumeroTiers = effSQ.Cheptel)" & Environment.NewLine &
                         "        )," & Environment.NewLine &
                         "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine &
                         "     AS (" & Environment.NewLine &
                         "         SELECT tmpAvecEffectifSQ.*," & Environment.NewLine &
                         "                eff.NbBovinsDtJour" & Environment.NewLine &
                         "         FROM (" & Environment.NewLine &
                         "               SELECT Cheptel," & Environment.NewLine &
                         "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine &
                         "               FROM belterex.MVT" & Environment.NewLine &
                         "               WHERE TDsortie Is Null" & Environment.NewLine &
                         "               GROUP BY Cheptel" & Environment.NewLine &
                         "              ) AS eff" & Environment.NewLine &
                         "         RIGHT JOIN tmpAvecEffectifSQ" & Environment.NewLine &
                         "         ON (tmpAvecEffectifSQ.NumeroTiers = eff.Cheptel)" & Environment.NewLine &
                         "        )" & Environment.NewLine &
                         Environment.NewLine &
                         "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                         "     SELECT c.*," & Environment.NewLine &
                         "            res.NbBovinsCalcule," & Environment.NewLine &
                         "            res.NbBovinsDtJour," & Environment.NewLine &
                         "            res.TauxNotifElectronique" & Environment.NewLine &
                         "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine &
                         "     INNER JOIN INTER_SERVICES.dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                         "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine &
                         "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine &
                         "            OR" & Environment.NewLine &
                         "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine &
                         "           )" & Environment.NewLine &
                         "     ORDER BY NumeroTiers ASC;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

         ' Inner joins to the four breakdown views drop any invoice that has no row in
         ' gds.V_FAC_ARTICLE. Such an invoice is missing from this view rather than shown with
         ' NULL parts. The _NB, _HT, _TVA and _TTC columns come from the matching pivot view. A
         ' new reference code has to be added to all four views and to this column list. Only
         ' invoices for the organism named in the WHERE clause are returned.
         EnqueueWithInfo("ALTER VIEW gds.V_FAC_COTISATION" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT f.IdFacture," & Environment.NewLine &
                         "         f.TypeTiers," & Environment.NewLine &
                         "         f.NumeroTiers," & Environment.NewLine &
                         "         f.TypeFacture," & Environment.NewLine &
                         "         f.Annee," & Environment.NewLine &
                         "         f.NumOrdre," & Environment.NewLine &
                         "         f.Destinataire1," & Environment.NewLine &
                         "         f.Destinataire2," & Environment.NewLine &
                         "         f.ComplAdresse," & Environment.NewLine &
                         "         f.AdresseVoie," & Environment.NewLine &
                         "         f.DistribSpeciale," & Environment.NewLine &
                         "         f.CPostal," & Environment.NewLine &
                         "         f.Commune," & Environment.NewLine &
                         "         f.Pays," & Environment.NewLine &
                         "         f.CdOrganisme," & Environment.NewLine &
                         "         f.DtCreation," & Environment.NewLine &
                         "         f.UserCreation," & Environment.NewLine &
                         "         f.OrigineCreation," & Environment.NewLine &
                         "         f.DtMiseEnFact," & Environment.NewLine &
                         "         f.CdDemandeFact," & Environment.NewLine &
                         "         f.DtLimitePaiement," & Environment.NewLine &
                         "         f.DtTitre," & Environment.NewLine &
                         "         f.NumTitre," & Environment.NewLine &
                         "         f.Exercice AS AnneeTitre," & Environment.NewLine &
                         "         f.Annule," & Environment.NewLine &
                         "         f.Statut," & Environment.NewLine &
                         "         f.DtAnnulation," & Environment.NewLine &
                         "         f.MotifAnnulation," & Environment.NewLine &
                         "         f.UserAnnulation," & Environment.NewLine &
                         "         f.Observations," & Environment.NewLine &
                         "         f.SectCL," & Environment.NewLine &
                         "         f.MoisCL," & Environment.NewLine &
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
                         "         rTotNB.TarifGlobal_NB," & Environment.NewLine &
                         "         rTotHT.TarifGlobal_HT," & Environment.NewLine &
                         "         rTotTVA.TarifGlobal_TVA," & Environment.NewLine &
                         "         rTotTTC.TarifGlobal_TTC," & Environment.NewLine &
                         "         rTotNB.PartASDA_NB," & Environment.NewLine &
                         "         rTotHT.PartASDA_HT," & Environment.NewLine &
                         "         rTotTVA.PartASDA_TVA," & Environment.NewLine &
                         "         rTotTTC.PartASDA_TTC," & Environment.NewLine &
                         "         rTotNB.PartGDS_NB," & Environment.NewLine &
                         "         rTotHT.PartGDS_HT," & Environment.NewLine &
                         "         rTotTVA.PartGDS_TVA," & Environment.NewLine &
                         "         rTotTTC.PartGDS_TTC," & Environment.NewLine &
                         "         rTotNB.PartFDSEA_NB," & Environment.NewLine &
                         "         rTotHT.PartFDSEA_HT," & Environment.NewLine &
                         "         rTotTVA.PartFDSEA_TVA," & Environment.NewLine &
                         "         rTotTTC.PartFDSEA_TTC," & Environment.NewLine &
                         "         rTotNB.PartCaisseSolidarite_NB," & Environment.NewLine &
                         "         rTotHT.PartCaisseSolidarite_HT," & Environment.NewLine &
                         "         rTotTVA.PartCaisseSolidarite_TVA," & Environment.NewLine &
                         "         rTotTTC.PartCaisseSolidarite_TTC," & Environment.NewLine &
                         "         rTotNB.ForfaitElevage_NB," & Environment.NewLine &
                         "         rTotHT.ForfaitElevage_HT," & Environment.NewLine &
                         "         rTotTVA.ForfaitElevage_TVA," & Environment.NewLine &
                         "         rTotTTC.ForfaitElevage_TTC," & Environment.NewLine &
                         "         rTotNB.PartEDE_NB," & Environment.NewLine &
                         "         rTotHT.PartEDE_HT," & Environment.NewLine &
                         "         rTotTVA.PartEDE_TVA," & Environment.NewLine &
                         "         rTotTTC.PartEDE_TTC," & Environment.NewLine &
                         "         rTotNB.RemiseCotForfaitaire_NB," & Environment.NewLine &
                         "         rTotHT.RemiseCotForfaitaire_HT," & Environment.NewLine &
                         "         rTotTVA.RemiseCotForfaitaire_TVA," & Environment.NewLine &
                         "         rTotTTC.RemiseCotForfaitaire_TTC," & Environment.NewLine &
                         "         rTotNB.PartFMS_NB," & Environment.NewLine &
                         "         rTotHT.PartFMS_HT," & Environment.NewLine &
                         "         rTotTVA.PartFMS_TVA," & Environment.NewLine &
                         "         rTotTTC.PartFMS_TTC," & Environment.NewLine &
                         "         rTotNB.PartCSSA_NB," & Environment.NewLine &
                         "         rTotHT.PartCSSA_HT," & Environment.NewLine &
                         "         rTotTVA.PartCSSA_TVA," & Environment.NewLine &
                         "         rTotTTC.PartCSSA_TTC," & Environment.NewLine &
                         "         rTotNB.PartFNB_NB," & Environment.NewLine &
                         "         rTotHT.PartFNB_HT," & Environment.NewLine &
                         "         rTotTVA.PartFNB_TVA," & Environment.NewLine &
                         "         rTotTTC.PartFNB_TTC" & Environment.NewLine &
                         "FROM INTER_SERVICES.dbo.V_FAC_FACTURE f" & Environment.NewLine &
                         "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_NB rTotNB" & Environment.NewLine &
                         "ON f.IdFacture = rTotNB.CdFacture" & Environment.NewLine &
                         "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalHT rTotHT" & Environment.NewLine &
                         "ON f.IdFacture = rTotHT.CdFacture" & Environment.NewLine &
                         "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTVA rTotTVA" & Environment.NewLine &
                         "ON f.IdFacture = rTotTVA.CdFacture" & Environment.NewLine &
                         "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTTC rTotTTC" & Environment.NewLine &
                         "ON f.IdFacture = rTotTTC.CdFacture" & Environment.NewLine &
                         "WHERE f.CdOrganisme='GDS67';")

         ' Keeps invoices that are not cancelled and have already been put into billing. Annule
         ' must be exactly 0, so a NULL Annule is excluded.
         EnqueueWithInfo("ALTER VIEW gds.V_FAC_COTISATION_ACTIVES" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT *" & Environment.NewLine &
                         "  FROM gds.V_FAC_COTISATION c" & Environment.NewLine &
                         "  WHERE c.Annule=0" & Environment.NewLine &
                         "    AND c.DtMiseEnFact Is Not NULL;")

         ' PIVOT groups implicitly on every V_FAC_ARTICLE column other than NbElement and
         ' IdReference, which can give several rows per invoice. The outer SUM with GROUP BY
         ' CdFacture folds them back into one row. For example, GDS articles with 3 and 2 elements
         ' give PartGDS_NB=5. A reference with no article yields NULL, not 0. An IdReference
         ' missing from the IN list is ignored.
         EnqueueWithInfo("ALTER VIEW gds.V_FAC_REPARTITION_ARTICLES_COTIS_NB" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT CdFacture," & Environment.NewLine &
                         "       SUM([GLOBAL]) AS TarifGlobal_NB," & Environment.NewLine &
                         "       SUM([GDS]) AS PartGDS_NB," & Environment.NewLine &
                         "       SUM([ASDA]) AS PartASDA_NB," & Environment.NewLine &
                         "       SUM([FDSEA]) AS PartFDSEA_NB," & Environment.NewLine &
                         "       SUM([EDE]) AS PartEDE_NB," & Environment.NewLine &
                         "       SUM([CASOL]) AS PartCaisseSolidarite_NB," & Environment.NewLine &
                         "       SUM([REMCOTFORF]) AS RemiseCotForfaitaire_NB," & Environment.NewLine &
                         "       SUM([FORF_ELEV]) AS ForfaitElevage_NB," & Environment.NewLine &
                         "       SUM([FMS]) AS PartFMS_NB," & Environment.NewLine &
                         "       SUM([CSSA]) AS PartCSSA_NB," & Environment.NewLine &
                         "       SUM([FNB]) AS PartFNB_NB" & Environment.NewLine &
                         "  FROM gds.V_FAC_ARTICLE art" & Environment.NewLine &
                         "  PIVOT (SUM([NbElement]) FOR IdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF], [FORF_ELEV], [FMS], [CSSA], [FNB])) AS ArticleRefs" & Environment.NewLine &
                         "  GROUP BY CdFacture;")

         ' This is the NB breakdown with TotalHT pivoted instead of NbElement. The reference list
         ' and the column aliases must stay aligned with the three sibling views.
         EnqueueWithInfo("ALTER VIEW gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalHT" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT CdFacture," & Environment.NewLine &
                         "       SUM([GLOBAL]) AS TarifGlobal_HT," & Environment.NewLine &
                         "       SUM([GDS]) AS PartGDS_HT," & Environment.NewLine &
                         "       SUM([ASDA]) AS PartASDA_HT," & Environment.NewLine &
                         "       SUM([FDSEA]) AS PartFDSEA_HT," & Environment.NewLine &
                         "       SUM([EDE]) AS PartEDE_HT," & Environment.NewLine &
                         "       SUM([CASOL]) AS PartCaisseSolidarite_HT," & Environment.NewLine &
                         "       SUM([REMCOTFORF]) AS RemiseCotForfaitaire_HT," & Environment.NewLine &
                         "       SUM([FORF_ELEV]) AS ForfaitElevage_HT," & Environment.NewLine &
                         "       SUM([FMS]) AS PartFMS_HT," & Environment.NewLine &
                         "       SUM([CSSA]) AS PartCSSA_HT," & Environment.NewLine &
                         "       SUM([FNB]) AS PartFNB_HT" & Environment.NewLine &
                         "  FROM gds.V_FAC_ARTICLE art" & Environment.NewLine &
                         "  PIVOT (SUM([TotalHT]) FOR IdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF], [FORF_ELEV], [FMS], [CSSA], [FNB])) AS ArticleRefs" & Environment.NewLine &
                         "  GROUP BY CdFacture;")

         ' This is the same breakdown as the HT view, pivoting TotalTTC.
         EnqueueWithInfo("ALTER VIEW gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTTC" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT CdFacture," & Environment.NewLine &
                         "       SUM([GLOBAL]) AS TarifGlobal_TTC," & Environment.NewLine &
                         "       SUM([GDS]) AS PartGDS_TTC," & Environment.NewLine &
                         "       SUM([ASDA]) AS PartASDA_TTC," & Environment.NewLine &
                         "       SUM([FDSEA]) AS PartFDSEA_TTC," & Environment.NewLine &
                         "       SUM([EDE]) AS PartEDE_TTC," & Environment.NewLine &
                         "       SUM([CASOL]) AS PartCaisseSolidarite_TTC," & Environment.NewLine &
                         "       SUM([REMCOTFORF]) AS RemiseCotForfaitaire_TTC," & Environment.NewLine &
                         "       SUM([FORF_ELEV]) AS ForfaitElevage_TTC," & Environment.NewLine &
                         "       SUM([FMS]) AS PartFMS_TTC," & Environment.NewLine &
                         "       SUM([CSSA]) AS PartCSSA_TTC," & Environment.NewLine &
                         "       SUM([FNB]) AS PartFNB_TTC" & Environment.NewLine &
                         "  FROM gds.V_FAC_ARTICLE art" & Environment.NewLine &
                         "  PIVOT (SUM([TotalTTC]) FOR IdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF], [FORF_ELEV], [FMS], [CSSA], [FNB])) AS ArticleRefs" & Environment.NewLine &
                         "  GROUP BY CdFacture;")

         ' This is the same breakdown as the HT view, pivoting TotalTVA.
         EnqueueWithInfo("ALTER VIEW gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTVA" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT CdFacture," & Environment.NewLine &
                         "       SUM([GLOBAL]) AS TarifGlobal_TVA," & Environment.NewLine &
                         "       SUM([GDS]) AS PartGDS_TVA," & Environment.NewLine &
                         "       SUM([ASDA]) AS PartASDA_TVA," & Environment.NewLine &
                         "       SUM([FDSEA]) AS PartFDSEA_TVA," & Environment.NewLine &
                         "       SUM([EDE]) AS PartEDE_TVA," & Environment.NewLine &
                         "       SUM([CASOL]) AS PartCaisseSolidarite_TVA," & Environment.NewLine &
                         "       SUM([REMCOTFORF]) AS RemiseCotForfaitaire_TVA," & Environment.NewLine &
                         "       SUM([FORF_ELEV]) AS ForfaitElevage_TVA," & Environment.NewLine &
                         "       SUM([FMS]) AS PartFMS_TVA," & Environment.NewLine &
                         "       SUM([CSSA]) AS PartCSSA_TVA," & Environment.NewLine &
                         "       SUM([FNB]) AS PartFNB_TVA" & Environment.NewLine &
                         "  FROM gds.V_FAC_ARTICLE art" & Environment.NewLine &
                         "  PIVOT (SUM([TotalTVA]) FOR IdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF], [FORF_ELEV], [FMS], [CSSA], [FNB])) AS ArticleRefs" & Environment.NewLine &
                         "  GROUP BY CdFacture;")

         ' Dropped without a replacement. Callers of this name fail after the update.
         EnqueueDropProcedure("stats.sp_recalc_stat_boucles", False)

         ' Here the final tiers join uses PaysTiers and NumTiers, not NumeroTiers. Candidates are
         ' herds with an open bovine period, TypExp '10' and no counted edition. A herd comes back
         ' once per distinct TDDebPr. tmp_MajDate sets DtMaxSortie to NULL unless the latest exit
         ' falls after TDDebPr, so exits up to the period start are ignored. With the date test
         ' on, a NULL @MaxDtSortie keeps only those NULL cases, and a given date keeps latest
         ' exits on or before it. @SearchMasse and @SearchPonct get no default. HCP also covers a
         ' NULL category.
         EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_bovin" & Environment.NewLine &
                        "      @idEditDeb int," & Environment.NewLine &
                        "      @idEditFin int," & Environment.NewLine &
                        "      @Departement varchar(3)," & Environment.NewLine &
                        "      @SearchMasse bit," & Environment.NewLine &
                        "      @SearchPonct bit," & Environment.NewLine &
                        "      @CdAnnee Char(2)," & Environment.NewLine &
                        "      @AdhCL bit," & Environment.NewLine &
                        "      @AdhCCBV bit," & Environment.NewLine &
                        "      @AdhHCP bit," & Environment.NewLine &
                        "      @AdhCLCCBV bit," & Environment.NewLine &
                        "      @bTestAvecBovins bit," & Environment.NewLine &
                        "      @bAvecBovins bit," & Environment.NewLine &
                        "      @bTestCheptelCPB bit," & Environment.NewLine &
                        "      @CheptelCPB bit," & Environment.NewLine &
                        "      @bTestMaxDtSortie bit," & Environment.NewLine &
                        "      @MaxDtSortie datetime," & Environment.NewLine &
                        "      @bTestAvecStockN98 bit," & Environment.NewLine &
                        "      @bAvecStockN98 bit" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  -- Mise à jour des valeurs NULL" & Environment.NewLine &
                        "  IF (@bTestAvecBovins IS NULL) SET @bTestAvecBovins=0;" & Environment.NewLine &
                        "  IF (@bAvecBovins IS NULL) SET @bAvecBovins=0;" & Environment.NewLine &
                        "  IF (@bTestCheptelCPB IS NULL) SET @bTestCheptelCPB=0;" & Environment.NewLine &
                        "  IF (@CheptelCPB IS NULL) SET @CheptelCPB=0;" & Environment.NewLine &
                        "  IF (@bTestMaxDtSortie IS NULL) SET @bTestMaxDtSortie=0;" & Environment.NewLine &
                        "  IF (@bTestAvecStockN98 IS NULL) SET @bTestAvecStockN98=0;" & Environment.NewLine &
                        "  IF (@bAvecStockN98 IS NULL) SET @bAvecStockN98=0;" & Environment.NewLine &
                        Environment.NewLine &
                        "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
                        "  WITH" & Environment.NewLine &
                        "  tmp_EditMasse /* Selection des éditions faites */" & Environment.NewLine &
                        "  AS (" & Environment.NewLine &
                        "      SELECT *" & Environment.NewLine &
                        "      FROM ede.EDI_HISTO" & Environment.NewLine &
                        "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
                        "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
                        "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
                        "     )," & Environment.NewLine &
                        "  tmp_EleveursBovinsOuverts /* Mise en relation des éditions avec tous les éléveurs avec activité bovine ouverte et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
                        "  AS (" & Environment.NewLine &
                        "      SELECT pr.CpCheptel," & Environment.NewLine &
                        "             pr.Cheptel," & Environment.NewLine &
                        "             pr.TDDebPr" & Environment.NewLine &
                        "      FROM (SELECT *" & Environment.NewLine &
                        "            FROM belterex.PRD" & Environment.NewLine &
                        "            WHERE ((Espece = 'B') AND (TDFinPr Is NULL))" & Environment.NewLine &
                        "           ) pr" & Environment.NewLine &
                        "      INNER JOIN belterex.CHS c" & Environment.NewLine &
                        "      ON ((pr.CpCheptel=c.CpCheptel) AND (pr.Cheptel=c.Cheptel))" & Environment.NewLine &
                        "      LEFT JOIN tmp_EditMasse e" & Environment.NewLine &
                        "      ON (pr.Cheptel = e.NumeroTiers)" & Environment.NewLine &
                        "      WHERE ((e.IdEditHisto Is Null) AND (c.TypExp='10'))" & Environment.NewLine &
                        "      GROUP BY pr.CpCheptel, pr.Cheptel, pr.TDDebPr" & Environment.NewLine &
                        "     )," & Environment.NewLine &
                        "  tmp_EleveursInfo /* Raccroche NbBovin, NbBoucles et DtMaxSortie */" & Environment.NewLine &
                        "  AS (" & Environment.NewLine &
                        "      SELECT e.*," & Environment.NewLine &
                        "             m.NbBovin," & Environment.NewLine &
                        "             adhCPB.DtDebCpb," & Environment.NewLine &
                        "             bouc.NbBoucles," & Environment.NewLine &
                        "             dMax.DtMaxSortie" & Environment.NewLine &
                        "      FROM tmp_EleveursBovinsOuverts e" & Environment.NewLine &
                        "      LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & Environment.NewLine &
                        "      ON (e.Cheptel = m.Cheptel)" & Environment.NewLine &
                        "      LEFT JOIN (SELECT Cheptel," & Environment.NewLine &
                        "                        COUNT(*) AS NbBoucles" & Environment.NewLine &
                        "                 FROM belterex.V_STOCK_N98_DISPO" & Environment.NewLine &
                        "                 GROUP BY Cheptel" & Environment.NewLine &
                        "                ) bouc" & Environment.NewLine &
                        "      ON (e.Cheptel=bouc.Cheptel)" & Environment.NewLine &
                        "      LEFT JOIN (SELECT Cheptel," & Environment.NewLine &
                        "                        MIN(ec.TDDebCon) AS DtDebCpb" & Environment.NewLine &
                        "                 FROM belterex.ECB ec" & Environment.NewLine &
                        "                 WHERE ec.TDFinCon IS NULL" & Environment.NewLine &
                        "                 GROUP BY Cheptel" & Environment.NewLine &
                        "                ) adhCPB" & Environment.NewLine &
                        "      ON (e.Cheptel=adhCPB.Cheptel)" & Environment.NewLine &
                        "      LEFT JOIN (SELECT mv.CpCheptel," & Environment.NewLine &
                        "                        mv.Cheptel," & Environment.NewLine &
                        "                        MAX(mv.TDsortie) AS DtMaxSortie" & Environment.NewLine &
                        "                 FROM belterex.MVT mv" & Environment.NewLine &
                        "                 GROUP BY mv.CpCheptel, mv.Cheptel" & Environment.NewLine &
                        "                ) dMax" & Environment.NewLine &
                        "      ON ((e.CpCheptel=dMax.CpCheptel) AND (e.Cheptel=dMax.Cheptel))" & Environment.NewLine &
                        "     )," & Environment.NewLine &
                        "  tmp_MajDate /* Mise à Null de DtMaxSortie si non cohérant avec TDDebPr */" & Environment.NewLine &
                        "  AS (SELECT t1.CpCheptel," & Environment.NewLine &
                        "             t1.Cheptel," & Environment.NewLine &
                        "             t1.NbBovin," & Environment.NewLine &
                        "             t1.DtDebCpb," & Environment.NewLine &
                        "             t1.NbBoucles," & Environment.NewLine &
                        "             t1.TDDebPr," & Environment.NewLine &
                        "             t1.DtMaxSortie" & Environment.NewLine &
                        "      FROM tmp_EleveursInfo t1" & Environment.NewLine &
                        "      WHERE t1.DtMaxSortie>t1.TDDebPr" & Environment.NewLine &
                        "      UNION" & Environment.NewLine &
                        "      SELECT t2.CpCheptel," & Environment.NewLine &
                        "             t2.Cheptel," & Environment.NewLine &
                        "             t2.NbBovin," & Environment.NewLine &
                        "             t2.DtDebCpb," & Environment.NewLine &
                        "             t2.NbBoucles," & Environment.NewLine &
                        "             t2.TDDebPr," & Environment.NewLine &
                        "             NULL" & Environment.NewLine &
                        "      FROM tmp_EleveursInfo t2" & Environment.NewLine &
                        "      WHERE ((t2.DtMaxSortie<=t2.TDDebPr) OR (t2.DtMaxSortie IS NULL))" & Environment.NewLine &
                        "     )," & Environment.NewLine &
                        "  tmp_EleveursNbBovins /* Recherche sur le critère AvecBovins*/" & Environment.NewLine &
                        "  AS (SELECT *" & Environment.NewLine &
                        "      FROM tmp_MajDate e" & Environment.NewLine &
                        "      WHERE (" & Environment.NewLine &
                        "             ((@bTestAvecBovins=1)" & Environment.NewLine &
                        "              AND" & Environment.NewLine &
                        "              (" & Environment.NewLine &
                        "               ((@bAvecBovins=1) AND (e.NbBovin IS NOT NULL))" & Environment.NewLine &
                        "               OR" & Environment.NewLine &
                        "               ((@bAvecBovins=0) AND (e.NbBovin IS NULL))" & Environment.NewLine &
                        "              )" & Environment.NewLine &
                        "             )" & Environment.NewLine &
                        "             OR" & Environment.NewLine &
                        "             (@bTestAvecBovins=0)" & Environment.NewLine &
                        "            )" & Environment.NewLine &
                        "     )," & Environment.NewLine &
                        "  tmp_EleveursDateSortie /* Recherche sur le critère avec date limite */" & Environment.NewLine &
                        "  AS (SELECT *" & Environment.NewLine &
                        "      FROM tmp_EleveursNbBovins m" & Environment.NewLine &
                        "      WHERE (" & Environment.NewLine &
                        "             ((@bTestMaxDtSortie=1)" & Environment.NewLine &
                        "              AND" & Environment.NewLine &
                        "              (" & Environment.NewLine &
                        "               ((@MaxDtSortie IS NOT NULL) AND (m.DtMaxSortie<=@MaxDtSortie))" & Environment.NewLine &
                        "               OR" & Environment.NewLine &
                        "               ((@MaxDtSortie IS NULL) AND (m.DtMaxSortie IS NULL))" & Environment.NewLine &
                        "              )" & Environment.NewLine &
                        "             )" & Environment.NewLine &
                        "             OR" & Environment.NewLine &
                        "             (@bTestMaxDtSortie=0)" & Environment.NewLine &
                        "            )" & Environment.NewLine &
                        "     )," & Environment.NewLine &
                        "  tmp_EleveursStockN98 /* Recherche sur le critère AvecStockN98 */" & Environment.NewLine &
                        "  AS (SELECT *" & Environment.NewLine &
                        "      FROM tmp_EleveursDateSortie e" & Environment.NewLine &
                        "      WHERE (" & Environment.NewLine &
                        "             ((@bTestAvecStockN98=1)" & Environment.NewLine &
                        "              AND" & Environment.NewLine &
                        "              (" & Environment.NewLine &
                        "               ((@bAvecStockN98=1) AND (e.NbBoucles IS NOT NULL))" & Environment.NewLine &
                        "               OR" & Environment.NewLine &
                        "               ((@bAvecStockN98=0) AND (e.NbBoucles IS NULL))" & Environment.NewLine &
                        "              )" & Environment.NewLine &
                        "             )" & Environment.NewLine &
                        "             OR" & Environment.NewLine &
                        "             (@bTestAvecStockN98=0)" & Environment.NewLine &
                        "            )" & Environment.NewLine &
                        "     )," & Environment.NewLine &
                        "  tmp_EleveursCpb /* Recherche sur le critère CheptelCpb */" & Environment.NewLine &
                        "  AS (SELECT *" & Environment.NewLine &
                        "      FROM tmp_EleveursStockN98 e" & Environment.NewLine &
                        "      WHERE (" & Environment.NewLine &
                        "             ((@bTestCheptelCPB=1)" & Environment.NewLine &
                        "              AND" & Environment.NewLine &
                        "              (" & Environment.NewLine &
                        "               ((@CheptelCPB=1) AND (e.DtDebCpb IS NOT NULL))" & Environment.NewLine &
                        "               OR" & Environment.NewLine &
                        "               ((@CheptelCPB=0) AND (e.DtDebCpb IS NULL))" & Environment.NewLine &
                        "              )" & Environment.NewLine &
                        "             )" & Environment.NewLine &
                        "             OR" & Environment.NewLine &
                        "             (@bTestCheptelCPB=0)" & Environment.NewLine &
                        "            )" & Environment.NewLine &
                        "     )," & Environment.NewLine &
                        "  tmp_TiersSelectionnes /* Récupération des tiers */" & Environment.NewLine &
                        "  AS (" & Environment.NewLine &
                        "      SELECT c.*, e.NbBovin, e.DtDebCpb, e.NbBoucles, e.TDDebPr, e.DtMaxSortie" & Environment.NewLine &
                        "      FROM belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                        "      INNER JOIN tmp_EleveursCpb e" & Environment.NewLine &
                        "      ON ((c.PaysTiers = e.CpCheptel) AND (c.NumTiers = e.Cheptel))" & Environment.NewLine &
                        "     )" & Environment.NewLine &
                        Environment.NewLine &
                        "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
                        "  SELECT *" & Environment.NewLine &
                        "  FROM tmp_TiersSelectionnes" & Environment.NewLine &
                        "  WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCL=1))" & Environment.NewLine &
                        "         OR" & Environment.NewLine &
                        "         ((CategorieCheptelBovin='CPV') AND (@AdhCCBV=1))" & Environment.NewLine &
                        "         OR" & Environment.NewLine &
                        "         (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                        "         OR" & Environment.NewLine &
                        "         ((CategorieCheptelBovin='CPLV') AND (@AdhCLCCBV=1)))" & Environment.NewLine &
                        "        AND (NumeroTiers LIKE @Departement)" & Environment.NewLine &
                        "  ORDER BY TypeTiers, NumeroTiers;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

      End Sub

   End Class
End Namespace
