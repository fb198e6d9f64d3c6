' Moves billing, ordering and organisation data out of this database and reshapes the
' edition-history and miscellaneous-reference tables that stay. The constructor hands the base
' updater a data worker, a checker and the version pair 0 and 1. FillSqlCommands then calls six
' private steps that each hand SQL to the inherited Enqueue helpers. The data is copied to
' INTER_SERVICES first, while every source table is still whole. Procedures, foreign keys and
' views are dropped next. The kept EDI_HISTO, EDI_HISTO_SUIVI, EDI_TYPEEDITION and RFEDDI objects
' are then restructured and their views and procedures rebuilt. The emptied tables are dropped
' last, because the earlier steps depend on them still existing.
Imports GallaTor.Data

Namespace Lordaren.Elevage.Data.Updates
''' <summary>
''' Holds no state of its own. Everything it produces goes through the Enqueue, EnqueueDrop,
''' EnqueueCreate and EnqueueRename helpers inherited from BaseSqlServerUpdater, so its only job is
''' to choose which statements to request and in what order.
''' </summary>
Friend NotInheritable Class Version0000To0001Updater
  Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

  ''' <summary>
  ''' Builds the updater with the project's data worker and a fresh checker, and passes 0 and 1 as
  ''' the version pair this update covers, matching the class name.
  ''' </summary>
  Public Sub New()
    ' EdeDataWorker.NewInstance is read once here, so the instance the base receives is fixed when
    ' the updater is constructed.
    MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 0, 1)
  End Sub

  ''' <summary>
  ''' Requests the whole migration. The call order matters because later statements act on objects
  ''' that earlier ones free or still need. The copy must read the tables before anything deletes
  ''' from or drops them. Dependent procedures, constraints and views must be gone before the tables
  ''' they point at are dropped.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()
    ' Runs first, so the INTER_SERVICES copies still include the EDI_HISTO and RFEDDI rows that
    ' ModifieElementsBaseEde deletes a few steps later.
    CopieTablesVersInterServices()
    ' Drops the stored procedures that work on the tables removed at the end, so none is left
    ' pointing at a missing table.
    SuppressionProcedures()
    ' Foreign keys must go before SuppressionTables, because SQL Server refuses to drop a table
    ' that a foreign key still references.
    SuppressionCleEtrangeres()
    ' Drops the views over the billing tables. A schema-bound view blocks dropping the tables it
    ' selects from, and any other view would be left broken.
    SuppressionVues()
    ' Reshapes the kept edition-history and reference objects and recreates their views and
    ' procedures. It runs before SuppressionTables, and nothing it creates refers to the tables
    ' dropped there.
    ModifieElementsBaseEde()
    ' Comes last, once no procedure, view or foreign key created or left by the steps above still
    ' depends on these tables.
    SuppressionTables()
  End Sub

  ''' <summary>
  ''' Pairs each local table, given first, with its table in the INTER_SERVICES database, given
  ''' second, for copying. The target names do not always mirror the source. CDE_ and EDI_ tables
  ''' gain a FAC_ prefix, FAC_DEMFACT becomes FAC_DEMANDE_FACTURATION, ORGANISME becomes
  ''' REF_ORGANISME and RFEDDI becomes REF_DIVERS, so a new pair must use the target table's exact
  ''' name.
  ''' </summary>
  Private Sub CopieTablesVersInterServices()
    ' The three ordering tables are copied here and dropped in SuppressionTables, so
    ' INTER_SERVICES keeps the only copy of their rows.
    EnqueueInsertInto("ede.CDE_ARTICLE", "INTER_SERVICES.dbo.FAC_CDE_ARTICLE")
    EnqueueInsertInto("ede.CDE_COMMANDE", "INTER_SERVICES.dbo.FAC_CDE_COMMANDE")
    EnqueueInsertInto("ede.CDE_LOTCDE", "INTER_SERVICES.dbo.FAC_CDE_LOTCOMMANDES")

    ' The two edition-history tables are copied but not dropped. ModifieElementsBaseEde later
    ' deletes their rows whose ExtLinkType is set, so the copy is the only place those rows
    ' survive.
    EnqueueInsertInto("ede.EDI_HISTO", "INTER_SERVICES.dbo.FAC_EDI_HISTO")
    EnqueueInsertInto("ede.EDI_HISTO_SUIVI", "INTER_SERVICES.dbo.FAC_EDI_HISTO_SUIVI")

    ' Every ede.FAC_ table copied in this group is dropped again in SuppressionTables.
    EnqueueInsertInto("ede.FAC_ADH_PREL_AUTO", "INTER_SERVICES.dbo.FAC_ADH_PREL_AUTO")
    EnqueueInsertInto("ede.FAC_ARTICLE", "INTER_SERVICES.dbo.FAC_ARTICLE")
    EnqueueInsertInto("ede.FAC_BORDEREAU", "INTER_SERVICES.dbo.FAC_BORDEREAU")
    EnqueueInsertInto("ede.FAC_DEMFACT", "INTER_SERVICES.dbo.FAC_DEMANDE_FACTURATION")
    EnqueueInsertInto("ede.FAC_FACTURE", "INTER_SERVICES.dbo.FAC_FACTURE")
    EnqueueInsertInto("ede.FAC_LOTPAIEMENTS", "INTER_SERVICES.dbo.FAC_LOTPAIEMENTS")
    EnqueueInsertInto("ede.FAC_PAIEMENT", "INTER_SERVICES.dbo.FAC_PAIEMENT")
    EnqueueInsertInto("ede.FAC_VERSION_LISTE_COMPTA", "INTER_SERVICES.dbo.FAC_VERSION_LISTE_COMPTA")

    ' Reference tables from the ref schema. EDI_TYPEEDITION is copied but kept and gets a new key
    ' below, while the FAC_ reference tables are dropped at the end.
    EnqueueInsertInto("ref.EDI_TYPEEDITION", "INTER_SERVICES.dbo.FAC_EDI_TYPEEDITION")
    EnqueueInsertInto("ref.FAC_CATEGORIE_ARTICLE", "INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE")
    EnqueueInsertInto("ref.FAC_CATEGORIE_PRESTATIONS", "INTER_SERVICES.dbo.FAC_CATEGORIE_PRESTATIONS")
    EnqueueInsertInto("ref.FAC_COMPTES", "INTER_SERVICES.dbo.FAC_COMPTES")
    EnqueueInsertInto("ref.FAC_PREL_AUTO_ECHEANCE", "INTER_SERVICES.dbo.FAC_PREL_AUTO_ECHEANCE")
    EnqueueInsertInto("ref.FAC_PRESTATIONS", "INTER_SERVICES.dbo.FAC_PRESTATIONS")
    EnqueueInsertInto("ref.FAC_RATT_COMPTES", "INTER_SERVICES.dbo.FAC_RATT_COMPTES")
    EnqueueInsertInto("ref.FAC_REFERENCE_ARTICLE", "INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES")
    EnqueueInsertInto("ref.FAC_TARIF_ARTICLE", "INTER_SERVICES.dbo.FAC_TARIF_ARTICLE")
    ' ORGANISME is the only organisation table in the move and is among the tables dropped last.
    EnqueueInsertInto("ref.ORGANISME", "INTER_SERVICES.dbo.REF_ORGANISME")

    ' RFEDDI is copied under its future name. Locally it is renamed to REF_DIVERS further on and
    ' only loses the rows listed in ModifieElementsBaseEde.
    EnqueueInsertInto("ref.RFEDDI", "INTER_SERVICES.dbo.REF_DIVERS")
  End Sub

  ''' <summary>
  ''' Restructures the kept edition-history and reference objects in a fixed order. First it deletes
  ''' rows, then it strips the keys, indexes, views and procedures that name the columns about to
  ''' change. Next it renames and adds columns, then it rebuilds the keys and indexes. Finally it
  ''' recreates the views and procedures against the new names. Moving a rename after the recreation
  ''' would make the new schema-bound views and procedures refer to columns that do not exist yet.
  ''' </summary>
  Private Sub ModifieElementsBaseEde()
    ' Child rows go first. The join drops every suivi row whose parent history row has a non-null
    ' ExtLinkType, so the parent delete on the next line leaves no suivi row pointing at a missing
    ' parent. The join still uses the old column name CdHistoEdit, which is renamed only further
    ' down.
    Enqueue("DELETE ede.EDI_HISTO_SUIVI FROM ede.EDI_HISTO INNER JOIN ede.EDI_HISTO_SUIVI ON ede.EDI_HISTO.IdEditHisto = ede.EDI_HISTO_SUIVI.CdHistoEdit WHERE ede.EDI_HISTO.ExtLinkType Is Not Null;")
    ' Removes the parent rows whose suivi rows were just deleted. A history row with a null
    ' ExtLinkType is kept.
    Enqueue("DELETE FROM ede.EDI_HISTO WHERE ede.EDI_HISTO.ExtLinkType Is Not Null;")
    ' Removes the RFEDDI rows of each listed CodeRef, one statement per code. These rows are still
    ' in the INTER_SERVICES copy made earlier. A code that has no rows simply deletes nothing.
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'CDFABR';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'FAORIG';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'FASTAC';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'FASTAL';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'FATYFA';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'FATYPA';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'MOTRCO';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'ARSEDI';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'ENESEL';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'ENMOEL';")
    Enqueue("DELETE FROM ref.RFEDDI WHERE ref.RFEDDI.CodeRef = 'ENCOFI';")
    ' The foreign keys on both history tables are dropped before their primary keys and key
    ' columns change. A primary key that a foreign key still references cannot be dropped.
    EnqueueDropForeignKey("ede.EDI_HISTO", "EDI_HISTO_fk")
    EnqueueDropForeignKey("ede.EDI_HISTO_SUIVI", "EDI_HISTO_SUIVI_fk")
    ' The history primary key and all six indexes are dropped so the rename of Cheptel and the new
    ' CpTiers column can be built into fresh keys further down. Each is recreated under the same
    ' name, so the names stay free for reuse.
    EnqueueDropPrimaryKey("ede.EDI_HISTO", "EDI_HISTO_pk", True)
    EnqueueDropIndex("ede.EDI_HISTO", "EDI_HISTO_idx", True)
    EnqueueDropIndex("ede.EDI_HISTO", "EDI_HISTO_idx2", True)
    EnqueueDropIndex("ede.EDI_HISTO", "EDI_HISTO_idx3", True)
    EnqueueDropIndex("ede.EDI_HISTO", "EDI_HISTO_idx4", True)
    EnqueueDropIndex("ede.EDI_HISTO", "EDI_HISTO_idx5", True)
    EnqueueDropIndex("ede.EDI_HISTO", "EDI_HISTO_idx6", True)
    ' Primary keys of the suivi, edition-type and RFEDDI tables go as well. Their key columns are
    ' renamed, or the table itself is renamed, before the keys come back.
    EnqueueDropPrimaryKey("ede.EDI_HISTO_SUIVI", "EDI_HISTO_SUIVI_pk", True)
    EnqueueDropPrimaryKey("ref.EDI_TYPEEDITION", "EDI_TYPEEDITION_pk", True)
    EnqueueDropPrimaryKey("ref.RFEDDI", "RFEDDI_pk", True)
    ' These four views are dropped and recreated further down with SCHEMABINDING against the new
    ' column and table names. Dropping them first lets the renames, column drops and table rename
    ' in between go through.
    EnqueueDropView("ede.V_FESTIVAL_BOVIN_DONNEES", True)
    EnqueueDropView("stats.V_ETAT_STOCK_N98", True)
    EnqueueDropView("stats.V_ETAT_STOCK_N98_For_Access", True)
    ' V_EDI_HISTO is dropped after the two stock views because those views select from it. With
    ' schema binding, SQL Server refuses to drop a view that another bound view still references.
    EnqueueDropView("ede.V_EDI_HISTO", True)
    ' These procedures are dropped whatever their old parameters were. The recreated set differs.
    ' sp_get_EDI_HISTO_2 and the Cheptel and CheptelOrganisme variants are not recreated, while
    ' sp_get_EDI_HISTO_Id, sp_get_EDI_HISTO_ExtLink and the Tiers and TiersOrganisme variants are
    ' created instead.
    EnqueueDropProcedure("ede.Action_EDI_HISTO", False)
    EnqueueDropProcedure("ede.sp_get_EDI_HISTO", False)
    ' No procedure named sp_get_EDI_HISTO_2 is created anywhere in this class, so any caller of it
    ' has nothing to call after the update.
    EnqueueDropProcedure("ede.sp_get_EDI_HISTO_2", False)
    EnqueueDropProcedure("ede.sp_getcol_EDI_HISTO_Cheptel", False)
    EnqueueDropProcedure("ede.sp_getcol_EDI_HISTO_CheptelOrganisme", False)
    EnqueueDropProcedure("ede.sp_getcol_EDI_HISTO_ExtLink", False)
    EnqueueDropProcedure("ede.Action_EDI_HISTO_SUIVI", False)
    EnqueueDropProcedure("ede.sp_get_EDI_HISTO_SUIVI", False)
    EnqueueDropProcedure("ede.sp_getcol_EDI_HISTO_SUIVI", False)
    EnqueueDropProcedure("ede.sp_getmax_EDI_HISTO_SUIVI", False)
    EnqueueDropProcedure("ede.sp_get_V_EDI_HISTO", False)
    EnqueueDropProcedure("ede.sp_getcol_V_EDI_HISTO_Cheptel", False)
    EnqueueDropProcedure("ede.sp_getcol_V_EDI_HISTO_CheptelOrganisme", False)
    EnqueueDropProcedure("ede.sp_getcol_V_EDI_HISTO_ExtLink", False)
    EnqueueDropProcedure("ref.Action_EDI_TYPEEDITION", False)
    EnqueueDropProcedure("ref.sp_get_RFEDDI", False)
    EnqueueDropProcedure("ref.sp_getcol_RFEDDI", False)
    EnqueueDropProcedure("ede.sp_cherche_edit_non_reponse", False)

    ' Changes only the letter case of the identity column, so every later statement and procedure
    ' can spell it IdEditHisto.
    EnqueueRenameField("ede.EDI_HISTO.IDEditHisto", "IdEditHisto")
    ' The column is added as nullable because adding a NOT NULL column with no default fails on a
    ' table that already holds rows.
    Enqueue("ALTER TABLE ede.EDI_HISTO ADD [CpTiers] char(2) NULL;")
    ' Fills every existing row with 'FR' so the NOT NULL change on the next line has no null
    ' values to reject.
    Enqueue("UPDATE ede.EDI_HISTO SET CpTiers='FR';")
    ' Only now can the column become NOT NULL, since the two statements above leave no row without
    ' a value.
    Enqueue("ALTER TABLE ede.EDI_HISTO ALTER COLUMN [CpTiers] char(2) NOT NULL;")
    ' The former Cheptel column becomes NumTiers, and the new CpTiers column plus NumTiers
    ' together identify the tiers. The index, the view and the Tiers procedures below all filter
    ' on this pair.
    EnqueueRenameField("ede.EDI_HISTO.Cheptel", "NumTiers")
    ' The stored label column goes away because V_EDI_HISTO recomputes LblTypeEdition from
    ' TypeEdition, so the text can no longer drift from the code.
    EnqueueDropColumn("ede", "EDI_HISTO", "LblTypeEdition", False)
    EnqueueRenameField("ede.EDI_HISTO_SUIVI.CdHistoEdit", "CdEditHisto")
    ' LblRelance and LblSuivi are likewise rebuilt in V_EDI_HISTO from Rang, SuiviReponse,
    ' CdReponse and DtReponse.
    EnqueueDropColumn("ede", "EDI_HISTO_SUIVI", "LblRelance", False)
    EnqueueDropColumn("ede", "EDI_HISTO_SUIVI", "LblSuivi", False)
    ' NumClient is dropped so it can come back as a computed column on the next line.
    EnqueueDropColumn("ede", "CLIENTS", "NumClient", False)
    ' NumClient now derives from IdClient on every read. For example, IdClient 1234 gives '1234'
    ' padded with trailing spaces to the fixed char(8) width. The computed column cannot be
    ' written to directly, and identifiers of up to eight digits fit.
    Enqueue("ALTER TABLE [ede].[CLIENTS] ADD [NumClient] AS CONVERT([char](8),[IdClient]);")
    ' Another case-only rename, so the recreated primary key and Action_EDI_TYPEEDITION can use
    ' IdEdition.
    EnqueueRenameField("ref.EDI_TYPEEDITION.IDEdition", "IdEdition")

    ' The table keeps its rows but takes the name REF_DIVERS. Everything created below, namely the
    ' primary key, V_FESTIVAL_BOVIN_DONNEES and both REF_DIVERS procedures, refers to the new name
    ' only.
    EnqueueRenameTable("ref.RFEDDI", "REF_DIVERS")

    ' Rebuilds the history primary key on the renamed IdEditHisto. Action_EDI_HISTO and
    ' sp_get_EDI_HISTO_Id look rows up by this column.
    EnqueueCreatePrimaryKey("ede.EDI_HISTO", "EDI_HISTO_pk", "IdEditHisto", "EDE")
    ' The composite index on CpTiers, NumTiers matches the filters of the Tiers and TiersOrganisme
    ' procedures created below.
    EnqueueCreateIndex("ede.EDI_HISTO", "EDI_HISTO_idx", "CpTiers, NumTiers", "INDEX")
    EnqueueCreateIndex("ede.EDI_HISTO", "EDI_HISTO_idx2", "CdEdition", "INDEX")
    EnqueueCreateIndex("ede.EDI_HISTO", "EDI_HISTO_idx3", "TypeEdition", "INDEX")
    EnqueueCreateIndex("ede.EDI_HISTO", "EDI_HISTO_idx4", "CdAnnee", "INDEX")
    EnqueueCreateIndex("ede.EDI_HISTO", "EDI_HISTO_idx5", "CdOrganisme", "INDEX")
    ' This index matches the ExtLinkID and ExtLinkType equality filters of the ExtLink procedures.
    EnqueueCreateIndex("ede.EDI_HISTO", "EDI_HISTO_idx6", "ExtLinkID, ExtLinkType", "INDEX")
    ' Every suivi row is keyed by its parent id plus Rang, so each history row can have at most
    ' one row per rang. Action_EDI_HISTO_SUIVI and sp_get_EDI_HISTO_SUIVI address a row by exactly
    ' this pair.
    EnqueueCreatePrimaryKey("ede.EDI_HISTO_SUIVI", "EDI_HISTO_SUIVI_pk", "CdEditHisto, Rang", "EDE")
    EnqueueCreatePrimaryKey("ref.EDI_TYPEEDITION", "EDI_TYPEEDITION_pk", "IdEdition", "EDE")
    ' The new key on CodeRef, ValRef allows at most one label per code and value.
    ' V_FESTIVAL_BOVIN_DONNEES relies on this to get at most one category row per bovin.
    EnqueueCreatePrimaryKey("ref.REF_DIVERS", "REF_DIVERS_pk", "CodeRef, ValRef", "EDE")

    ' With NO ACTION on delete, a history row that still has suivi rows cannot be deleted.
    ' Action_EDI_HISTO in mode 'D' fails for such a row until its suivi rows are removed through
    ' Action_EDI_HISTO_SUIVI.
    EnqueueCreateForeignKey("ede.EDI_HISTO_SUIVI", "EDI_HISTO_SUIVI_fk", "CdEditHisto", "ede.EDI_HISTO", "IdEditHisto", "NO ACTION", "NO ACTION")

    ' Joins each history row to its suivi rows, giving one row per history and rang. A history row
    ' with no suivi row does not appear at all. SCHEMABINDING is why every column is named with
    ' its schema and table and no * is used. The labels are computed here. For example,
    ' TypeEdition 1 gives 'Masse' and anything else gives 'Ponctuelle'. Rang 0 gives 'Initial' and
    ' Rang 2 gives 'Relance n°2'. SuiviReponse 0 gives '[Non suivi]'. A null CdReponse gives
    ' 'Attente de réponse', and 'OK' gives 'Répondu le' plus DtReponse as dd/mm/yyyy through style
    ' 103.
    EnqueueWithInfo("CREATE VIEW ede.V_EDI_HISTO" & Environment.NewLine &
                                  "WITH SCHEMABINDING" & Environment.NewLine &
                                  "AS" & Environment.NewLine &
                                  "SELECT ede.EDI_HISTO.IdEditHisto," & Environment.NewLine &
                                  "       ede.EDI_HISTO.CpTiers," & Environment.NewLine &
                                  "       ede.EDI_HISTO.NumTiers," & Environment.NewLine &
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
    ' Must be created after V_EDI_HISTO, because a schema-bound view can only reference a view
    ' that already exists and is bound too. The derived table takes the latest DtHeEdition per
    ' NumTiers, limited to editions whose CdEdition is 3 or less. The RIGHT JOIN keeps every
    ' ETAT_STOCK_N98 row and leaves DtDernierEnvoiBonCommande null when a Cheptel has no such
    ' edition. Grouping by NumTiers alone merges tiers that share a number under different
    ' CpTiers. The SQL comment inside the text ends only because a NewLine follows it. Removing
    ' that NewLine would comment out the GROUP BY.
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
                                  "  FROM (SELECT ede.V_EDI_HISTO.NumTiers," & Environment.NewLine &
                                  "               Max(ede.V_EDI_HISTO.DtHeEdition) AS DtDernierEnvoiBonCommande" & Environment.NewLine &
                                  "        FROM ede.V_EDI_HISTO" & Environment.NewLine &
                                  "        WHERE ede.V_EDI_HISTO.CdEdition <= 3 -- tranche des éditions de bon de commnande bovins" & Environment.NewLine &
                                  "        GROUP BY ede.V_EDI_HISTO.NumTiers" & Environment.NewLine &
                                  "       ) DernierBC" & Environment.NewLine &
                                  "  RIGHT JOIN stats.ETAT_STOCK_N98" & Environment.NewLine &
                                  "  ON DernierBC.NumTiers = stats.ETAT_STOCK_N98.Cheptel;")
    ' Selects the same rows as V_ETAT_STOCK_N98, except that TauxStockRestant is converted to
    ' float and returned under the name TxStockRestant. A change to one of these two views usually
    ' has to be repeated in the other.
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
                                  "  FROM (SELECT ede.V_EDI_HISTO.NumTiers," & Environment.NewLine &
                                  "               Max(ede.V_EDI_HISTO.DtHeEdition) AS DtDernierEnvoiBonCommande" & Environment.NewLine &
                                  "        FROM ede.V_EDI_HISTO" & Environment.NewLine &
                                  "        WHERE ede.V_EDI_HISTO.CdEdition <= 3 -- tranche des éditions de bon de commnande bovins" & Environment.NewLine &
                                  "        GROUP BY ede.V_EDI_HISTO.NumTiers" & Environment.NewLine &
                                  "       ) DernierBC" & Environment.NewLine &
                                  "  RIGHT JOIN stats.ETAT_STOCK_N98" & Environment.NewLine &
                                  "  ON DernierBC.NumTiers = stats.ETAT_STOCK_N98.Cheptel;")
    ' Lists every bovin of a festival with its section and category label. Both joins are LEFT
    ' OUTER, so a bovin with no matching section or category still appears, with nulls in those
    ' columns. The category comes from REF_DIVERS rows whose CodeRef is 'FEBOCA', so this view can
    ' only be created after the rename of RFEDDI. The primary key on CodeRef, ValRef means the
    ' join adds at most one row per bovin.
    EnqueueWithInfo("CREATE VIEW ede.V_FESTIVAL_BOVIN_DONNEES" & Environment.NewLine &
                                  "WITH SCHEMABINDING" & Environment.NewLine &
                                  "AS" & Environment.NewLine &
                                  "SELECT ede.FESTIVAL_BOVIN.IDBovin," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.CdFestival," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.CdSection," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.NumOrdre," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.CpBovin," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.Bovin," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.Categorie," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.Sexe," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.DtNaiss," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.Nom," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.RaceSujet," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.CpMere," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.NumMere," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.NomMere," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.RaceMere," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.CpPere," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.NumPere," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.NomPere," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.RacePere," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.CpChepDet," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.NumChepDet," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.NomChepDet," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.VilleChepDet," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.AgeMois," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.Adr1ChepDet," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.Adr2ChepDet," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.CPostChepDet," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactMereNumLact," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactMereDureeLact," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactMereLait305j," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactMereTB305j," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactMereTA305j," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactSujetNumLact," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactSujetDureeLact," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactSujetLait305j," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactSujetTB305j," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactSujetTA305j," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.LactSujetNumLactEnCours," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.PrimipareDateCtl," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.PrimipareAvecLait," & Environment.NewLine &
                                  "     ede.FESTIVAL_BOVIN.PrimipareMeilleurLait," & Environment.NewLine &
                                  "     ede.FESTIVAL_SECTION.NumOrdre AS SectionNumOrdre," & Environment.NewLine &
                                  "     ede.FESTIVAL_SECTION.Description AS SectionDescription," & Environment.NewLine &
                                  "     RefCategorie.LibRef AS LibCategorie" & Environment.NewLine &
                                  "FROM ede.FESTIVAL_BOVIN" & Environment.NewLine &
                                  "     LEFT OUTER JOIN ede.FESTIVAL_SECTION ON ede.FESTIVAL_BOVIN.CdSection =" & Environment.NewLine &
                                  "     ede.FESTIVAL_SECTION.IDSection" & Environment.NewLine &
                                  "     LEFT OUTER JOIN" & Environment.NewLine &
                                  "     (SELECT ValRef, LibRef FROM ref.REF_DIVERS WHERE (CodeRef = 'FEBOCA')) AS" & Environment.NewLine &
                                  "     RefCategorie ON ede.FESTIVAL_BOVIN.Categorie = RefCategorie.ValRef;")

    ' One procedure handles all three writes, chosen by @MODE. The three IF blocks are independent
    ' and not chained with ELSE, and a mode other than 'I', 'U' or 'D' changes nothing. On insert,
    ' the caller's @IdEditHisto is ignored and replaced with SCOPE_IDENTITY(), the identity value
    ' generated by the INSERT in this procedure. On update and delete, @IdEditHisto is read as the
    ' key. A delete fails while suivi rows still reference the row, because of the NO ACTION
    ' foreign key.
    EnqueueWithInfo("CREATE PROCEDURE ede.Action_EDI_HISTO" & Environment.NewLine &
                          "       @MODE char(1)," & Environment.NewLine &
                          "       @IdEditHisto int OUTPUT," & Environment.NewLine &
                          "       @CpTiers char(2)," & Environment.NewLine &
                          "       @NumTiers char(8)," & Environment.NewLine &
                          "       @CdEdition int," & Environment.NewLine &
                          "       @CdAnnee char(2)," & Environment.NewLine &
                          "       @TypeEdition tinyint," & Environment.NewLine &
                          "       @ExtLinkID int," & Environment.NewLine &
                          "       @ExtLinkType tinyint," & Environment.NewLine &
                          "       @CdOrganisme char(5)" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     IF (@MODE='I')" & Environment.NewLine &
                          "            BEGIN" & Environment.NewLine &
                          "            INSERT INTO ede.EDI_HISTO" & Environment.NewLine &
                          "                   (CpTiers," & Environment.NewLine &
                          "                    NumTiers," & Environment.NewLine &
                          "                    CdEdition," & Environment.NewLine &
                          "                    CdAnnee," & Environment.NewLine &
                          "                    TypeEdition," & Environment.NewLine &
                          "                    ExtLinkID," & Environment.NewLine &
                          "                    ExtLinkType," & Environment.NewLine &
                          "                    CdOrganisme)" & Environment.NewLine &
                          "            VALUES" & Environment.NewLine &
                          "                   (@CpTiers," & Environment.NewLine &
                          "                    @NumTiers," & Environment.NewLine &
                          "                    @CdEdition," & Environment.NewLine &
                          "                    @CdAnnee," & Environment.NewLine &
                          "                    @TypeEdition," & Environment.NewLine &
                          "                    @ExtLinkID," & Environment.NewLine &
                          "                    @ExtLinkType," & Environment.NewLine &
                          "                    @CdOrganisme);" & Environment.NewLine &
                          "            SET @IdEditHisto = SCOPE_IDENTITY();" & Environment.NewLine &
                          "            END" & Environment.NewLine &
                          Environment.NewLine &
                          "     IF (@MODE='U')" & Environment.NewLine &
                          "            UPDATE ede.EDI_HISTO" & Environment.NewLine &
                          "            SET CpTiers=@CpTiers," & Environment.NewLine &
                          "                NumTiers=@NumTiers," & Environment.NewLine &
                          "                CdEdition=@CdEdition," & Environment.NewLine &
                          "                CdAnnee=@CdAnnee," & Environment.NewLine &
                          "                TypeEdition=@TypeEdition," & Environment.NewLine &
                          "                ExtLinkID=@ExtLinkID," & Environment.NewLine &
                          "                ExtLinkType=@ExtLinkType," & Environment.NewLine &
                          "                CdOrganisme=@CdOrganisme" & Environment.NewLine &
                          "            WHERE IdEditHisto=@IdEditHisto;" & Environment.NewLine &
                          Environment.NewLine &
                          "     IF (@MODE='D')" & Environment.NewLine &
                          "            DELETE FROM ede.EDI_HISTO" & Environment.NewLine &
                          "            WHERE IdEditHisto = @IdEditHisto;" & Environment.NewLine &
                          Environment.NewLine &
                          "END")
    ' Returns the single history row with the given id, or nothing if the id does not exist.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_EDI_HISTO_Id" & Environment.NewLine &
                          "       @IdEditHisto int" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "  SELECT *" & Environment.NewLine &
                          "  FROM ede.EDI_HISTO" & Environment.NewLine &
                          "  WHERE IdEditHisto=@IdEditHisto" & Environment.NewLine &
                          "END")
    ' Has the same body as sp_getcol_EDI_HISTO_ExtLink below. Both return every history row for
    ' the link pair, served by EDI_HISTO_idx6. A row whose ExtLinkType is NULL never matches,
    ' because NULL is not equal to any parameter value.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_EDI_HISTO_ExtLink" & Environment.NewLine &
                          "       @ExtLinkID int," & Environment.NewLine &
                          "       @ExtLinkType tinyint" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "  SELECT *" & Environment.NewLine &
                          "  FROM ede.EDI_HISTO" & Environment.NewLine &
                          "  WHERE ((ExtLinkID=@ExtLinkID) AND (ExtLinkType=@ExtLinkType))" & Environment.NewLine &
                          "END")

    ' Both CpTiers and NumTiers must match. NumTiers is char(8), so a shorter value compares equal
    ' to its space-padded form under SQL Server's trailing-space rule.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_EDI_HISTO_Tiers" & Environment.NewLine &
                          "       @CpTiers char(2)," & Environment.NewLine &
                          "       @NumTiers char(8)" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     SELECT *" & Environment.NewLine &
                          "     FROM ede.EDI_HISTO" & Environment.NewLine &
                          "     WHERE ((CpTiers=@CpTiers) AND (NumTiers=@NumTiers))" & Environment.NewLine &
                          "END")
    ' Narrows the Tiers lookup to one CdOrganisme. The index leads with CpTiers, NumTiers, and the
    ' organisme test filters the rows it returns.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_EDI_HISTO_TiersOrganisme" & Environment.NewLine &
                          "       @CpTiers char(2)," & Environment.NewLine &
                          "       @NumTiers char(8)," & Environment.NewLine &
                          "       @CdOrganisme char(5)" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     SELECT *" & Environment.NewLine &
                          "     FROM ede.EDI_HISTO" & Environment.NewLine &
                          "     WHERE ((CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                          "END")
    ' Returns the same rows as sp_get_EDI_HISTO_ExtLink. The two differ only in name.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_EDI_HISTO_ExtLink" & Environment.NewLine &
                          "       @ExtLinkID int," & Environment.NewLine &
                          "       @ExtLinkType tinyint" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "  SELECT *" & Environment.NewLine &
                          "  FROM ede.EDI_HISTO" & Environment.NewLine &
                          "  WHERE ((ExtLinkID=@ExtLinkID) AND (ExtLinkType=@ExtLinkType))" & Environment.NewLine &
                          "END")

    ' Handles all writes on the suivi table. Rows are addressed by CdEditHisto plus Rang, the
    ' table's primary key. Insert fails when CdEditHisto has no parent history row, because of the
    ' foreign key, and fails on a duplicate (CdEditHisto, Rang) pair. Update assigns the two key
    ' columns to the same values it filters on, so in effect only the other four columns change.
    ' An unknown @MODE does nothing.
    EnqueueWithInfo("CREATE PROCEDURE ede.Action_EDI_HISTO_SUIVI" & Environment.NewLine &
                          "       @MODE char(1)," & Environment.NewLine &
                          "       @CdEditHisto int," & Environment.NewLine &
                          "       @Rang tinyint," & Environment.NewLine &
                          "       @DtHeEdition datetime," & Environment.NewLine &
                          "       @SuiviReponse bit," & Environment.NewLine &
                          "       @CdReponse char(2)," & Environment.NewLine &
                          "       @DtReponse datetime" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          Environment.NewLine &
                          "     IF (@MODE='I')" & Environment.NewLine &
                          "            BEGIN" & Environment.NewLine &
                          "            INSERT INTO ede.EDI_HISTO_SUIVI" & Environment.NewLine &
                          "                   (CdEditHisto," & Environment.NewLine &
                          "                    Rang," & Environment.NewLine &
                          "                    DtHeEdition," & Environment.NewLine &
                          "                    SuiviReponse," & Environment.NewLine &
                          "                    CdReponse," & Environment.NewLine &
                          "                    DtReponse)" & Environment.NewLine &
                          "            VALUES" & Environment.NewLine &
                          "                   (@CdEditHisto," & Environment.NewLine &
                          "                    @Rang," & Environment.NewLine &
                          "                    @DtHeEdition," & Environment.NewLine &
                          "                    @SuiviReponse," & Environment.NewLine &
                          "                    @CdReponse," & Environment.NewLine &
                          "                    @DtReponse);" & Environment.NewLine &
                          "            END" & Environment.NewLine &
                          Environment.NewLine &
                          "     IF (@MODE='U')" & Environment.NewLine &
                          "            UPDATE ede.EDI_HISTO_SUIVI" & Environment.NewLine &
                          "            SET CdEditHisto=@CdEditHisto," & Environment.NewLine &
                          "                Rang=@Rang," & Environment.NewLine &
                          "                DtHeEdition=@DtHeEdition," & Environment.NewLine &
                          "                SuiviReponse=@SuiviReponse," & Environment.NewLine &
                          "                CdReponse=@CdReponse," & Environment.NewLine &
                          "                DtReponse=@DtReponse" & Environment.NewLine &
                          "            WHERE ((CdEditHisto=@CdEditHisto) AND (Rang=@Rang));" & Environment.NewLine &
                          Environment.NewLine &
                          "     IF (@MODE='D')" & Environment.NewLine &
                          "            DELETE FROM ede.EDI_HISTO_SUIVI" & Environment.NewLine &
                          "            WHERE ((CdEditHisto=@CdEditHisto) AND (Rang=@Rang));" & Environment.NewLine &
                          Environment.NewLine &
                          "END")
    ' Returns at most one row, because the WHERE clause covers the whole primary key.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_EDI_HISTO_SUIVI" & Environment.NewLine &
                          "       @CdEditHisto int," & Environment.NewLine &
                          "       @Rang tinyint" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     SELECT *" & Environment.NewLine &
                          "     FROM ede.EDI_HISTO_SUIVI" & Environment.NewLine &
                          "     WHERE ((CdEditHisto=@CdEditHisto) AND (Rang=@Rang))" & Environment.NewLine &
                          "END")
    ' Returns every suivi row of one history row, ordered by Rang so the initial edition (Rang 0)
    ' comes before its reminders.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_EDI_HISTO_SUIVI" & Environment.NewLine &
                          "       @CdEditHisto int" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     SELECT *" & Environment.NewLine &
                          "     FROM ede.EDI_HISTO_SUIVI" & Environment.NewLine &
                          "     WHERE CdEditHisto=@CdEditHisto ORDER BY Rang ASC" & Environment.NewLine &
                          "END")
    ' Returns the highest Rang used for a history row. It returns NULL when the row has no suivi
    ' rows yet, so a caller adding 1 must handle that case.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_getmax_EDI_HISTO_SUIVI" & Environment.NewLine &
                          "       @CdEditHisto int" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     SELECT MAX(Rang)" & Environment.NewLine &
                          "     FROM ede.EDI_HISTO_SUIVI" & Environment.NewLine &
                          "     WHERE CdEditHisto=@CdEditHisto" & Environment.NewLine &
                          "END")

    ' Reads through the view, so it returns the computed labels too. It returns nothing when the
    ' history row exists but has no suivi row at that rang, since the view uses an inner join.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_get_V_EDI_HISTO" & Environment.NewLine &
                          "       @IdEditHisto int," & Environment.NewLine &
                          "       @Rang tinyint" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     SELECT *" & Environment.NewLine &
                          "     FROM ede.V_EDI_HISTO" & Environment.NewLine &
                          "     WHERE ((IdEditHisto=@IdEditHisto) AND (Rang=@Rang))" & Environment.NewLine &
                          "END")
    ' Like sp_getcol_EDI_HISTO_Tiers, but gives one row per suivi entry with labels instead of one
    ' row per history entry.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_V_EDI_HISTO_Tiers" & Environment.NewLine &
                          "       @CpTiers char(2)," & Environment.NewLine &
                          "       @NumTiers char(8)" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     SELECT *" & Environment.NewLine &
                          "     FROM ede.V_EDI_HISTO" & Environment.NewLine &
                          "     WHERE ((CpTiers=@CpTiers) AND (NumTiers=@NumTiers))" & Environment.NewLine &
                          "END")
    ' View-based counterpart of sp_getcol_EDI_HISTO_TiersOrganisme, again one row per suivi rang.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_V_EDI_HISTO_TiersOrganisme" & Environment.NewLine &
                          "       @CpTiers char(2)," & Environment.NewLine &
                          "       @NumTiers char(8)," & Environment.NewLine &
                          "       @CdOrganisme char(5)" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "     SELECT *" & Environment.NewLine &
                          "     FROM ede.V_EDI_HISTO" & Environment.NewLine &
                          "     WHERE ((CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                          "END")
    ' View-based counterpart of the ExtLink lookups. Each matching history row appears once per
    ' suivi rang.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_V_EDI_HISTO_ExtLink" & Environment.NewLine &
                          "       @ExtLinkID int," & Environment.NewLine &
                          "       @ExtLinkType tinyint" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "  SELECT *" & Environment.NewLine &
                          "  FROM ede.V_EDI_HISTO" & Environment.NewLine &
                          "  WHERE ((ExtLinkID=@ExtLinkID) AND (ExtLinkType=@ExtLinkType))" & Environment.NewLine &
                          "END")

    ' The caller supplies IdEdition on insert, so a duplicate id fails on the EDI_TYPEEDITION
    ' primary key. Update changes only Libelle, and an unknown @MODE does nothing.
    EnqueueWithInfo("CREATE PROCEDURE ref.Action_EDI_TYPEEDITION" & Environment.NewLine &
                          "       @MODE char(1)," & Environment.NewLine &
                          "       @IdEdition int," & Environment.NewLine &
                          "       @Libelle varchar(100)" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          Environment.NewLine &
                          "     IF (@MODE='I')" & Environment.NewLine &
                          "     BEGIN" & Environment.NewLine &
                          "            INSERT INTO ref.EDI_TYPEEDITION" & Environment.NewLine &
                          "                   (IdEdition," & Environment.NewLine &
                          "                    Libelle)" & Environment.NewLine &
                          "            VALUES" & Environment.NewLine &
                          "                   (@IdEdition," & Environment.NewLine &
                          "                    @Libelle);" & Environment.NewLine &
                          "     END" & Environment.NewLine &
                          Environment.NewLine &
                          "     IF (@MODE='U')" & Environment.NewLine &
                          "            UPDATE ref.EDI_TYPEEDITION" & Environment.NewLine &
                          "            SET Libelle=@Libelle" & Environment.NewLine &
                          "            WHERE IdEdition=@IdEdition;" & Environment.NewLine &
                          Environment.NewLine &
                          "     IF (@MODE='D')" & Environment.NewLine &
                          "            DELETE FROM ref.EDI_TYPEEDITION" & Environment.NewLine &
                          "            WHERE IdEdition = @IdEdition;" & Environment.NewLine &
                          Environment.NewLine &
                          "END")
    ' Looks up one reference value. With the primary key on CodeRef, ValRef, it returns at most
    ' one row.
    EnqueueWithInfo("CREATE PROCEDURE ref.sp_get_REF_DIVERS" & Environment.NewLine &
                          "       @CodeRef char(6)," & Environment.NewLine &
                          "       @ValRef varchar(4)" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "  SELECT *" & Environment.NewLine &
                          "  FROM ref.REF_DIVERS" & Environment.NewLine &
                          "  WHERE ((CodeRef=@CodeRef) AND (ValRef=@ValRef))" & Environment.NewLine &
                          "END")
    ' Returns all values of one reference code in their Ordre sequence.
    EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_REF_DIVERS" & Environment.NewLine &
                          "       @CodeRef char(6)" & Environment.NewLine &
                          "AS" & Environment.NewLine &
                          "BEGIN" & Environment.NewLine &
                          "  SELECT *" & Environment.NewLine &
                          "  FROM ref.REF_DIVERS" & Environment.NewLine &
                          "  WHERE CodeRef=@CodeRef ORDER BY Ordre ASC" & Environment.NewLine &
                          "END")

    ' Finds the edition lines still waiting for an answer. A row matches when it is tracked
    ' (SuiviReponse = 1), is for edition @idEdit and year @CdAnnee, has no CdReponse, and was
    ' printed strictly before @DtLimite. For example, with @DtLimite at 01/03 midnight, a line
    ' printed on 28/02 matches and one printed at 00:00 on 01/03 does not. Each unanswered rang is
    ' its own row, so one history entry can appear several times. Results are sorted by tiers.
    EnqueueWithInfo("CREATE PROCEDURE ede.sp_cherche_edit_non_reponse" & Environment.NewLine &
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
                        "  ORDER BY CpTiers ASC, NumTiers ASC;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
  End Sub

  ''' <summary>
  ''' Drops the procedures that work on the ordering, billing, organisation and FAC reference tables
  ''' removed in SuppressionTables. None of them is recreated, so any code still calling them has
  ''' nothing left to call after the update.
  ''' </summary>
  Private Sub SuppressionProcedures()
    ' Procedures are listed table by table, with the Action_ write procedure first and then its
    ' readers. A new table added to the move needs its own procedures added here.
    EnqueueDropProcedure("ede.Action_CDE_ARTICLE", False)
    EnqueueDropProcedure("ede.sp_get_CDE_ARTICLE", False)
    EnqueueDropProcedure("ede.sp_getcol_CDE_ARTICLE", False)
    EnqueueDropProcedure("ede.Action_CDE_COMMANDE", False)
    EnqueueDropProcedure("ede.sp_get_CDE_COMMANDE_Id", False)
    EnqueueDropProcedure("ede.sp_get_CDE_COMMANDE_Num", False)
    EnqueueDropProcedure("ede.sp_getcol_CDE_COMMANDE_AnneeTypeOrganisme", False)
    EnqueueDropProcedure("ede.sp_getcol_CDE_COMMANDE_Cheptel", False)
    EnqueueDropProcedure("ede.sp_getcol_CDE_COMMANDE_EnCoursForLotCde", False)
    EnqueueDropProcedure("ede.sp_getcol_CDE_COMMANDE_EnCoursForLotPaiements", False)
    EnqueueDropProcedure("ede.sp_getcol_CDE_COMMANDE_Lot", False)
    EnqueueDropProcedure("ede.sp_getcol_CDE_COMMANDE_LotPaiements", False)
    EnqueueDropProcedure("ede.sp_getmax_CDE_COMMANDE", False)
    EnqueueDropProcedure("ede.Action_CDE_LOTCDE", False)
    EnqueueDropProcedure("ede.sp_get_CDE_LOTCDE_AnneeOrga", False)
    EnqueueDropProcedure("ede.sp_get_CDE_LOTCDE_id", False)
    EnqueueDropProcedure("ede.sp_get_CDE_LOTCDE_num", False)
    EnqueueDropProcedure("ede.sp_getmax_CDE_LOTCDE", False)
    EnqueueDropProcedure("ede.Action_FAC_ADH_PREL_AUTO", False)
    EnqueueDropProcedure("ede.sp_get_FAC_ADH_PREL_AUTO_CheptelOrgaCatDt", False)
    EnqueueDropProcedure("ede.sp_get_FAC_ADH_PREL_AUTO_Id", False)
    EnqueueDropProcedure("ede.sp_getchevauchement_FAC_ADH_PREL_AUTO", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_ADH_PREL_AUTO", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_ADH_PREL_AUTO_Cheptel", False)
    EnqueueDropProcedure("ede.sp_getCount_FAC_ADH_PREL_AUTO_CheptelOrgaCatDt", False)
    EnqueueDropProcedure("ede.Action_FAC_ARTICLE", False)
    EnqueueDropProcedure("ede.sp_get_FAC_ARTICLE", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_ARTICLE", False)
    EnqueueDropProcedure("ede.Action_FAC_BORDEREAU", False)
    EnqueueDropProcedure("ede.sp_get_FAC_BORDEREAU", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_BORDEREAU", False)
    EnqueueDropProcedure("ede.sp_getmax_FAC_BORDEREAU", False)
    EnqueueDropProcedure("ede.Action_FAC_DEMFACT", False)
    EnqueueDropProcedure("ede.sp_get_FAC_DEMFACT", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_DEMFACT", False)
    EnqueueDropProcedure("ede.sp_getmax_FAC_DEMFACT", False)
    EnqueueDropProcedure("ede.Action_FAC_FACTURE", False)
    EnqueueDropProcedure("ede.sp_get_FAC_FACTURE_Cde", False)
    EnqueueDropProcedure("ede.sp_get_FAC_FACTURE_Id", False)
    EnqueueDropProcedure("ede.sp_get_FAC_FACTURE_NumAnneeOrganisme", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_AFacturerCompteAnnee", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_AnneePrest", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_Cheptel", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_CheptelAnneePrest", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_Cotisation_CheptelAnnee", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_CotisationForValidation", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_DemFact", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_LotPaiements", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_FACTURE_TitreEmis", False)
    EnqueueDropProcedure("ede.sp_getexists_FAC_FACTURE_NumTitre", False)
    EnqueueDropProcedure("ede.sp_getexists_FAC_FACTURE_OrdrePourLotPaiements", False)
    EnqueueDropProcedure("ede.sp_getmax_FAC_FACTURE", False)
    EnqueueDropProcedure("ede.Action_FAC_LOTPAIEMENTS", False)
    EnqueueDropProcedure("ede.sp_get_FAC_LOTPAIEMENTS", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_LOTPAIEMENTS", False)
    EnqueueDropProcedure("ede.sp_getmax_FAC_LOTPAIEMENTS", False)
    EnqueueDropProcedure("ede.Action_FAC_PAIEMENT", False)
    EnqueueDropProcedure("ede.sp_get_FAC_PAIEMENT", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_PAIEMENT_Bordereau", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_PAIEMENT_Facture", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_PAIEMENT_ValideForBordereau", False)
    EnqueueDropProcedure("ede.Action_FAC_VERSION_LISTE_COMPTA", False)
    EnqueueDropProcedure("ede.sp_get_FAC_VERSION_LISTE_COMPTA", False)
    EnqueueDropProcedure("ede.sp_getcol_FAC_VERSION_LISTE_COMPTA", False)
    EnqueueDropProcedure("ede.sp_getmax_FAC_VERSION_LISTE_COMPTA", False)
    EnqueueDropProcedure("ref.Action_FAC_CATEGORIE_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_get_FAC_CATEGORIE_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_CATEGORIE_ARTICLE_All", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_CATEGORIE_ARTICLE_Organisme", False)
    EnqueueDropProcedure("ref.sp_getexists_FAC_CATEGORIE_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_getused_FAC_CATEGORIE_ARTICLE", False)
    EnqueueDropProcedure("ref.Action_FAC_CATEGORIE_PRESTATIONS", False)
    EnqueueDropProcedure("ref.sp_get_FAC_CATEGORIE_PRESTATIONS", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_CATEGORIE_PRESTATIONS_All", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_CATEGORIE_PRESTATIONS_Organisme", False)
    EnqueueDropProcedure("ref.sp_getexists_FAC_CATEGORIE_PRESTATIONS", False)
    EnqueueDropProcedure("ref.sp_getused_FAC_CATEGORIE_PRESTATIONS", False)
    EnqueueDropProcedure("ref.Action_FAC_COMPTES", False)
    EnqueueDropProcedure("ref.sp_get_FAC_COMPTES_ActifNumOrganisme", False)
    EnqueueDropProcedure("ref.sp_get_FAC_COMPTES_id", False)
    EnqueueDropProcedure("ref.sp_getchevauchement_FAC_COMPTES", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_COMPTES_Actif", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_COMPTES_ActifOrganisme", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_COMPTES_All", False)
    EnqueueDropProcedure("ref.sp_getIncoherent_FAC_COMPTES", False)
    EnqueueDropProcedure("ref.sp_getUsed_FAC_COMPTES", False)
    EnqueueDropProcedure("ref.Action_FAC_PREL_AUTO_ECHEANCE", False)
    EnqueueDropProcedure("ref.sp_get_FAC_PREL_AUTO_ECHEANCE", False)
    EnqueueDropProcedure("ref.sp_get_FAC_PREL_AUTO_ECHEANCE_Next", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_PREL_AUTO_ECHEANCE_All", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_PREL_AUTO_ECHEANCE_Periode", False)
    EnqueueDropProcedure("ref.sp_getexists_FAC_PREL_AUTO_ECHEANCE", False)
    EnqueueDropProcedure("ref.Action_FAC_PRESTATIONS", False)
    EnqueueDropProcedure("ref.sp_get_FAC_PRESTATIONS_Code", False)
    EnqueueDropProcedure("ref.sp_get_FAC_PRESTATIONS_Id", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_PRESTATIONS_All", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_PRESTATIONS_Organisme", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_PRESTATIONS_OrganismeCategorie", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_PRESTATIONS_OrganismeCompte", False)
    EnqueueDropProcedure("ref.sp_getexists_FAC_PRESTATIONS", False)
    EnqueueDropProcedure("ref.sp_getUsed_FAC_PRESTATIONS", False)
    EnqueueDropProcedure("ref.Action_FAC_RATT_COMPTES", False)
    EnqueueDropProcedure("ref.sp_get_FAC_RATT_COMPTES", False)
    EnqueueDropProcedure("ref.sp_getchevauchement_FAC_RATT_COMPTES", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_RATT_COMPTES", False)
    EnqueueDropProcedure("ref.Action_FAC_REFERENCE_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_get_FAC_REFERENCE_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_REFERENCE_ARTICLE_All", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_REFERENCE_ARTICLE_Organisme", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_REFERENCE_ARTICLE_OrganismeCategorie", False)
    EnqueueDropProcedure("ref.sp_getexists_FAC_REFERENCE_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_getused_FAC_REFERENCE_ARTICLE", False)
    EnqueueDropProcedure("ref.Action_FAC_TARIF_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_get_FAC_TARIF_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_get_FAC_TARIF_ARTICLE_ActifCategorieReferenceOrganisme", False)
    EnqueueDropProcedure("ref.sp_getchevauchement_FAC_TARIF_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_TARIF_ARTICLE_Actif", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_TARIF_ARTICLE_ActifCategorie", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_TARIF_ARTICLE_ActifCategorieReference", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_TARIF_ARTICLE_ActifOrganisme", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_TARIF_ARTICLE_All", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_TARIF_ARTICLE_CategorieOrganisme", False)
    EnqueueDropProcedure("ref.sp_getcol_FAC_TARIF_ARTICLE_CategorieOrganismeReference", False)
    EnqueueDropProcedure("ref.sp_getIncoherentDtFact_FAC_TARIF_ARTICLE", False)
    EnqueueDropProcedure("ref.sp_getused_FAC_TARIF_ARTICLE", False)
    EnqueueDropProcedure("ref.Action_Organisme", False)
    EnqueueDropProcedure("ref.sp_get_Organisme", False)
    EnqueueDropProcedure("ref.sp_getcol_Organisme_All", False)
    EnqueueDropProcedure("ref.sp_getcol_Organisme_WithExterne", False)
    ' These last five are not tied to one table. They go with the rest because the tables they use
    ' are dropped.
    EnqueueDropProcedure("ede.sp_ElementsAFacturerParComptePourAnneeOrganismeType", False)
    EnqueueDropProcedure("ede.sp_liste_cotisation", False)
    EnqueueDropProcedure("ede.sp_cherche_edit_masse_recu", False)
    EnqueueDropProcedure("ede.sp_cherche_facture_a_relancer", False)
    EnqueueDropProcedure("ede.sp_cherche_edit_masse_cotisation", False)
  End Sub

  ''' <summary>
  ''' Removes the foreign keys that tie the tables about to be dropped to each other and to the
  ''' tables that stay. SQL Server would otherwise refuse to drop a referenced table. The
  ''' constraints are dropped by name, so each entry must match the name in the database.
  ''' </summary>
  Private Sub SuppressionCleEtrangeres()
    ' Names follow the table name plus _fk, _fk2 and so on. Every numbered key of a table is
    ' listed, because any one that remains would block the drop.
    EnqueueDropForeignKey("ede.CDE_ARTICLE", "CDE_ARTICLE_fk")
    EnqueueDropForeignKey("ede.CDE_ARTICLE", "CDE_ARTICLE_fk2")
    EnqueueDropForeignKey("ede.CDE_COMMANDE", "CDE_COMMANDE_fk")
    EnqueueDropForeignKey("ede.CDE_COMMANDE", "CDE_COMMANDE_fk2")
    EnqueueDropForeignKey("ede.CDE_COMMANDE", "CDE_COMMANDE_fk3")
    EnqueueDropForeignKey("ede.CDE_LOTCDE", "CDE_LOTCDE_fk")
    EnqueueDropForeignKey("ede.CDE_LOTCDE", "CDE_LOTCDE_fk2")
    EnqueueDropForeignKey("ede.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_fk")
    EnqueueDropForeignKey("ede.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_fk2")
    EnqueueDropForeignKey("ede.FAC_ARTICLE", "FAC_ARTICLE_fk")
    EnqueueDropForeignKey("ede.FAC_ARTICLE", "FAC_ARTICLE_fk2")
    EnqueueDropForeignKey("ede.FAC_BORDEREAU", "FAC_BORDEREAU_fk")
    EnqueueDropForeignKey("ede.FAC_BORDEREAU", "FAC_BORDEREAU_fk2")
    EnqueueDropForeignKey("ref.FAC_CATEGORIE_ARTICLE", "FAC_CATEGORIE_ARTICLE_fk")
    EnqueueDropForeignKey("ref.FAC_CATEGORIE_PRESTATIONS", "FAC_CATEGORIE_PRESTATIONS_fk")
    EnqueueDropForeignKey("ref.FAC_COMPTES", "FAC_COMPTES_fk")
    EnqueueDropForeignKey("ede.FAC_DEMFACT", "FAC_DEMFACT_fk")
    EnqueueDropForeignKey("ede.FAC_DEMFACT", "FAC_DEMFACT_fk2")
    EnqueueDropForeignKey("ede.FAC_FACTURE", "FAC_FACTURE_fk")
    EnqueueDropForeignKey("ede.FAC_FACTURE", "FAC_FACTURE_fk2")
    EnqueueDropForeignKey("ede.FAC_FACTURE", "FAC_FACTURE_fk3")
    EnqueueDropForeignKey("ede.FAC_FACTURE", "FAC_FACTURE_fk4")
    EnqueueDropForeignKey("ede.FAC_FACTURE", "FAC_FACTURE_fk5")
    EnqueueDropForeignKey("ede.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_fk")
    EnqueueDropForeignKey("ede.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_fk2")
    EnqueueDropForeignKey("ede.FAC_PAIEMENT", "FAC_PAIEMENT_fk")
    EnqueueDropForeignKey("ede.FAC_PAIEMENT", "FAC_PAIEMENT_fk2")
    EnqueueDropForeignKey("ref.FAC_PRESTATIONS", "FAC_PRESTATIONS_fk")
    EnqueueDropForeignKey("ref.FAC_PRESTATIONS", "FAC_PRESTATIONS_fk2")
    EnqueueDropForeignKey("ref.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_fk")
    EnqueueDropForeignKey("ref.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_fk2")
    EnqueueDropForeignKey("ref.FAC_REFERENCE_ARTICLE", "FAC_REFERENCE_ARTICLE_fk")
    EnqueueDropForeignKey("ref.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_fk")

    ' CHEP_COMPLEMENTS, CHEP_TYPE_COMPLEMENT and MAT_AGENT are not dropped in SuppressionTables.
    ' Only these constraints of theirs are removed, and the tables keep their rows.
    EnqueueDropForeignKey("ede.CHEP_COMPLEMENTS", "CHEP_COMPLEMENTS_fk")
    EnqueueDropForeignKey("ref.CHEP_TYPE_COMPLEMENT", "CHEP_TYPE_COMPLEMENT_fk")
    EnqueueDropForeignKey("ede.MAT_AGENT", "MAT_AGENT_fk")
  End Sub

  ''' <summary>
  ''' Drops the billing views in the gds and ede schemas. None of them is recreated, so nothing
  ''' selecting from them works after the update.
  ''' </summary>
  Private Sub SuppressionVues()
    ' The gds views come first. Within each schema, a view that another bound view selects from
    ' has to go after the view that depends on it.
    EnqueueDropView("gds.V_FAC_ARTICLE", True)
    EnqueueDropView("gds.V_FAC_BORDEREAU", True)
    EnqueueDropView("gds.V_FAC_FACTURE", True)
    EnqueueDropView("gds.V_FAC_FACTURE_ACTIVES", True)
    EnqueueDropView("gds.V_FAC_TARIF", True)
    EnqueueDropView("gds.V_FAC_REPARTITION_ARTICLES", True)

    ' These ede views sit over the FAC tables dropped in SuppressionTables, and a schema-bound
    ' view would block that drop.
    EnqueueDropView("ede.V_FAC_BORDEREAU", True)
    EnqueueDropView("ede.V_FAC_A_FACTURER", True)
    EnqueueDropView("ede.V_FAC_FACTURE", True)
    EnqueueDropView("ede.V_FAC_FACTURE_BILAN", True)
    EnqueueDropView("ede.V_FAC_ARTICLE_TOTAL", True)
    EnqueueDropView("ede.V_FAC_PAIEMENT_TOTAL", True)
    EnqueueDropView("ede.V_FAC_ARTICLE", True)
  End Sub

  ''' <summary>
  ''' Drops every table copied to INTER_SERVICES except EDI_HISTO, EDI_HISTO_SUIVI, EDI_TYPEEDITION
  ''' and RFEDDI, which stay and were reshaped above. It runs last, so by now the procedures, views
  ''' and foreign keys that referred to these tables have already been dropped.
  ''' </summary>
  Private Sub SuppressionTables()
    ' The CDE_ tables open the list. Their foreign keys, including those between them, are already
    ' gone, so the order within this list does not have to follow references.
    EnqueueDropTable("ede.CDE_ARTICLE", False)
    EnqueueDropTable("ede.CDE_COMMANDE", False)
    EnqueueDropTable("ede.CDE_LOTCDE", False)
    EnqueueDropTable("ede.FAC_ADH_PREL_AUTO", False)
    EnqueueDropTable("ede.FAC_ARTICLE", False)
    EnqueueDropTable("ede.FAC_BORDEREAU", False)
    EnqueueDropTable("ede.FAC_DEMFACT", False)
    EnqueueDropTable("ede.FAC_FACTURE", False)
    EnqueueDropTable("ede.FAC_LOTPAIEMENTS", False)
    EnqueueDropTable("ede.FAC_PAIEMENT", False)
    EnqueueDropTable("ede.FAC_VERSION_LISTE_COMPTA", False)
    EnqueueDropTable("ref.FAC_CATEGORIE_ARTICLE", False)
    EnqueueDropTable("ref.FAC_CATEGORIE_PRESTATIONS", False)
    EnqueueDropTable("ref.FAC_COMPTES", False)
    EnqueueDropTable("ref.FAC_PREL_AUTO_ECHEANCE", False)
    EnqueueDropTable("ref.FAC_PRESTATIONS", False)
    EnqueueDropTable("ref.FAC_RATT_COMPTES", False)
    EnqueueDropTable("ref.FAC_REFERENCE_ARTICLE", False)
    EnqueueDropTable("ref.FAC_TARIF_ARTICLE", False)
    ' ORGANISME goes last. It is the only organisation table here and was copied to INTER_SERVICES
    ' as REF_ORGANISME.
    EnqueueDropTable("ref.ORGANISME", False)
  End Sub

End Class
End Namespace
