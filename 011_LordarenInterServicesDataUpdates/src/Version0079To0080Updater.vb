Imports GallaTor.Data.SqlServer
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Upgrade step from schema version 79 to 80. FillSqlCommands queues the statements, and the
    ''' order of the calls there is the order the steps depend on.
    ''' </summary>
    Friend NotInheritable Class Version0079To0080Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The class keeps no fields of its own. All it adds to BaseSqlServerUpdater are these
        ''' constructor arguments and the statements that FillSqlCommands queues. The base receives
        ''' a worker from InterServicesDataWorker.NewInstance(), a new InterServicesDataChecker and
        ''' the two version numbers, and nothing in this class reads any of them again. How
        ''' statements are run, checked or versioned is therefore decided by the base class and
        ''' those two objects, not here.
        ''' </summary>
        Public Sub New()
            ' The literals 79 and 80 are the only place in code where the version pair appears.
            ' The class name and its summary repeat it as text, so changing one means changing the
            ' others by hand. The order follows the summary: the version the upgrade starts from,
            ' then the one it reaches.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 79, 80)
        End Sub

        ''' <summary>
        ''' Each step relies on the earlier ones. The register is created and filled first. The
        ''' schema-bound views go before the tables they read lose columns. Create_Other_SProc comes
        ''' last because its procedures read V_TIERS_DernierePeriode, the new NumeroTiers columns
        ''' and the rebuilt V_FAC_EDI_HISTO.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Comes before every other step because later steps read dbo.TIERS, its indexes and
            ' its three schema-bound views. The reload fills the table. The search procedures
            ' created at the end join V_TIERS_DernierePeriode and dbo.TIERS on the TypeTiers and
            ' NumeroTiers values that the Maj_ steps write into the invoice and print-history
            ' tables. Every statement in this step creates an object, so a database that already
            ' holds a TIERS table or any of these view or procedure names makes the first such
            ' CREATE fail.
            Create_TIERS()
            ' Follows Create_TIERS because the procedure body names dbo.TIERS and the EXEC queued
            ' right after it inserts into that table. The procedure starts with TRUNCATE TABLE.
            ' Every later call, during this upgrade or afterwards, discards the current TIERS
            ' content and rebuilds it from the EDE and octave sources, so rows written to TIERS by
            ' any other means do not survive a reload.
            Create_Sp_Reload_Tiers()

            ' The mandate table is the first of the five tables moved to NumeroTiers. None of the
            ' views dropped or created in this upgrade reads FAC_ADH_PREL_AUTO, so its NumTiers
            ' and CpTiers columns can go without dropping a view first. Each procedure altered in
            ' that step filters or writes mandates by TypeTiers and the new NumeroTiers. A caller
            ' that still passes a type 4 key with the old number finds nothing once the step has
            ' run.
            Maj_FAC_ADH_PREL_AUTO()
            ' Orders are moved before the three views are dropped because none of those views
            ' selects from FAC_CDE_COMMANDE. sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde, altered
            ' in that step, also reads FAC_FACTURE and FAC_PRESTATIONS. It only uses
            ' CdDemandeFact, CdLotPaiements, CdCommande, CdPrestation, IdPrestation and
            ' CdCategorie there, and no step of this upgrade drops any of those. It therefore
            ' stays valid whatever Maj_FAC_FACTURE and Suppr_FAC_INTERLOCUTEUR do later.
            Maj_FAC_CDE_COMMANDE()
            ' These three schema-bound views must be dropped before any column they read can go,
            ' because SQL Server refuses to drop a column or a view that a schema-bound view still
            ' references. V_FAC_FACTURE_COTISATION reads both V_FAC_FACTURE and
            ' FAC_COMPL_COTISATION, so it is dropped first and before Maj_FAC_COMPL_COTISATION
            ' runs. V_FAC_A_FACTURER and V_FAC_FACTURE read FAC_FACTURE. Maj_FAC_FACTURE recreates
            ' all three in the reverse order, with V_FAC_FACTURE first.
            EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", False)
            ' The views are dropped and created again rather than altered in place. Their new
            ' bodies select NumeroTiers and the address columns from Destinataire1 to Pays, which
            ' only exist once Maj_FAC_FACTURE has added them. V_FAC_A_FACTURER is schema-bound on
            ' FAC_PRESTATIONS as well as FAC_FACTURE, so while it is absent it blocks no change to
            ' either table.
            EnqueueDropView("dbo.V_FAC_A_FACTURER", False)
            ' Between this drop and its recreation in Maj_FAC_FACTURE, V_FAC_FACTURE does not
            ' exist. A procedure that reads it, such as
            ' sp_getcol_FAC_FACTURE_Cotisation_TiersAnnee, fails if it is called in that window.
            ' The queue has to reach the recreation before those procedures work again.
            EnqueueDropView("dbo.V_FAC_FACTURE", False)
            ' Runs after V_FAC_FACTURE_COTISATION is gone, because that view is schema-bound on
            ' FAC_COMPL_COTISATION and would block the column drops.
            ' sp_getcol_FAC_COMPL_COTISATION, altered inside that step, reads the view while it is
            ' missing. SQL Server accepts a procedure that names a missing object and resolves the
            ' name only when the procedure runs, so the ALTER succeeds even though the view comes
            ' back only in Maj_FAC_FACTURE.
            Maj_FAC_COMPL_COTISATION()
            ' All three views are recreated inside this step, after FAC_FACTURE has its NOT NULL
            ' NumeroTiers and its new address columns. Their bodies select those columns, so they
            ' cannot be created any earlier. V_FAC_FACTURE_COTISATION also groups
            ' FAC_COMPL_COTISATION_VOLAILLES by CdComplCotisation, so that table must exist when
            ' the step runs.
            Maj_FAC_FACTURE()
            ' Runs after Maj_FAC_FACTURE has recreated V_FAC_A_FACTURER and V_FAC_FACTURE. Both
            ' views are schema-bound on FAC_PRESTATIONS, and V_FAC_FACTURE is also bound on
            ' REF_ORGANISME. Schema binding only protects the columns a view names, and neither
            ' view names an interlocuteur column, so SQL Server still allows those columns to be
            ' dropped here.
            Suppr_FAC_INTERLOCUTEUR()

            ' Print history is moved after the invoice work but does not depend on it.
            ' V_FAC_EDI_HISTO, the only view over FAC_EDI_HISTO in this upgrade, is dropped and
            ' recreated inside that step. Its position matters only relative to
            ' Create_Other_SProc, whose procedures read FAC_EDI_HISTO.NumeroTiers and
            ' V_FAC_EDI_HISTO.
            Maj_FAC_EDI_HISTO()

            ' Comes last. Like Create_TIERS, it uses CREATE PROCEDURE for its first four
            ' procedures, so those names must not exist yet. sp_get_FAC_TYPE_COTISATION_Id is
            ' altered instead, so it must already exist before the upgrade.
            Create_Other_SProc()

        End Sub

        ''' <summary>
        ''' The register holds one row per activity period of a tiers, keyed by TypeTiers and
        ''' NumeroTiers. The procedures and views named "Dernier" or "DernierePeriode" pick the
        ''' period with the latest DtDebActivite, and the DtRech procedures pick the periods open on
        ''' a date.
        ''' </summary>
        Private Sub Create_TIERS()

            ' TIERS has no primary key and no unique constraint, so nothing at table level
            ' prevents two rows from sharing a key and a start date. The column order declared
            ' here is part of the contract. sp_Reload_TIERS inserts the cheptel rows with INSERT
            ' INTO dbo.TIERS SELECT and no column list, so its SELECT must give these 24 columns
            ' in exactly this order. Nine columns are NOT NULL, so a source row lacking a name,
            ' postal code, commune or start date makes the whole insert fail.
            EnqueueWithInfo("CREATE TABLE [dbo].[TIERS] (" & Environment.NewLine &
"  [TypeTiers] int NOT NULL," & Environment.NewLine &
"  [NumeroTiers] varchar(16) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [ExternalTableId] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [Denomination] varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [DenominationCourte] varchar(38) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [Destinataire1] varchar(38) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [Destinataire2] varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [ComplAdresse] varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [AdresseVoie] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [DistribSpeciale] varchar(38) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CPostal] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [Commune] varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [Pays] varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [Tel1] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [Tel2] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [Fax] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [Mail] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [NumDetenteur] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [CodeOctave] varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [Siren] varchar(9) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [Numagrin] varchar(9) COLLATE French_CI_AS NULL," & Environment.NewLine &
"  [DtDebActivite] datetime NOT NULL," & Environment.NewLine &
"  [DtFinActivite] datetime NULL," & Environment.NewLine &
"  [CategorieCheptelBovin] varchar(4) COLLATE French_CI_AS NULL" & Environment.NewLine &
")" & Environment.NewLine &
"ON [PRIMARY]")
            ' Not unique: several periods of one tiers share this key and differ by DtDebActivite.
            EnqueueCreateClusteredIndex("dbo.TIERS", "TIERS_idx1", "TypeTiers, NumeroTiers", "PRIMARY")
            ' Each nonclustered index covers one lookup column. TypeTiers, NumeroTiers is already
            ' the clustered key, so the many procedures filtering on that pair need no extra
            ' index. For cheptel rows, ExternalTableId comes from octave EntId through the
            ' reload's LEFT JOIN, and it stays NULL when the detenteur has no ENTERPRISE row.
            EnqueueCreateIndex("dbo.TIERS", "TIERS_idx2", "ExternalTableId", "PRIMARY")
            ' Backs sp_getcol_TIERS_NumDet, sp_getcol_TIERS_NumDet_DtRech and
            ' sp_get_TIERS_NumeroTiers_Detenteur_DernierLien. The reload turns values made only of
            ' spaces into NULL. SQL Server ignores trailing spaces when comparing varchar values,
            ' so after a reload a search with an empty NumDetenteur finds no row.
            EnqueueCreateIndex("dbo.TIERS", "TIERS_idx3", "NumDetenteur", "PRIMARY")
            ' Backs sp_get_TIERS_CodeOctave_Dernier and sp_getcol_TIERS_CodeOctave. The reload
            ' also relies on CodeOctave when it chooses which octave enterprises to add: a view
            ' row whose NumeroTiers already equals a CodeOctave in TIERS is skipped.
            EnqueueCreateIndex("dbo.TIERS", "TIERS_idx4", "CodeOctave", "PRIMARY")
            ' For cheptels, Siren is copied from the DETENTEUR row; for the other rows, it comes
            ' from the octave view. Blank values are then turned into NULL. No procedure created
            ' or altered in this upgrade filters on Siren.
            EnqueueCreateIndex("dbo.TIERS", "TIERS_idx5", "Siren", "PRIMARY")
            ' Cheptel rows always get NULL here, because the reload writes NULL AS Numagrin for
            ' them. Only rows taken from octave.V_ENTERPRISE_As_Tiers can carry a value, and blank
            ' ones become NULL at the end of the reload.
            EnqueueCreateIndex("dbo.TIERS", "TIERS_idx6", "Numagrin", "PRIMARY")
            ' The Dernier procedures sort on this column in descending order,
            ' V_TIERS_DernierePeriode compares it with the MAX for each key, and the DtRech
            ' procedures compare it with the search date. The column is NOT NULL. The reload meets
            ' that for octave rows by giving a fixed default start to any row whose DtDebActivite
            ' is NULL, while cheptel rows take TDDebut unchanged.
            EnqueueCreateIndex("dbo.TIERS", "TIERS_idx7", "DtDebActivite", "PRIMARY")
            ' The category filters of sp_cherche_edit_masse_cotisation,
            ' sp_cherche_tiers_avec_impaye and sp_cherche_facture_a_relancer test this column, and
            ' each treats NULL like 'HCP'. The reload fills it from the cheptel's CHS row, and
            ' blank values end up NULL. A cheptel with no CHS row is never loaded, because that
            ' join is an INNER JOIN.
            EnqueueCreateIndex("dbo.TIERS", "TIERS_idx8", "CategorieCheptelBovin", "PRIMARY")

            ' TOP(1) with DtDebActivite DESC returns the latest period. When two periods share the
            ' latest start date, which one comes back is not defined. No match gives an empty
            ' result, not a NULL row.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_TIERS_NumeroTiers_Dernier" & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @TypeTiers int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT TOP(1) * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE ((NumeroTiers=@NumeroTiers) AND (TypeTiers=@TypeTiers))" & Environment.NewLine &
"     ORDER BY DtDebActivite DESC;" & Environment.NewLine &
"END")

            ' Unlike sp_get_TIERS_NumeroTiers_Dernier, this search does not restrict TypeTiers.
            ' The reload gives every cheptel of one detenteur that detenteur's EntCodeId as
            ' CodeOctave, through its LEFT JOIN on the detenteur number. For a detenteur with two
            ' cheptels, this therefore returns whichever of their periods started last. A NULL
            ' @CodeOctave matches no row under the default ANSI_NULLS setting.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_TIERS_CodeOctave_Dernier" & Environment.NewLine &
"       @CodeOctave varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT TOP(1) * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE CodeOctave=@CodeOctave" & Environment.NewLine &
"     ORDER BY DtDebActivite DESC;" & Environment.NewLine &
"END")

            ' Returns every period that carries this code, open or closed, across all tiers and
            ' types, in no set order. Because the reload gives all cheptels of one detenteur the
            ' same octave code, the result can hold several cheptels of that detenteur, each with
            ' its full history.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_TIERS_CodeOctave" & Environment.NewLine &
"       @CodeOctave varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE CodeOctave=@CodeOctave;" & Environment.NewLine &
"END")

            ' Returns every period of every tiers linked to the detenteur, open or closed,
            ' unsorted. The reload inserts one cheptel row for each PCO row of that detenteur that
            ' also finds a CHS row, so one detenteur can return several cheptels, each with its
            ' own periods.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_TIERS_NumDet" & Environment.NewLine &
"       @NumDetenteur varchar(12)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE NumDetenteur=@NumDetenteur;" & Environment.NewLine &
"END")

            ' A period is open on @DtRech when DtDebActivite <= @DtRech and DtFinActivite is
            ' either NULL or after @DtRech; the end date itself is excluded. A period ending on
            ' day D matches D minus one day but not D. Every open period of the detenteur is
            ' returned, so overlapping periods give several rows.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_TIERS_NumDet_DtRech" & Environment.NewLine &
"       @NumDetenteur varchar(12)," & Environment.NewLine &
"       @DtRech datetime" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE ((NumDetenteur=@NumDetenteur)" & Environment.NewLine &
"        AND (((DtDebActivite<=@DtRech) AND (DtFinActivite IS NULL))" & Environment.NewLine &
"          OR ((DtDebActivite<=@DtRech) AND (DtFinActivite>@DtRech)))" & Environment.NewLine &
"           );" & Environment.NewLine &
"END")

            ' Returns the full period history of one tiers key, unsorted.
            ' sp_get_TIERS_NumeroTiers_Dernier gives only the latest period, and
            ' sp_get_TIERS_NumeroTiers_DtRech gives the periods open on a date. Both parameters
            ' are matched exactly; there is no pattern matching here.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_TIERS_NumTiers" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers));" & Environment.NewLine &
"END")

            ' LIKE uses whatever wildcards the caller passes; a value with none gives an exact
            ' match. French_CI_AS makes the match ignore case but not accents.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_TIERS_DenominationCommune" & Environment.NewLine &
"       @Denomination varchar(100)," & Environment.NewLine &
"       @Commune varchar(100)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     SELECT * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE ((Denomination LIKE @Denomination) AND (Commune LIKE @Commune));" & Environment.NewLine & Environment.NewLine &
"END")

            ' The latest period of the tiers among those linked to this detenteur. The same tie
            ' rule as sp_get_TIERS_NumeroTiers_Dernier applies.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_TIERS_NumeroTiers_Detenteur_DernierLien" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @NumDetenteur varchar(12)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     SELECT TOP(1) * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (NumDetenteur=@NumDetenteur))" & Environment.NewLine &
"     ORDER BY DtDebActivite DESC;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Same open-period rule as sp_getcol_TIERS_NumDet_DtRech, applied to one tiers key. It
            ' returns every matching row, not only the latest.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_TIERS_NumeroTiers_DtRech" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @DtRech datetime" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT * FROM dbo.TIERS" & Environment.NewLine &
"     WHERE (((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers))" & Environment.NewLine &
"        AND (((DtDebActivite<=@DtRech) AND (DtFinActivite IS NULL))" & Environment.NewLine &
"          OR ((DtDebActivite<=@DtRech) AND (DtFinActivite>@DtRech)))" & Environment.NewLine &
"           );" & Environment.NewLine &
"END")

            ' This view keeps the latest period of each (TypeTiers, NumeroTiers): each row is
            ' joined back to the MAX(DtDebActivite) of its key. Two periods with the same latest
            ' start date both come through, so any join against this view repeats the joined row
            ' for that key. SCHEMABINDING blocks dropping or altering the TIERS columns it reads
            ' until the view is dropped. V_TIERS_Cheptel_DernierDetenteur and
            ' V_TIERS_OCTAVE_DernierePeriode depend on it in the same way.
            EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_DernierePeriode" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT t.TypeTiers," & Environment.NewLine &
"         t.NumeroTiers," & Environment.NewLine &
"         t.ExternalTableId," & Environment.NewLine &
"         t.Denomination," & Environment.NewLine &
"         t.DenominationCourte," & Environment.NewLine &
"         t.Destinataire1," & Environment.NewLine &
"         t.Destinataire2," & Environment.NewLine &
"         t.ComplAdresse," & Environment.NewLine &
"         t.AdresseVoie," & Environment.NewLine &
"         t.DistribSpeciale," & Environment.NewLine &
"         t.CPostal," & Environment.NewLine &
"         t.Commune," & Environment.NewLine &
"         t.Pays," & Environment.NewLine &
"         t.Tel1," & Environment.NewLine &
"         t.Tel2," & Environment.NewLine &
"         t.Fax," & Environment.NewLine &
"         t.Mail," & Environment.NewLine &
"         t.NumDetenteur," & Environment.NewLine &
"         t.CodeOctave," & Environment.NewLine &
"         t.Siren," & Environment.NewLine &
"         t.Numagrin," & Environment.NewLine &
"         t.DtDebActivite," & Environment.NewLine &
"         t.DtFinActivite," & Environment.NewLine &
"         t.CategorieCheptelBovin" & Environment.NewLine &
"  FROM ((SELECT NumeroTiers," & Environment.NewLine &
"                TypeTiers," & Environment.NewLine &
"                Max(DtDebActivite) AS MaxDeDtDebActivite" & Environment.NewLine &
"         FROM dbo.TIERS" & Environment.NewLine &
"         GROUP BY NumeroTiers, TypeTiers" & Environment.NewLine &
"        ) AS MaxTiers" & Environment.NewLine &
"  INNER JOIN dbo.TIERS t" & Environment.NewLine &
"  ON (t.NumeroTiers = MaxTiers.NumeroTiers) AND (t.TypeTiers = MaxTiers.TypeTiers) AND (t.DtDebActivite = MaxTiers.MaxDeDtDebActivite));")

            ' Cheptels are the TypeTiers 1 rows. NumeroTiers is exposed as NumCheptel, and
            ' PaysCheptel is always 'FR'. The ORDER BY only serves TOP(100) PERCENT; rows read
            ' from the view come back in no guaranteed order, so callers sort for themselves.
            EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_Cheptel_DernierDetenteur" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT TOP(100) PERCENT" & Environment.NewLine &
"         t.TypeTiers," & Environment.NewLine &
"         'FR' AS PaysCheptel," & Environment.NewLine &
"         t.NumeroTiers AS NumCheptel," & Environment.NewLine &
"         t.ExternalTableId," & Environment.NewLine &
"         t.Denomination," & Environment.NewLine &
"         t.DenominationCourte," & Environment.NewLine &
"         t.Destinataire1," & Environment.NewLine &
"         t.Destinataire2," & Environment.NewLine &
"         t.ComplAdresse," & Environment.NewLine &
"         t.AdresseVoie," & Environment.NewLine &
"         t.DistribSpeciale," & Environment.NewLine &
"         t.CPostal," & Environment.NewLine &
"         t.Commune," & Environment.NewLine &
"         t.Pays," & Environment.NewLine &
"         t.Tel1," & Environment.NewLine &
"         t.Tel2," & Environment.NewLine &
"         t.Fax," & Environment.NewLine &
"         t.Mail," & Environment.NewLine &
"         t.NumDetenteur," & Environment.NewLine &
"         t.CodeOctave," & Environment.NewLine &
"         t.Siren," & Environment.NewLine &
"         t.Numagrin," & Environment.NewLine &
"         t.DtDebActivite," & Environment.NewLine &
"         t.DtFinActivite," & Environment.NewLine &
"         t.CategorieCheptelBovin" & Environment.NewLine &
"  FROM dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
"  WHERE t.TypeTiers=1" & Environment.NewLine &
"  ORDER BY NumeroTiers ASC")

            ' Keeps the latest periods that carry a CodeOctave, of any TypeTiers. As with the
            ' cheptel view, the ORDER BY does not fix the order in which callers receive the rows.
            EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_OCTAVE_DernierePeriode" & Environment.NewLine &
"WITH SCHEMABINDING AS" & Environment.NewLine &
"  SELECT TOP(100) PERCENT" & Environment.NewLine &
"         t.TypeTiers," & Environment.NewLine &
"         t.NumeroTiers," & Environment.NewLine &
"         t.ExternalTableId," & Environment.NewLine &
"         t.Denomination," & Environment.NewLine &
"         t.DenominationCourte," & Environment.NewLine &
"         t.Destinataire1," & Environment.NewLine &
"         t.Destinataire2," & Environment.NewLine &
"         t.ComplAdresse," & Environment.NewLine &
"         t.AdresseVoie," & Environment.NewLine &
"         t.DistribSpeciale," & Environment.NewLine &
"         t.CPostal," & Environment.NewLine &
"         t.Commune," & Environment.NewLine &
"         t.Pays," & Environment.NewLine &
"         t.Tel1," & Environment.NewLine &
"         t.Tel2," & Environment.NewLine &
"         t.Fax," & Environment.NewLine &
"         t.Mail," & Environment.NewLine &
"         t.NumDetenteur," & Environment.NewLine &
"         t.CodeOctave," & Environment.NewLine &
"         t.Siren," & Environment.NewLine &
"         t.Numagrin," & Environment.NewLine &
"         t.DtDebActivite," & Environment.NewLine &
"         t.DtFinActivite," & Environment.NewLine &
"         t.CategorieCheptelBovin" & Environment.NewLine &
"  FROM dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
"  WHERE t.CodeOctave IS NOT NULL" & Environment.NewLine &
"  ORDER BY TypeTiers ASC, NumeroTiers ASC")

        End Sub

        ''' <summary>
        ''' Queues the CREATE of the reload procedure and then one EXEC of it. Inside the procedure,
        ''' the stages depend on their order: empty TIERS, insert the cheptels, add the octave
        ''' enterprises whose code is not yet present, then turn blank text into NULL. The cleanup
        ''' comes after both inserts so that it covers rows from either source. The octave rows pass
        ''' through #tmp_EntrepToInsert, built by SELECT ent.* INTO, so that table takes whatever
        ''' columns the view exposes. The later INSERT names its 24 columns, so extra view columns
        ''' are ignored, but each named column must exist.
        ''' </summary>
        Private Sub Create_Sp_Reload_Tiers()

            ' The cheptel insert builds Denomination, DenominationCourte and Destinataire1 from
            ' one expression: Civil trimmed, a space, then Nom, with the whole left-trimmed. Civil
            ' 'M' with Nom 'X' gives 'M X'. Civil NULL gives ' X', which LTRIM turns into 'X'. Nom
            ' has no ISNULL around it, so under the default CONCAT_NULL_YIELDS_NULL a NULL Nom
            ' makes the expression NULL, and the insert fails because these columns are NOT NULL.
            ' In the octave stage, ti.TypeTiers IS NULL can only come from the RIGHT JOIN, since
            ' TypeTiers is NOT NULL in TIERS.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_Reload_TIERS" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     /* Desactivation du comptage */" & Environment.NewLine &
"     SET NOCOUNT ON;" & Environment.NewLine & Environment.NewLine &
"     /* Effacement complet de la table dbo.TIERS */" & Environment.NewLine &
"     TRUNCATE TABLE dbo.TIERS;" & Environment.NewLine & Environment.NewLine &
"     /* Remplissage de la table avec les Cheptels issus de la base EDE */" & Environment.NewLine &
"     INSERT INTO dbo.TIERS" & Environment.NewLine &
"     SELECT 1 AS TypeTiers," & Environment.NewLine &
"     " & vbTab & vbTab & "DetEde.Cheptel AS NumeroTiers," & Environment.NewLine &
"            OctaveEnt.EntId AS ExternalTableId," & Environment.NewLine &
"            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS Denomination," & Environment.NewLine &
"            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS DenominationCourte," & Environment.NewLine &
"            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS Destinataire1," & Environment.NewLine &
"            NULL AS Destinataire2," & Environment.NewLine &
"            NULL AS ComplAdresse," & Environment.NewLine &
"            DetEde.Adresse AS AdresseVoie," & Environment.NewLine &
"            DetEde.Adresse2 AS DistribSpeciale," & Environment.NewLine &
"            DetEde.CPostal AS CPostal," & Environment.NewLine &
"            DetEde.Commune AS Commune," & Environment.NewLine &
"            'FRANCE' AS Pays," & Environment.NewLine &
"            DetEde.Tel1 AS Tel1," & Environment.NewLine &
"            DetEde.Tel2 AS Tel2," & Environment.NewLine &
"            DetEde.Fax AS Fax," & Environment.NewLine &
"            Det.Courriel AS Mail," & Environment.NewLine &
"            Det.NumDetenteur AS NumDetenteur," & Environment.NewLine &
"            OctaveEnt.EntCodeId AS CodeOctave," & Environment.NewLine &
"            Det.Siren AS Siren," & Environment.NewLine &
"            NULL AS Numagrin," & Environment.NewLine &
"            DetEde.TDDebut AS DtDebActivite," & Environment.NewLine &
"            DetEde.TDFin AS DtFinActivite," & Environment.NewLine &
"            InfoCheptelEde.Categorie AS CategorieCheptelBovin" & Environment.NewLine &
"     FROM EDE.belterex.PCO DetEde" & Environment.NewLine &
"     INNER JOIN EDE.belterex.DETENTEUR Det ON DetEde.Detenteur = det.NumDetenteur" & Environment.NewLine &
"     INNER JOIN EDE.belterex.CHS InfoCheptelEde ON DetEde.Cheptel = InfoCheptelEde.Cheptel" & Environment.NewLine &
"     LEFT JOIN octave.ENTERPRISE OctaveEnt ON DetEde.Detenteur = OctaveEnt.EntNumDet;" & Environment.NewLine & Environment.NewLine &
"     /* Remplissage de la table avec les enregistrements de 'octave.ENTERPRISE' non utilisé par des lignes déjà exisantes dans dbo.TIERS */" & Environment.NewLine &
"     SELECT ent.*" & Environment.NewLine &
"     INTO #tmp_EntrepToInsert" & Environment.NewLine &
"     FROM dbo.TIERS ti" & Environment.NewLine &
"     RIGHT JOIN octave.V_ENTERPRISE_As_Tiers ent" & Environment.NewLine &
"     ON ti.CodeOctave = ent.NumeroTiers" & Environment.NewLine &
"     WHERE ti.TypeTiers Is Null;" & Environment.NewLine & Environment.NewLine &
"     UPDATE #tmp_EntrepToInsert" & Environment.NewLine &
"     SET DtDebActivite='01/01/1950'" & Environment.NewLine &
"     WHERE DtDebActivite Is Null" & Environment.NewLine & Environment.NewLine &
"     INSERT INTO dbo.TIERS" & Environment.NewLine &
"     SELECT TypeTiers," & Environment.NewLine &
"     " & vbTab & vbTab & "NumeroTiers," & Environment.NewLine &
"            ExternalTableId," & Environment.NewLine &
"            Denomination," & Environment.NewLine &
"            DenominationCourte," & Environment.NewLine &
"            Destinataire1," & Environment.NewLine &
"            Destinataire2," & Environment.NewLine &
"            ComplAdresse," & Environment.NewLine &
"            AdresseVoie," & Environment.NewLine &
"            DistribSpeciale," & Environment.NewLine &
"            CPostal," & Environment.NewLine &
"            Commune," & Environment.NewLine &
"            Pays," & Environment.NewLine &
"            Tel1," & Environment.NewLine &
"            Tel2," & Environment.NewLine &
"            Fax," & Environment.NewLine &
"            Mail," & Environment.NewLine &
"            NumDetenteur," & Environment.NewLine &
"            CodeOctave," & Environment.NewLine &
"            Siren," & Environment.NewLine &
"            Numagrin," & Environment.NewLine &
"            DtDebActivite," & Environment.NewLine &
"            DtFinActivite," & Environment.NewLine &
"            CategorieCheptelBovin" & Environment.NewLine &
"     FROM #tmp_EntrepToInsert;" & Environment.NewLine & Environment.NewLine &
"     UPDATE dbo.TIERS" & Environment.NewLine &
"     SET NumDetenteur=NULL" & Environment.NewLine &
"     WHERE RTRIM(NumDetenteur)=''" & Environment.NewLine & Environment.NewLine &
"     UPDATE dbo.TIERS" & Environment.NewLine &
"     SET Siren=NULL" & Environment.NewLine &
"     WHERE RTRIM(Siren)=''" & Environment.NewLine & Environment.NewLine &
"     UPDATE dbo.TIERS" & Environment.NewLine &
"     SET Numagrin=NULL" & Environment.NewLine &
"     WHERE RTRIM(Numagrin)=''" & Environment.NewLine & Environment.NewLine &
"     UPDATE dbo.TIERS" & Environment.NewLine &
"     SET CategorieCheptelBovin=NULL" & Environment.NewLine &
"     WHERE RTRIM(CategorieCheptelBovin)=''" & Environment.NewLine & Environment.NewLine &
"     /* Activation du comptage */" & Environment.NewLine &
"     SET NOCOUNT OFF;" & Environment.NewLine & Environment.NewLine &
"END")

            ' The reload runs during the upgrade so that the register is filled before the
            ' procedures created later join it. It reads the EDE database and the octave schema,
            ' so both must be reachable from this server, or this step fails.
            Enqueue("EXEC dbo.sp_Reload_TIERS;")

        End Sub

        ''' <summary>
        ''' Moves direct-debit mandates to the new key. The steps run in this order: renumber, add
        ''' the column, copy type 1, remap type 4, drop the index, drop the old columns, set NOT
        ''' NULL, rebuild the index, then rewrite the procedures that named the old columns.
        ''' Maj_FAC_CDE_COMMANDE, Maj_FAC_COMPL_COTISATION, Maj_FAC_FACTURE and Maj_FAC_EDI_HISTO
        ''' follow the same order, and each step relies on the one before it.
        ''' </summary>
        Private Sub Maj_FAC_ADH_PREL_AUTO()

            ' These two renumberings of type-4 keys run before NumeroTiers is filled, because the
            ' octave mapping below joins on NumTiers. Once renumbered, the rows are mapped like
            ' any other. They must also stay ahead of the NumTiers drop. Each table moved in this
            ' upgrade receives the same pair, so the keys stay consistent across orders, invoices,
            ' contributions, mandates and print history.
            Enqueue("UPDATE dbo.FAC_ADH_PREL_AUTO SET NumTiers='4954' WHERE ((NumTiers='2116') AND (TypeTiers=4));")
            ' Both renumberings match TypeTiers 4 only, so a type 1 mandate whose NumTiers has the
            ' same text keeps it. They run in sequence, and the second would renumber an output of
            ' the first only if that output equalled its own source value. '4954' differs from
            ' '3026', so each row is renumbered at most once.
            Enqueue("UPDATE dbo.FAC_ADH_PREL_AUTO SET NumTiers='1056' WHERE ((NumTiers='3026') AND (TypeTiers=4));")

            ' Added as nullable so existing rows can be filled by the next steps; NOT NULL is set
            ' only once every row has a value.
            EnqueueCreateColumn("dbo", "FAC_ADH_PREL_AUTO", "NumeroTiers", "varchar(16)", False)
            ' TypeTiers 1 rows keep their number as it is; the reload uses the same value (the
            ' cheptel) as NumeroTiers in dbo.TIERS.
            Enqueue("UPDATE dbo.FAC_ADH_PREL_AUTO SET NumeroTiers=NumTiers WHERE TypeTiers=1;")

            ' Type-4 rows are moved to TypeTiers 2, with the octave code as their new key. Only
            ' view rows whose EntCleRDO starts with '67' take part. The WHERE reads TypeTiers as
            ' it was before this UPDATE, so setting TypeTiers in the same statement does not
            ' change which rows qualify. If several view rows share one EntCodeInt, SQL Server
            ' applies one of them, and which one is not defined.
            Enqueue("UPDATE dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"SET NumeroTiers = oct.CodeOctave, TypeTiers=2" & Environment.NewLine &
"FROM (SELECT * FROM octave.V_ENTERPRISE_As_Tiers WHERE EntCleRDO like '67%') AS oct INNER JOIN dbo.FAC_ADH_PREL_AUTO adh ON oct.EntCodeInt = adh.NumTiers" & Environment.NewLine &
"WHERE adh.TypeTiers=4;")

            ' Dropped here and rebuilt below on NumeroTiers. SQL Server refuses to drop a column
            ' that an index still uses, or to alter one.
            EnqueueDropIndex("dbo.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_uq", False)

            ' NumTiers and CpTiers go only once NumeroTiers holds everything copied from them.
            ' After this, no step can read the old key.
            EnqueueDropColumn("dbo", "FAC_ADH_PREL_AUTO", "NumTiers", False)
            ' CpTiers is dropped without any step reading it, so its values are not carried into
            ' NumeroTiers or anywhere else. After this, a mandate's tiers is identified only by
            ' TypeTiers and NumeroTiers.
            EnqueueDropColumn("dbo", "FAC_ADH_PREL_AUTO", "CpTiers", False)

            ' By this point every row must hold a NumeroTiers. TypeTiers 1 rows got it from
            ' NumTiers, and type-4 rows got it from the octave join. A row of any other type, or a
            ' type-4 row the join did not match, still holds NULL and makes this ALTER fail.
            ' Naming the collation keeps the column comparable with dbo.TIERS.NumeroTiers whatever
            ' the database default is. The unique index is rebuilt only after this ALTER, because
            ' SQL Server will not alter a column that an index still uses.
            Enqueue("ALTER TABLE [dbo].[FAC_ADH_PREL_AUTO] ALTER COLUMN [NumeroTiers] varchar(16) COLLATE French_CI_AS NOT NULL;")

            ' Allows one mandate per tiers, detenteur, organisme, category and start date; an
            ' insert or update repeating all six values fails. In a unique index two NULL
            ' NumDetenteur values count as equal, so two otherwise identical mandates with no
            ' detenteur also clash.
            EnqueueCreateUniqueIndex("dbo.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_uq", "[TypeTiers], [NumeroTiers], [NumDetenteur], [CdOrganisme], [CdCatPrest], [DtDebutAutorisation]", "PRIMARY")

            ' 'I' inserts and returns the new identity through @IdAdhesion. 'U' rewrites every
            ' column of row @IdAdhesion, and 'D' deletes it. Any other @MODE does nothing. Insert
            ' and update both fail on a duplicate of the unique index key.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdAdhesion int OUTPUT," & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @CdCatPrest varchar(5)," & Environment.NewLine &
"       @DtDebutAutorisation datetime," & Environment.NewLine &
"       @DtFinAutorisation datetime," & Environment.NewLine &
"       @CodeBanque char(5)," & Environment.NewLine &
"       @CodeGuichet char(5)," & Environment.NewLine &
"       @NumCompte char(11)," & Environment.NewLine &
"       @CleRib char(2)," & Environment.NewLine &
"       @NomBanque varchar(30)," & Environment.NewLine &
"       @Observations varchar(255)," & Environment.NewLine &
"       @NumDetenteur varchar(12)," & Environment.NewLine &
"       @Iban varchar(34)," & Environment.NewLine &
"       @Bic varchar(11)," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine &
"            INSERT INTO dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"                   (TypeTiers," & Environment.NewLine &
"                    CdOrganisme," & Environment.NewLine &
"                    CdCatPrest," & Environment.NewLine &
"                    DtDebutAutorisation," & Environment.NewLine &
"                    DtFinAutorisation," & Environment.NewLine &
"                    CodeBanque," & Environment.NewLine &
"                    CodeGuichet," & Environment.NewLine &
"                    NumCompte," & Environment.NewLine &
"                    CleRib," & Environment.NewLine &
"                    NomBanque," & Environment.NewLine &
"                    Observations," & Environment.NewLine &
"                    NumDetenteur," & Environment.NewLine &
"                    Iban," & Environment.NewLine &
"                    Bic," & Environment.NewLine &
"                    NumeroTiers)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@TypeTiers," & Environment.NewLine &
"                    @CdOrganisme," & Environment.NewLine &
"                    @CdCatPrest," & Environment.NewLine &
"                    @DtDebutAutorisation," & Environment.NewLine &
"                    @DtFinAutorisation," & Environment.NewLine &
"                    @CodeBanque," & Environment.NewLine &
"                    @CodeGuichet," & Environment.NewLine &
"                    @NumCompte," & Environment.NewLine &
"                    @CleRib," & Environment.NewLine &
"                    @NomBanque," & Environment.NewLine &
"                    @Observations," & Environment.NewLine &
"                    @NumDetenteur," & Environment.NewLine &
"                    @Iban," & Environment.NewLine &
"                    @Bic," & Environment.NewLine &
"                    @NumeroTiers)" & Environment.NewLine &
"            SET @IdAdhesion = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"            SET TypeTiers=@TypeTiers," & Environment.NewLine &
"                CdOrganisme=@CdOrganisme," & Environment.NewLine &
"                CdCatPrest=@CdCatPrest," & Environment.NewLine &
"                DtDebutAutorisation=@DtDebutAutorisation," & Environment.NewLine &
"                DtFinAutorisation=@DtFinAutorisation," & Environment.NewLine &
"                CodeBanque=@CodeBanque," & Environment.NewLine &
"                CodeGuichet=@CodeGuichet," & Environment.NewLine &
"                NumCompte=@NumCompte," & Environment.NewLine &
"                CleRib=@CleRib," & Environment.NewLine &
"                NomBanque=@NomBanque," & Environment.NewLine &
"                Observations=@Observations," & Environment.NewLine &
"                NumDetenteur=@NumDetenteur," & Environment.NewLine &
"                Iban=@Iban," & Environment.NewLine &
"                Bic=@Bic," & Environment.NewLine &
"                NumeroTiers=@NumeroTiers" & Environment.NewLine &
"            WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"            WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine & Environment.NewLine &
"END")

            ' A NULL @NumDetenteur drops the detenteur condition and returns mandates for any
            ' detenteur. The end date is inclusive here, so a mandate ending on @DtRecherche still
            ' matches, as in sp_getcol_FAC_ADH_PREL_AUTO_CatPrest_DtRech.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_get_FAC_ADH_PREL_AUTO_TiersOrgaCatDt" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @NumDetenteur varchar(12)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @CdCatPrest char(5)," & Environment.NewLine &
"       @DtRecherche datetime" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF (@NumDetenteur IS NULL)" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"       SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
"          AND (NumeroTiers=@NumeroTiers)" & Environment.NewLine &
"          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"          AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
"          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
"            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
"              );" & Environment.NewLine &
"      END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"       SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
"          AND (NumeroTiers=@NumeroTiers)" & Environment.NewLine &
"          AND (NumDetenteur=@NumDetenteur)" & Environment.NewLine &
"          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"          AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
"          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
"            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
"              );" & Environment.NewLine &
"      END" & Environment.NewLine & Environment.NewLine &
"END")

            ' With @IncludeSpecial_ALL = 0 only @CdCatPrest counts. With 1, rows whose CdCatPrest is
            ' '[ALL]' are counted alongside @CdCatPrest. For example, a tiers with one 'A' mandate
            ' and one '[ALL]' mandate, queried for 'B', counts 0 with flag 0 and 1 with flag 1. A
            ' NULL @NumDetenteur drops the detenteur condition, as in
            ' sp_get_FAC_ADH_PREL_AUTO_TiersOrgaCatDt.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getCount_FAC_ADH_PREL_AUTO_TiersOrgaCatDt" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @NumDetenteur varchar(12)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @CdCatPrest char(5)," & Environment.NewLine &
"       @DtRecherche datetime," & Environment.NewLine &
"       @IncludeSpecial_ALL bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF (@NumDetenteur IS NULL)" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"       SELECT COUNT(*) As Nb FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
"          AND (NumeroTiers=@NumeroTiers)" & Environment.NewLine &
"          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"          AND ((CdCatPrest=@CdCatPrest) OR ((@IncludeSpecial_ALL=1) AND (CdCatPrest='[ALL]')))" & Environment.NewLine &
"          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
"            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
"              );" & Environment.NewLine &
"      END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"       SELECT COUNT(*) As Nb FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
"          AND (NumeroTiers=@NumeroTiers)" & Environment.NewLine &
"          AND (NumDetenteur=@NumDetenteur)" & Environment.NewLine &
"          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"          AND ((CdCatPrest=@CdCatPrest) OR ((@IncludeSpecial_ALL=1) AND (CdCatPrest='[ALL]')))" & Environment.NewLine &
"          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
"            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
"              );" & Environment.NewLine &
"      END" & Environment.NewLine & Environment.NewLine &
"END")

            ' Counts the other mandates of the same tiers, organisme and category whose period
            ' meets the new one. A NULL @IdAdhesion becomes -1, so for a new mandate no existing
            ' row is excluded, as long as no row holds -1. When the new mandate is open-ended, any
            ' other mandate that starts on or after its start, ends on or after its start, or has
            ' no end is counted. When it is bounded, the usual test applies: start <= new end and
            ' end >= new start, or no end and start <= new end. Bounds are inclusive, so a mandate
            ' ending on the day the new one starts counts as overlapping.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getchevauchement_FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       @IdAdhesion int," & Environment.NewLine &
"       @DtDebAutorisation datetime," & Environment.NewLine &
"       @DtFinAutorisation datetime," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @CdCatPrest varchar(5)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF (@IdAdhesion Is Null) SET @IdAdhesion=-1;" & Environment.NewLine & Environment.NewLine &
"     IF (@DtFinAutorisation is Null)" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT count(*)" & Environment.NewLine &
"               FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"               WHERE ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation>=@DtDebAutorisation))" & Environment.NewLine &
"                  OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtFinAutorisation>=@DtDebAutorisation))" & Environment.NewLine &
"                  OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtFinAutorisation Is Null))" & Environment.NewLine &
"          END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT count(*)" & Environment.NewLine &
"               FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"               WHERE ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation<=@DtFinAutorisation) AND (DtFinAutorisation>=@DtDebAutorisation) )" & Environment.NewLine &
"                  OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation<=@DtFinAutorisation) AND (DtFinAutorisation Is Null))" & Environment.NewLine &
"          END" & Environment.NewLine & Environment.NewLine &
"END")

            ' After a successful upgrade, every existing mandate has TypeTiers 1 or 2. A row of
            ' any other type, or an unmapped type 4 row, would still hold a NULL NumeroTiers, and
            ' the NOT NULL ALTER above would have stopped the upgrade. A caller that still passes
            ' type 4 with an old number therefore finds nothing. The result holds every mandate of
            ' the tiers, for any organisme, category or period, unsorted.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_ADH_PREL_AUTO_Tiers" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers));" & Environment.NewLine & Environment.NewLine &
"END")

            ' With @OnlyActif = 1, only mandates with no end date are kept. A mandate whose end
            ' date is still in the future is left out too.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       @OnlyActif bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF (@OnlyActif=1)" & Environment.NewLine &
"        BEGIN" & Environment.NewLine &
"              SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"              WHERE DtFinAutorisation IS NULL" & Environment.NewLine &
"              ORDER BY TypeTiers ASC, NumeroTiers ASC;" & Environment.NewLine &
"        END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"        BEGIN" & Environment.NewLine &
"              SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"              ORDER BY TypeTiers ASC, NumeroTiers ASC;" & Environment.NewLine &
"        END" & Environment.NewLine & Environment.NewLine &
"END")

            ' With @bOnlyLast = 1, each tiers gets the mandate with the latest start for this
            ' category and organisme; two mandates sharing that start both come back. That branch
            ' is not sorted, while the other is sorted by tiers.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_ADH_PREL_AUTO_CatPrest" & Environment.NewLine &
"       @CdCatPrest varchar(5)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @bOnlyLast bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF (@bOnlyLast=1)" & Environment.NewLine &
"       BEGIN" & Environment.NewLine &
"            SELECT a.*" & Environment.NewLine &
"            FROM dbo.FAC_ADH_PREL_AUTO a" & Environment.NewLine &
"            INNER JOIN (SELECT p.TypeTiers," & Environment.NewLine &
"                               p.NumeroTiers," & Environment.NewLine &
"                               p.CdOrganisme," & Environment.NewLine &
"                               p.CdCatPrest," & Environment.NewLine &
"                               MAX(p.DtDebutAutorisation) AS LastDt" & Environment.NewLine &
"                        FROM dbo.FAC_ADH_PREL_AUTO p" & Environment.NewLine &
"                        WHERE ((p.CdCatPrest=@CdCatPrest) AND (p.CdOrganisme=@CdOrganisme))" & Environment.NewLine &
"                        GROUP BY p.TypeTiers, p.NumeroTiers, p.CdOrganisme, p.CdCatPrest" & Environment.NewLine &
"                       ) AS m" & Environment.NewLine &
"            ON ((a.TypeTiers=m.TypeTiers)" & Environment.NewLine &
"            AND (a.NumeroTiers=m.NumeroTiers)" & Environment.NewLine &
"            AND (a.CdOrganisme=m.CdOrganisme)" & Environment.NewLine &
"            AND (a.CdCatPrest=m.CdCatPrest)" & Environment.NewLine &
"            AND (a.DtDebutAutorisation=m.LastDt))" & Environment.NewLine &
"       END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"       BEGIN" & Environment.NewLine &
"            SELECT *" & Environment.NewLine &
"            FROM dbo.FAC_ADH_PREL_AUTO p" & Environment.NewLine &
"            WHERE ((p.CdCatPrest=@CdCatPrest) AND (p.CdOrganisme=@CdOrganisme))" & Environment.NewLine &
"            ORDER BY TypeTiers ASC, NumeroTiers ASC;" & Environment.NewLine &
"       END" & Environment.NewLine & Environment.NewLine &
"END")

            ' The end date is inclusive here: a mandate ending on @DtRech still matches.
            ' Open-ended mandates match from their start onward.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_ADH_PREL_AUTO_CatPrest_DtRech" & Environment.NewLine &
"       @CdCatPrest varchar(5)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @DtRech datetime" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_ADH_PREL_AUTO p" & Environment.NewLine &
"     WHERE ((p.CdCatPrest=@CdCatPrest) AND (p.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"         AND (((p.DtDebutAutorisation<=@DtRech) AND (p.DtFinAutorisation>=@DtRech))" & Environment.NewLine &
"             OR" & Environment.NewLine &
"             ((p.DtDebutAutorisation<=@DtRech) AND (p.DtFinAutorisation Is Null)))" & Environment.NewLine &
"            )" & Environment.NewLine &
"     ORDER BY TypeTiers ASC, NumeroTiers ASC;" & Environment.NewLine & Environment.NewLine &
"END")

        End Sub

        ''' <summary>
        ''' Orders follow the mandate pattern with two differences. The index rebuilt on TypeTiers,
        ''' NumeroTiers is not unique, so a tiers can have any number of orders. In
        ''' Action_FAC_CDE_COMMANDE, the order number is counted per accounting code and year rather
        ''' than per organisme. Both procedures altered here filter or write the new NumeroTiers
        ''' column.
        ''' </summary>
        Private Sub Maj_FAC_CDE_COMMANDE()

            ' The renumbering must come before the octave mapping below, which joins the view's
            ' EntCodeInt to NumTiers, and before NumTiers is dropped. Run after the mapping, it
            ' would change nothing, because the mapped rows are no longer TypeTiers 4.
            Enqueue("UPDATE dbo.FAC_CDE_COMMANDE SET NumTiers='4954' WHERE ((NumTiers='2116') AND (TypeTiers=4));")
            ' This is the same pair used on the other four tables. If one table skipped it, an
            ' order and a mandate of the same tiers could end up with different octave codes, or
            ' one of them could stay unmapped.
            Enqueue("UPDATE dbo.FAC_CDE_COMMANDE SET NumTiers='1056' WHERE ((NumTiers='3026') AND (TypeTiers=4));")

            ' Added nullable. The type 1 copy and the octave mapping fill it, and only then does
            ' the NOT NULL change below run.
            EnqueueCreateColumn("dbo", "FAC_CDE_COMMANDE", "NumeroTiers", "varchar(16)", False)
            ' Type 1 orders keep their number as NumeroTiers, the same value the reload uses for
            ' cheptels in dbo.TIERS. The @Departement pattern of
            ' sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde is tested against this copied value, and
            ' only for type 1 orders.
            Enqueue("UPDATE dbo.FAC_CDE_COMMANDE SET NumeroTiers=NumTiers WHERE TypeTiers=1;")

            ' The rule is the mandate rule, applied through the alias cde. An order and a mandate
            ' with the same old type 4 number therefore receive the same CodeOctave, as long as
            ' the view returns a single row for that EntCodeInt.
            Enqueue("UPDATE dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
"SET NumeroTiers = oct.CodeOctave, TypeTiers=2" & Environment.NewLine &
"FROM (SELECT * FROM octave.V_ENTERPRISE_As_Tiers WHERE EntCleRDO like '67%') AS oct INNER JOIN dbo.FAC_CDE_COMMANDE cde ON oct.EntCodeInt = cde.NumTiers" & Environment.NewLine &
"WHERE cde.TypeTiers=4;")

            ' The index is dropped and later recreated under the same name, so anything that names
            ' FAC_CDE_COMMANDE_idx still finds it afterwards. Between the drop and the rebuild,
            ' orders have no index on their tiers key.
            EnqueueDropIndex("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_idx", False)

            ' NumTiers can go only after both UPDATEs that read it, the renumbering and the octave
            ' join, and after the index drop.
            EnqueueDropColumn("dbo", "FAC_CDE_COMMANDE", "NumTiers", False)
            ' CpTiers is removed without being read, so none of its values remain in
            ' FAC_CDE_COMMANDE.
            EnqueueDropColumn("dbo", "FAC_CDE_COMMANDE", "CpTiers", False)

            ' As in the other tables, every row must have a NumeroTiers here, or this ALTER fails.
            Enqueue("ALTER TABLE [dbo].[FAC_CDE_COMMANDE] ALTER COLUMN [NumeroTiers] varchar(16) COLLATE French_CI_AS NOT NULL;")

            ' Rebuilt after the ALTER, because a column cannot be altered while an index uses it.
            EnqueueCreateIndex("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_idx", "TypeTiers, NumeroTiers", "PRIMARY")

            ' The insert numbers the order as the highest NumCommande of the same year across
            ' every organisme sharing @CdComptabilite, plus 1. A maximum of 41 gives 42, and the
            ' first order of a year gets 1. @CdComptabilite serves only this numbering and is not
            ' stored. @NextNum is a smallint, so the step past 32767 overflows and the insert
            ' fails. The update leaves NumCommande and DtCreation as the insert set them. @MODE
            ' values other than 'I', 'U' or 'D' do nothing.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_COMMANDE" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @CdComptabilite varchar(3)," & Environment.NewLine &
"       @IdCommande int OUTPUT," & Environment.NewLine &
"       @CdAnnee char(2)," & Environment.NewLine &
"       @CdPrestation int," & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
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
"       @BonCommandeUid varchar(20)," & Environment.NewLine &
"       @TauxRemise decimal(5, 2)," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine & Environment.NewLine &
"     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
"     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(c.NumCommande)" & Environment.NewLine &
"     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
"     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON c.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
"     " & vbTab & vbTab & vbTab & "              WHERE ((c.CdAnnee=@CdAnnee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
"               " & vbTab & "             )" & Environment.NewLine &
"            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
"            INSERT INTO dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
"                   (NumCommande," & Environment.NewLine &
"                    CdAnnee," & Environment.NewLine &
"                    CdPrestation," & Environment.NewLine &
"                    TypeTiers," & Environment.NewLine &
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
"                    BonCommandeUid," & Environment.NewLine &
"                    TauxRemise," & Environment.NewLine &
"                    NumeroTiers)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@NextNum + 1," & Environment.NewLine &
"                    @CdAnnee," & Environment.NewLine &
"                    @CdPrestation," & Environment.NewLine &
"                    @TypeTiers," & Environment.NewLine &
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
"                    @BonCommandeUid," & Environment.NewLine &
"                    @TauxRemise," & Environment.NewLine &
"                    @NumeroTiers);" & Environment.NewLine &
"            SET @IdCommande = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
"            SET CdAnnee=@CdAnnee," & Environment.NewLine &
"                CdPrestation=@CdPrestation," & Environment.NewLine &
"                TypeTiers=@TypeTiers," & Environment.NewLine &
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
"                BonCommandeUid=@BonCommandeUid," & Environment.NewLine &
"                TauxRemise=@TauxRemise," & Environment.NewLine &
"                NumeroTiers=@NumeroTiers" & Environment.NewLine &
"            WHERE IdCommande=@IdCommande;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
"            WHERE IdCommande = @IdCommande;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Newest orders come first by DtCreation, which the insert of Action_FAC_CDE_COMMANDE
            ' stamps with GETDATE() and the update leaves alone. Orders with equal DtCreation come
            ' back in no set order. Only exact TypeTiers and NumeroTiers matches are returned,
            ' with no filter on year or organisme.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_Tiers" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers)) ORDER BY DtCreation DESC" & Environment.NewLine &
"END")

            ' Selects orders of the year and organisme that are not yet in a lot and whose invoice
            ' is still open. For a non-'R' order that means no billing request; for an 'R' order,
            ' not yet in a payment lot. The four Avec flags choose which TypeFacture values pass.
            ' @Departement is a LIKE pattern tested only on TypeTiers 1, so other tiers types pass
            ' whatever its value.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde" & Environment.NewLine &
"       @CdCategorie varchar(5)," & Environment.NewLine &
"       @CdAnnee char(2)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @AvecFacture bit," & Environment.NewLine &
"       @AvecRecu bit," & Environment.NewLine &
"       @AvecPrelevement bit," & Environment.NewLine &
"       @AvecGratuit bit," & Environment.NewLine &
"       @Departement varchar(3)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT c.*" & Environment.NewLine &
"     FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
"     INNER JOIN" & Environment.NewLine &
"     (SELECT dbo.FAC_CDE_COMMANDE.IdCommande" & Environment.NewLine &
"      FROM (dbo.FAC_FACTURE INNER JOIN dbo.FAC_CDE_COMMANDE ON dbo.FAC_FACTURE.CdCommande = dbo.FAC_CDE_COMMANDE.IdCommande)" & Environment.NewLine &
"      INNER JOIN dbo.FAC_PRESTATIONS ON dbo.FAC_CDE_COMMANDE.CdPrestation = dbo.FAC_PRESTATIONS.IdPrestation" & Environment.NewLine &
"      WHERE ((dbo.FAC_FACTURE.CdDemandeFact Is Null)" & Environment.NewLine &
"         AND (dbo.FAC_CDE_COMMANDE.TypeFacture<>'R')" & Environment.NewLine &
"         AND (dbo.FAC_CDE_COMMANDE.CdLotCommandes Is Null)" & Environment.NewLine &
"         AND (dbo.FAC_PRESTATIONS.CdCategorie=@CdCategorie)" & Environment.NewLine &
"            )" & Environment.NewLine &
"         OR" & Environment.NewLine &
"            (" & Environment.NewLine &
"             (dbo.FAC_CDE_COMMANDE.TypeFacture='R')" & Environment.NewLine &
"         AND (dbo.FAC_FACTURE.CdLotPaiements Is Null)" & Environment.NewLine &
"         AND (dbo.FAC_CDE_COMMANDE.CdLotCommandes Is Null)" & Environment.NewLine &
"         AND (dbo.FAC_PRESTATIONS.CdCategorie=@CdCategorie)" & Environment.NewLine &
"            )" & Environment.NewLine &
"     ) AS CdeEnCours" & Environment.NewLine &
"     ON c.IdCommande = CdeEnCours.IdCommande" & Environment.NewLine &
"     WHERE ((c.CdAnnee=@CdAnnee) AND (c.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"        AND (((@AvecFacture<>0) AND (c.TypeFacture='F'))" & Environment.NewLine &
"          OR ((@AvecRecu<>0) AND (c.TypeFacture='R'))" & Environment.NewLine &
"          OR ((@AvecPrelevement<>0) AND (c.TypeFacture='P'))" & Environment.NewLine &
"          OR ((@AvecGratuit<>0) AND (c.TypeFacture='G')))" & Environment.NewLine &
"        AND (((c.TypeTiers=1) AND (c.NumeroTiers LIKE @Departement))" & Environment.NewLine &
"          OR (c.TypeTiers<>1))" & Environment.NewLine &
"           )" & Environment.NewLine &
"END")

        End Sub

        ''' <summary>
        ''' Contributions follow the mandate sequence and run only after V_FAC_FACTURE_COTISATION
        ''' has been dropped in FillSqlCommands. Each contribution keeps its own TypeTiers and
        ''' NumeroTiers. Its invoice points to it through FAC_FACTURE.CdComplCotisation, not through
        ''' the tiers key. Both tables are mapped from their own old NumTiers by the same rule, so
        ''' after the upgrade their keys still agree wherever they agreed before.
        ''' </summary>
        Private Sub Maj_FAC_COMPL_COTISATION()

            ' As in every table here, the renumbering targets NumTiers while it still exists and
            ' before the octave join reads it.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NumTiers='4954' WHERE ((NumTiers='2116') AND (TypeTiers=4));")
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NumTiers='1056' WHERE ((NumTiers='3026') AND (TypeTiers=4));")

            ' Added nullable. The next two UPDATEs fill it for type 1 rows and mapped type 4 rows
            ' before it becomes NOT NULL.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "NumeroTiers", "varchar(16)", False)
            ' Type 1 contributions keep their number. The contribution searches read the tiers key
            ' from V_FAC_FACTURE_COTISATION, whose NumeroTiers comes from the invoice, so this
            ' copied value is not what their @Departement pattern tests.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NumeroTiers=NumTiers WHERE TypeTiers=1;")

            ' Type 4 contributions move to type 2 under the octave code, by the rule used for
            ' mandates and orders, through the alias cot. CdTypeCotisation, CdAnnee and
            ' CdOrganisme are untouched, so the filters of the contribution searches keep applying
            ' to these rows.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"SET NumeroTiers = oct.CodeOctave, TypeTiers=2" & Environment.NewLine &
"FROM (SELECT * FROM octave.V_ENTERPRISE_As_Tiers WHERE EntCleRDO like '67%') AS oct INNER JOIN dbo.FAC_COMPL_COTISATION cot ON oct.EntCodeInt = cot.NumTiers" & Environment.NewLine &
"WHERE cot.TypeTiers=4;")

            ' Dropped under the name it gets back below. Between the two, FAC_COMPL_COTISATION has
            ' no index on its tiers key.
            EnqueueDropIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx", False)

            ' NumTiers goes after both UPDATEs that read it. V_FAC_FACTURE_COTISATION, as
            ' recreated later, selects no tiers column from FAC_COMPL_COTISATION, only from the
            ' invoice view.
            EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "NumTiers", False)
            ' CpTiers is removed without being read, as in the other tables.
            EnqueueDropColumn("dbo", "FAC_COMPL_COTISATION", "CpTiers", False)

            ' As in the other tables, every row must have a NumeroTiers here, or this ALTER fails.
            Enqueue("ALTER TABLE [dbo].[FAC_COMPL_COTISATION] ALTER COLUMN [NumeroTiers] varchar(16) COLLATE French_CI_AS NOT NULL;")

            ' The rebuilt index is not unique, so nothing at table level limits how many
            ' contributions a tiers has per year, organisme or type.
            EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx", "TypeTiers, NumeroTiers", "PRIMARY")

            ' The insert stamps DtCreation with GETDATE(), and the update leaves it unchanged.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdComplCotisation int OUTPUT," & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @CdAnnee char(2)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @CdTypeCotisation int," & Environment.NewLine &
"       @TypeFacture char(1)," & Environment.NewLine &
"       @Commentaire varchar(255)," & Environment.NewLine &
"       @Categorie varchar(4)," & Environment.NewLine &
"       @AdhNotifElectronique bit," & Environment.NewLine &
"       @SectCL varchar(3)," & Environment.NewLine &
"       @DtEditLivreBovin datetime," & Environment.NewLine &
"       @NbBovins decimal(6,2)," & Environment.NewLine &
"       @NbPagesLivreBovin tinyint," & Environment.NewLine &
"       @NbMvtPapier int," & Environment.NewLine &
"       @NbMvtElectronique int," & Environment.NewLine &
"       @NbMvtIgnore int," & Environment.NewLine &
"       @AvecRemise bit," & Environment.NewLine &
"       @QuantiteRemise decimal(8,2)," & Environment.NewLine &
"       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
"       @AvecPartASDA bit," & Environment.NewLine &
"       @AvecPartGDS bit," & Environment.NewLine &
"       @AvecPartFDSEA bit," & Environment.NewLine &
"       @AvecPartEDE bit," & Environment.NewLine &
"       @AvecPartCaisseSolidarite bit," & Environment.NewLine &
"       @AvecRemboursementN98 bit," & Environment.NewLine &
"       @NbTotalN98 decimal(3,0)," & Environment.NewLine &
"       @NbRemboursementN98 decimal(3,0)," & Environment.NewLine &
"       @AvecCvoBovins bit," & Environment.NewLine &
"       @UbeVache decimal(6,2)," & Environment.NewLine &
"       @UbeAutreBovins decimal(6,2)," & Environment.NewLine &
"       @AvecForfaitBovins bit," & Environment.NewLine &
"       @AvecNbBovins bit," & Environment.NewLine &
"       @AvecForfaitOC bit," & Environment.NewLine &
"       @AvecForfaitCvoOC bit," & Environment.NewLine &
"       @AvecCvoOvins bit," & Environment.NewLine &
"       @AvecCvoCaprins bit," & Environment.NewLine &
"       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
"       @OvinsLaitReproducteurs decimal(5,0)," & Environment.NewLine &
"       @OvinsViandeReproducteurs decimal(5,0)," & Environment.NewLine &
"       @CaprinsLaitReproducteurs decimal(5,0)," & Environment.NewLine &
"       @CaprinsViandeReproducteurs decimal(5,0)," & Environment.NewLine &
"       @OvinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine &
"       @CaprinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine &
"       @DtValeur datetime," & Environment.NewLine &
"       @NumDetenteur varchar(12)," & Environment.NewLine &
"       @ModeNbBovins varchar(4)," & Environment.NewLine &
"       @AvecAboNotifElec bit," & Environment.NewLine &
"       @EstAboEstElevageBovin bit," & Environment.NewLine &
"       @EstAboEstElevageOvin bit," & Environment.NewLine &
"       @EstAboSiteNeutreBovin bit," & Environment.NewLine &
"       @EstAboSiteNeutreOvin bit," & Environment.NewLine &
"       @EstAboFTP bit," & Environment.NewLine &
"       @AvecAboCPB bit," & Environment.NewLine &
"       @AvecDocCircOC bit," & Environment.NewLine &
"       @NbDocCircOC int," & Environment.NewLine &
"       @CdTransfertDetteAtm int," & Environment.NewLine &
"       @AvecForfaitElevageBovin bit," & Environment.NewLine &
"       @AvecForfaitElevageBovinGDS bit," & Environment.NewLine &
"       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
"       @AvecCvoVolaille bit," & Environment.NewLine &
"       @AvecPartCaisseSolidarite2 bit," & Environment.NewLine &
"       @AvecFactBouclesN10 bit," & Environment.NewLine &
"       @NbBouclesN10HDX smallint," & Environment.NewLine &
"       @NbBouclesN10FDX smallint," & Environment.NewLine &
"       @AvecFactBouclesR2Elec bit," & Environment.NewLine &
"       @NbBouclesR2HDX smallint," & Environment.NewLine &
"       @NbBouclesR2FDX smallint," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine &
"            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"                   (TypeTiers," & Environment.NewLine &
"                    CdAnnee," & Environment.NewLine &
"                    CdOrganisme," & Environment.NewLine &
"                    CdTypeCotisation," & Environment.NewLine &
"                    TypeFacture," & Environment.NewLine &
"                    DtCreation," & Environment.NewLine &
"                    Commentaire," & Environment.NewLine &
"                    Categorie," & Environment.NewLine &
"                    AdhNotifElectronique," & Environment.NewLine &
"                    SectCL," & Environment.NewLine &
"                    DtEditLivreBovin," & Environment.NewLine &
"                    NbBovins," & Environment.NewLine &
"                    NbPagesLivreBovin," & Environment.NewLine &
"                    NbMvtPapier," & Environment.NewLine &
"                    NbMvtElectronique," & Environment.NewLine &
"                    NbMvtIgnore," & Environment.NewLine &
"                    AvecRemise," & Environment.NewLine &
"                    QuantiteRemise," & Environment.NewLine &
"                    AvecRemiseNotifElectronique," & Environment.NewLine &
"                    AvecPartASDA," & Environment.NewLine &
"                    AvecPartGDS," & Environment.NewLine &
"                    AvecPartFDSEA," & Environment.NewLine &
"                    AvecPartEDE," & Environment.NewLine &
"                    AvecPartCaisseSolidarite," & Environment.NewLine &
"                    AvecRemboursementN98," & Environment.NewLine &
"                    NbTotalN98," & Environment.NewLine &
"                    NbRemboursementN98," & Environment.NewLine &
"                    AvecCvoBovins," & Environment.NewLine &
"                    UbeVache," & Environment.NewLine &
"                    UbeAutreBovins," & Environment.NewLine &
"                    AvecForfaitBovins," & Environment.NewLine &
"                    AvecNbBovins," & Environment.NewLine &
"                    AvecForfaitOC," & Environment.NewLine &
"                    AvecForfaitCvoOC," & Environment.NewLine &
"                    AvecCvoOvins," & Environment.NewLine &
"                    AvecCvoCaprins," & Environment.NewLine &
"                    AnneeRecensementOC," & Environment.NewLine &
"                    OvinsLaitReproducteurs," & Environment.NewLine &
"                    OvinsViandeReproducteurs," & Environment.NewLine &
"                    CaprinsLaitReproducteurs," & Environment.NewLine &
"                    CaprinsViandeReproducteurs," & Environment.NewLine &
"                    OvinsEngraissesAnneePassee," & Environment.NewLine &
"                    CaprinsEngraissesAnneePassee," & Environment.NewLine &
"                    DtValeur," & Environment.NewLine &
"                    NumDetenteur," & Environment.NewLine &
"                    ModeNbBovins," & Environment.NewLine &
"                    AvecAboNotifElec," & Environment.NewLine &
"                    EstAboEstElevageBovin," & Environment.NewLine &
"                    EstAboEstElevageOvin," & Environment.NewLine &
"                    EstAboSiteNeutreBovin," & Environment.NewLine &
"                    EstAboSiteNeutreOvin," & Environment.NewLine &
"                    EstAboFTP," & Environment.NewLine &
"                    AvecAboCPB," & Environment.NewLine &
"                    AvecDocCircOC," & Environment.NewLine &
"                    NbDocCircOC," & Environment.NewLine &
"                    CdTransfertDetteAtm," & Environment.NewLine &
"                    AvecForfaitElevageBovin," & Environment.NewLine &
"                    AvecForfaitElevageBovinGDS," & Environment.NewLine &
"                    AvecForfaitElevageVolaille," & Environment.NewLine &
"                    AvecCvoVolaille," & Environment.NewLine &
"                    AvecPartCaisseSolidarite2," & Environment.NewLine &
"                    AvecFactBouclesN10," & Environment.NewLine &
"                    NbBouclesN10HDX," & Environment.NewLine &
"                    NbBouclesN10FDX," & Environment.NewLine &
"                    AvecFactBouclesR2Elec," & Environment.NewLine &
"                    NbBouclesR2HDX," & Environment.NewLine &
"                    NbBouclesR2FDX," & Environment.NewLine &
"                    NumeroTiers)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@TypeTiers," & Environment.NewLine &
"                    @CdAnnee," & Environment.NewLine &
"                    @CdOrganisme," & Environment.NewLine &
"                    @CdTypeCotisation," & Environment.NewLine &
"                    @TypeFacture," & Environment.NewLine &
"                    GETDATE()," & Environment.NewLine &
"                    @Commentaire," & Environment.NewLine &
"                    @Categorie," & Environment.NewLine &
"                    @AdhNotifElectronique," & Environment.NewLine &
"                    @SectCL," & Environment.NewLine &
"                    @DtEditLivreBovin," & Environment.NewLine &
"                    @NbBovins," & Environment.NewLine &
"                    @NbPagesLivreBovin," & Environment.NewLine &
"                    @NbMvtPapier," & Environment.NewLine &
"                    @NbMvtElectronique," & Environment.NewLine &
"                    @NbMvtIgnore," & Environment.NewLine &
"                    @AvecRemise," & Environment.NewLine &
"                    @QuantiteRemise," & Environment.NewLine &
"                    @AvecRemiseNotifElectronique," & Environment.NewLine &
"                    @AvecPartASDA," & Environment.NewLine &
"                    @AvecPartGDS," & Environment.NewLine &
"                    @AvecPartFDSEA," & Environment.NewLine &
"                    @AvecPartEDE," & Environment.NewLine &
"                    @AvecPartCaisseSolidarite," & Environment.NewLine &
"                    @AvecRemboursementN98," & Environment.NewLine &
"                    @NbTotalN98," & Environment.NewLine &
"                    @NbRemboursementN98," & Environment.NewLine &
"                    @AvecCvoBovins," & Environment.NewLine &
"                    @UbeVache," & Environment.NewLine &
"                    @UbeAutreBovins," & Environment.NewLine &
"                    @AvecForfaitBovins," & Environment.NewLine &
"                    @AvecNbBovins," & Environment.NewLine &
"                    @AvecForfaitOC," & Environment.NewLine &
"                    @AvecForfaitCvoOC," & Environment.NewLine &
"                    @AvecCvoOvins," & Environment.NewLine &
"                    @AvecCvoCaprins," & Environment.NewLine &
"                    @AnneeRecensementOC," & Environment.NewLine &
"                    @OvinsLaitReproducteurs," & Environment.NewLine &
"                    @OvinsViandeReproducteurs," & Environment.NewLine &
"                    @CaprinsLaitReproducteurs," & Environment.NewLine &
"                    @CaprinsViandeReproducteurs," & Environment.NewLine &
"                    @OvinsEngraissesAnneePassee," & Environment.NewLine &
"                    @CaprinsEngraissesAnneePassee," & Environment.NewLine &
"                    @DtValeur," & Environment.NewLine &
"                    @NumDetenteur," & Environment.NewLine &
"                    @ModeNbBovins," & Environment.NewLine &
"                    @AvecAboNotifElec," & Environment.NewLine &
"                    @EstAboEstElevageBovin," & Environment.NewLine &
"                    @EstAboEstElevageOvin," & Environment.NewLine &
"                    @EstAboSiteNeutreBovin," & Environment.NewLine &
"                    @EstAboSiteNeutreOvin," & Environment.NewLine &
"                    @EstAboFTP," & Environment.NewLine &
"                    @AvecAboCPB," & Environment.NewLine &
"                    @AvecDocCircOC," & Environment.NewLine &
"                    @NbDocCircOC," & Environment.NewLine &
"                    @CdTransfertDetteAtm," & Environment.NewLine &
"                    @AvecForfaitElevageBovin," & Environment.NewLine &
"                    @AvecForfaitElevageBovinGDS," & Environment.NewLine &
"                    @AvecForfaitElevageVolaille," & Environment.NewLine &
"                    @AvecCvoVolaille," & Environment.NewLine &
"                    @AvecPartCaisseSolidarite2," & Environment.NewLine &
"                    @AvecFactBouclesN10," & Environment.NewLine &
"                    @NbBouclesN10HDX," & Environment.NewLine &
"                    @NbBouclesN10FDX," & Environment.NewLine &
"                    @AvecFactBouclesR2Elec," & Environment.NewLine &
"                    @NbBouclesR2HDX," & Environment.NewLine &
"                    @NbBouclesR2FDX," & Environment.NewLine &
"                    @NumeroTiers);" & Environment.NewLine &
"            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"            SET TypeTiers=@TypeTiers," & Environment.NewLine &
"                CdAnnee=@CdAnnee," & Environment.NewLine &
"                CdOrganisme=@CdOrganisme," & Environment.NewLine &
"                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
"                TypeFacture=@TypeFacture," & Environment.NewLine &
"                Commentaire=@Commentaire," & Environment.NewLine &
"                Categorie=@Categorie," & Environment.NewLine &
"                AdhNotifElectronique=@AdhNotifElectronique," & Environment.NewLine &
"                SectCL=@SectCL," & Environment.NewLine &
"                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
"                NbBovins=@NbBovins," & Environment.NewLine &
"                NbPagesLivreBovin=@NbPagesLivreBovin," & Environment.NewLine &
"                NbMvtPapier=@NbMvtPapier," & Environment.NewLine &
"                NbMvtElectronique=@NbMvtElectronique," & Environment.NewLine &
"                NbMvtIgnore=@NbMvtIgnore," & Environment.NewLine &
"                AvecRemise=@AvecRemise," & Environment.NewLine &
"                QuantiteRemise=@QuantiteRemise," & Environment.NewLine &
"                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
"                AvecPartASDA=@AvecPartASDA," & Environment.NewLine &
"                AvecPartGDS=@AvecPartGDS," & Environment.NewLine &
"                AvecPartFDSEA=@AvecPartFDSEA," & Environment.NewLine &
"                AvecPartEDE=@AvecPartEDE," & Environment.NewLine &
"                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & Environment.NewLine &
"                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
"                NbTotalN98=@NbTotalN98," & Environment.NewLine &
"                NbRemboursementN98=@NbRemboursementN98," & Environment.NewLine &
"                AvecCvoBovins=@AvecCvoBovins," & Environment.NewLine &
"                UbeVache=@UbeVache," & Environment.NewLine &
"                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine &
"                AvecForfaitBovins=@AvecForfaitBovins," & Environment.NewLine &
"                AvecNbBovins=@AvecNbBovins," & Environment.NewLine &
"                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine &
"                AvecForfaitCvoOC=@AvecForfaitCvoOC," & Environment.NewLine &
"                AvecCvoOvins=@AvecCvoOvins," & Environment.NewLine &
"                AvecCvoCaprins=@AvecCvoCaprins," & Environment.NewLine &
"                AnneeRecensementOC=@AnneeRecensementOC," & Environment.NewLine &
"                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & Environment.NewLine &
"                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & Environment.NewLine &
"                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & Environment.NewLine &
"                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & Environment.NewLine &
"                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & Environment.NewLine &
"                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & Environment.NewLine &
"                DtValeur=@DtValeur," & Environment.NewLine &
"                NumDetenteur=@NumDetenteur," & Environment.NewLine &
"                ModeNbBovins=@ModeNbBovins," & Environment.NewLine &
"                AvecAboNotifElec=@AvecAboNotifElec," & Environment.NewLine &
"                EstAboEstElevageBovin=@EstAboEstElevageBovin," & Environment.NewLine &
"                EstAboEstElevageOvin=@EstAboEstElevageOvin," & Environment.NewLine &
"                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & Environment.NewLine &
"                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & Environment.NewLine &
"                EstAboFTP=@EstAboFTP," & Environment.NewLine &
"                AvecAboCPB=@AvecAboCPB," & Environment.NewLine &
"                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
"                NbDocCircOC=@NbDocCircOC," & Environment.NewLine &
"                CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine &
"                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & Environment.NewLine &
"                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & Environment.NewLine &
"                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
"                AvecCvoVolaille=@AvecCvoVolaille," & Environment.NewLine &
"                AvecPartCaisseSolidarite2=@AvecPartCaisseSolidarite2," & Environment.NewLine &
"                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine &
"                NbBouclesN10HDX=@NbBouclesN10HDX," & Environment.NewLine &
"                NbBouclesN10FDX=@NbBouclesN10FDX," & Environment.NewLine &
"                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine &
"                NbBouclesR2HDX=@NbBouclesR2HDX," & Environment.NewLine &
"                NbBouclesR2FDX=@NbBouclesR2FDX," & Environment.NewLine &
"                NumeroTiers=@NumeroTiers" & Environment.NewLine &
"            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Latest year first. CdAnnee is compared as char(2) text.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_Tiers" & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @TypeTiers int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"     WHERE ((NumeroTiers=@NumeroTiers) AND (TypeTiers=@TypeTiers))" & Environment.NewLine &
"     ORDER BY CdAnnee DESC" & Environment.NewLine &
"END")

            ' Contributions of one organisme and year, sorted by NumeroTiers as text, so '10'
            ' comes before '9'. TypeTiers is not part of the ORDER BY, so cheptel numbers and the
            ' octave codes of type 2 rows are sorted together.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_OrganismeAnnee" & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @CdAnnee char(2)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"     WHERE ((CdOrganisme=@CdOrganisme) AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
"     ORDER BY NumeroTiers ASC" & Environment.NewLine &
"END")

            ' All contributions tied to one debt transfer, sorted by NumeroTiers as text. A NULL
            ' @CdTransfertDetteAtm returns nothing, because equality with NULL is never true under
            ' the default ANSI_NULLS.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_TransfertDetteATM" & Environment.NewLine &
"       @CdTransfertDetteAtm int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"     WHERE CdTransfertDetteAtm=@CdTransfertDetteAtm" & Environment.NewLine &
"     ORDER BY NumeroTiers ASC" & Environment.NewLine &
"END")

            ' All contributions of one type, across every year and organisme, sorted by tiers
            ' number only. Rows of different years for the same tiers therefore come out in no set
            ' order among themselves. The search altered just below reads
            ' V_FAC_FACTURE_COTISATION, whose NumeroTiers is the invoice's, so its @Departement
            ' pattern tests the invoice key, not the contribution's.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_TypeCotisation" & Environment.NewLine &
"       @CdTypeCotisation int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
"     WHERE CdTypeCotisation=@CdTypeCotisation" & Environment.NewLine &
"     ORDER BY NumeroTiers ASC" & Environment.NewLine &
"END")

            ' Each Test flag at 0 turns off its filter, and at 1 it keeps rows matching the paired
            ' Est flag. A @CdTypeCotisation of 0 or less means every type. @Departement is a LIKE
            ' pattern applied to NumeroTiers for every TypeTiers; '%' lets everything through. The
            ' category comes from the contribution, and a NULL category counts as HCP. With all
            ' four Adh flags at 0 the result is empty. With @TestPaye = 1, a negative ResteAPayer
            ' matches neither @EstPaye value and is dropped. The filters are the same as in
            ' sp_getcol_FAC_FACTURE_Cotisation, so the two must change together.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION" & Environment.NewLine &
"       @Annee char(2)," & Environment.NewLine &
"       @CdTypeCotisation int," & Environment.NewLine &
"       @Departement varchar(3)," & Environment.NewLine &
"       @TestMiseEnFact bit," & Environment.NewLine &
"       @EstMiseEnFact bit," & Environment.NewLine &
"       @TestDemandeFact bit," & Environment.NewLine &
"       @EstDemandeFact bit," & Environment.NewLine &
"       @TestAnnule bit," & Environment.NewLine &
"       @EstAnnule bit," & Environment.NewLine &
"       @TestPaye bit," & Environment.NewLine &
"       @EstPaye bit," & Environment.NewLine &
"       @AdhHCP bit," & Environment.NewLine &
"       @AdhCPL bit," & Environment.NewLine &
"       @AdhCPV bit," & Environment.NewLine &
"       @AdhCPLV bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     --- IDEM dbo.sp_getcol_FAC_FACTURE_Cotisation mais renvoi un type FAC_COMPL_COTISATION" & Environment.NewLine &
"     --- Tri par NumeroTiers" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
"     WITH" & Environment.NewLine &
"     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT IdFacture," & Environment.NewLine &
"                NumeroTiers," & Environment.NewLine &
"                Annule," & Environment.NewLine &
"                Categorie," & Environment.NewLine &
"                DtMiseEnFact," & Environment.NewLine &
"                CdDemandeFact," & Environment.NewLine &
"                CdComplCotisation," & Environment.NewLine &
"                NumOrdre," & Environment.NewLine &
"                ResteAPayer" & Environment.NewLine &
"         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (Annee=@Annee)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (NumeroTiers like @Departement)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((CdTypeCotisation=@CdTypeCotisation) AND (@CdTypeCotisation>0)) /* Un type de cotisation en particulier */" & Environment.NewLine &
"                 OR" & Environment.NewLine &
"                 (@CdTypeCotisation<=0) /* Tout type de cotisation */" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmpListeCot" & Environment.NewLine &
"         WHERE ((@TestAnnule=1) AND (Annule=@EstAnnule))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (@TestAnnule=0)" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmpFiltreAnnule" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (@TestMiseEnFact=1)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((@EstMiseEnFact=1) AND (DtMiseEnFact is not null))" & Environment.NewLine &
"                 OR" & Environment.NewLine &
"                 ((@EstMiseEnFact=0) AND (DtMiseEnFact is null))" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (@TestMiseEnFact=0)" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmpFiltreMiseEnFact" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (@TestDemandeFact=1)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((@EstDemandeFact=1) AND (CdDemandeFact is not null))" & Environment.NewLine &
"                 OR" & Environment.NewLine &
"                 ((@EstDemandeFact=0) AND (CdDemandeFact is null))" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (@TestDemandeFact=0)" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmpFiltreDemFact" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (@TestPaye=1)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((@EstPaye=1) AND (ResteAPayer=0))" & Environment.NewLine &
"                 OR" & Environment.NewLine &
"                 ((@EstPaye=0) AND (ResteAPayer>0))" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (@TestPaye=0)" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT tmpFiltrePaye.*" & Environment.NewLine &
"         FROM tmpFiltrePaye" & Environment.NewLine &
"         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
"        )" & Environment.NewLine & Environment.NewLine &
"     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
"     SELECT cot.*" & Environment.NewLine &
"     FROM dbo.FAC_COMPL_COTISATION cot" & Environment.NewLine &
"     INNER JOIN tmp_FiltreCategorie cat" & Environment.NewLine &
"     ON (cat.CdComplCotisation = cot.IdComplCotisation)" & Environment.NewLine &
"     ORDER BY cot.NumeroTiers ASC;" & Environment.NewLine & Environment.NewLine &
"END")

        End Sub

        ''' <summary>
        ''' The invoice table changes most. Besides the tiers key, the recipient address moves from
        ''' Civilite, Nom, Adresse, Adresse2, CodePostal and Ville to eight columns with the same
        ''' names and widths as in dbo.TIERS. The step then recreates the three views dropped in
        ''' FillSqlCommands and alters seven invoice procedures to use NumeroTiers.
        ''' </summary>
        Private Sub Maj_FAC_FACTURE()

            ' Invoices take the same renumbering as the contribution table.
            ' V_FAC_FACTURE_COTISATION joins an invoice to its contribution by id and shows only
            ' the invoice's key, so the two keys stay in step only if both tables receive the same
            ' pair.
            Enqueue("UPDATE dbo.FAC_FACTURE SET NumTiers='4954' WHERE ((NumTiers='2116') AND (TypeTiers=4));")
            ' This is the last statement on this table that can match the old number '3026'. Once
            ' NumTiers is dropped below, nothing can be renumbered from it.
            Enqueue("UPDATE dbo.FAC_FACTURE SET NumTiers='1056' WHERE ((NumTiers='3026') AND (TypeTiers=4));")

            ' NumeroTiers is the first of nine new columns. All nine start nullable because
            ' existing invoices hold no values for them yet, and only NumeroTiers becomes NOT NULL
            ' later.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "NumeroTiers", "varchar(16)", False)
            ' The new address columns stay nullable; only NumeroTiers is made NOT NULL below.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "Destinataire1", "varchar(38)", False)
            ' The address copy below sets Destinataire2 to NULL for every existing invoice.
            ' Afterwards only Action_FAC_FACTURE fills it.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "Destinataire2", "varchar(38)", False)
            ' The address copy sets ComplAdresse to NULL for existing invoices as well.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "ComplAdresse", "varchar(38)", False)
            ' AdresseVoie receives the old Adresse and has the same varchar(100) width as
            ' TIERS.AdresseVoie.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "AdresseVoie", "varchar(100)", False)
            ' DistribSpeciale receives the old Adresse2, just as the reload sends PCO.Adresse2 to
            ' DistribSpeciale for cheptels.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "DistribSpeciale", "varchar(38)", False)
            ' CPostal receives the old CodePostal. It has the varchar(10) width of TIERS.CPostal
            ' but stays nullable here, while TIERS requires a value.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "CPostal", "varchar(10)", False)
            ' Commune receives the old Ville.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "Commune", "varchar(100)", False)
            ' Pays is set to 'FRANCE' for every existing invoice, the same literal the reload
            ' writes for cheptels. V_TIERS_Cheptel_DernierDetenteur exposes 'FR' as PaysCheptel
            ' instead.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "Pays", "varchar(100)", False)

            ' Type 1 invoices keep their number. The searches in Create_Other_SProc join
            ' FAC_FACTURE to the register on TypeTiers and NumeroTiers, so a type 1 invoice is
            ' found there only when its number equals a cheptel number loaded by the reload.
            Enqueue("UPDATE dbo.FAC_FACTURE SET NumeroTiers=NumTiers WHERE TypeTiers=1;")
            ' Mapped type 4 invoices become type 2 with an octave code. Unmatched ones keep NULL
            ' and stop the NOT NULL change below; no row is deleted or given a default to get past
            ' it.
            Enqueue("UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
"SET NumeroTiers = oct.CodeOctave, TypeTiers=2" & Environment.NewLine &
"FROM (SELECT * FROM octave.V_ENTERPRISE_As_Tiers WHERE EntCleRDO like '67%') AS oct INNER JOIN dbo.FAC_FACTURE fac ON oct.EntCodeInt = fac.NumTiers" & Environment.NewLine &
"WHERE fac.TypeTiers=4;")

            ' This copy must run before Civilite, Nom, Adresse, Adresse2, CodePostal and Ville are
            ' dropped below, and it applies to every invoice. Destinataire1 is
            ' LTRIM(ISNULL(Civilite,'') + ' ' + ISNULL(Nom,'')). Civilite NULL with Nom 'NOM'
            ' gives 'NOM', and both NULL give an empty string. A combination longer than 38
            ' characters does not fit Destinataire1. Pays becomes 'FRANCE' for every existing
            ' invoice.
            Enqueue("UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
"SET Destinataire1 = LTRIM(ISNULL(Civilite,'') + ' ' + ISNULL(Nom,'')), Destinataire2=NULL, ComplAdresse=NULL, AdresseVoie=Adresse," & Environment.NewLine &
"    DistribSpeciale=Adresse2, CPostal=CodePostal, Commune=Ville, Pays='FRANCE';")

            ' Both indexes are rebuilt below with NumeroTiers. They must go first because SQL
            ' Server will not drop a column an index still uses.
            EnqueueDropIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx7", False)
            ' FAC_FACTURE_idx12 comes back below with seven columns, NumeroTiers among them. Both
            ' index drops come before the eight column drops, and the view drops in
            ' FillSqlCommands come before these. Nothing bound to the old columns remains when
            ' they go.
            EnqueueDropIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx12", False)

            ' From here on, no step can read NumTiers. The renumbering, the type 1 copy and the
            ' octave join above have all run by this point.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "NumTiers", False)
            ' CpTiers is removed without being read, as in the other tables.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "CpTiers", False)
            ' Civilite and Nom survive only joined inside Destinataire1. Once they are dropped,
            ' the two parts cannot be separated again.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "Civilite", False)
            ' For existing invoices, Nom's value lives on only in Destinataire1.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "Nom", False)
            ' Adresse has already been copied to AdresseVoie.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "Adresse", False)
            ' Adresse2 has already been copied to DistribSpeciale.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "Adresse2", False)
            ' CodePostal has already been copied to CPostal.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "CodePostal", False)
            ' Ville has already been copied to Commune. It is the last of the six old address
            ' columns, all read by the single address UPDATE above.
            EnqueueDropColumn("dbo", "FAC_FACTURE", "Ville", False)

            ' As in the other tables, every row must have a NumeroTiers here, or this ALTER fails.
            Enqueue("ALTER TABLE [dbo].[FAC_FACTURE] ALTER COLUMN [NumeroTiers] varchar(16) COLLATE French_CI_AS NOT NULL;")

            ' FAC_FACTURE_idx7 comes back on TypeTiers, NumeroTiers, the same pair that
            ' sp_getcol_FAC_FACTURE_Tiers and the other tiers searches filter on.
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx7", "TypeTiers, NumeroTiers", "PRIMARY")
            ' The key of FAC_FACTURE_idx12 leads with DtMiseEnFact. A query can seek on this index
            ' only through that leading column, so searches by tiers alone rely on idx7.
            ' NumeroTiers sits third in the key, after IdFacture.
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx12", "DtMiseEnFact, IdFacture, NumeroTiers, CdComplCotisation, TypeFacture, OrigineCreation, Statut", "PRIMARY")

            ' Invoices whose TypeFacture, OrigineCreation or Statut has no REF_DIVERS entry under
            ' its code, or whose prestation or organisme is missing, drop out of this view through
            ' the INNER JOINs. Statut is joined twice to get the short label (FASTAC) and the long
            ' label (FASTAL). Two REF_DIVERS rows with the same code and value would repeat the
            ' invoice. The LEFT JOIN keeps invoices without a titre, with the titre columns NULL.
            ' While this view exists, the FAC_FACTURE columns it names cannot be dropped or
            ' altered.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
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

            ' Two ways to be still billable, both requiring type 'F' or 'P', no billing request,
            ' not cancelled and nothing paid. An invoice without a contribution also needs
            ' DtMiseEnFact NULL. An invoice with a contribution instead needs no titre, even if it
            ' has already been put into billing.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_A_FACTURER" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT p.IdPrestation," & Environment.NewLine &
"         p.CodePrestation," & Environment.NewLine &
"         p.CdOrganisme," & Environment.NewLine &
"         p.CdCategorie," & Environment.NewLine &
"         p.LibPrestation," & Environment.NewLine &
"         f.Annee," & Environment.NewLine &
"         f.TypeFacture," & Environment.NewLine &
"         f.IDFacture" & Environment.NewLine &
"  FROM dbo.FAC_PRESTATIONS p" & Environment.NewLine &
"  INNER JOIN dbo.FAC_FACTURE f ON p.IdPrestation = f.CdPrestation" & Environment.NewLine &
"  WHERE ((f.CdComplCotisation Is Null)" & Environment.NewLine &
"     AND (f.TypeFacture IN ('F','P'))" & Environment.NewLine &
"     AND (f.DtMiseEnFact Is Null)" & Environment.NewLine &
"     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
"     AND (f.Annule=0)" & Environment.NewLine &
"     AND (f.TotalPaye=0))" & Environment.NewLine &
"  OR ((f.CdComplCotisation Is Not Null)" & Environment.NewLine &
"     AND (f.TypeFacture IN ('F','P'))" & Environment.NewLine &
"     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
"     AND (f.CdMuseTitre Is Null)" & Environment.NewLine &
"     AND (f.Annule=0)" & Environment.NewLine &
"     AND (f.TotalPaye=0))")

            ' This view must be created after V_FAC_FACTURE, which it reads. Only invoices with a
            ' contribution appear, through the INNER JOIN on CdComplCotisation.
            ' TauxNotifElectronique is electronic / (paper + electronic), with NULL counts taken
            ' as 0. For example, 30 paper and 10 electronic give 10 / 40 = 0.25. When both counts
            ' are 0 the CASE returns 0 instead of dividing by zero. The counts are converted to
            ' decimal(5,0), so a total above 99999 overflows. NbElementsVolaille is 0 when the
            ' contribution has no poultry rows.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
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
"         ISNULL(vol.NbElements, 0) AS NbElementsVolaille" & Environment.NewLine &
"  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
"  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
"  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
"             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
"             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
"  ON vol.CdComplCotisation = c.IdComplCotisation;")

            ' The insert numbers the invoice per organisme and year: the highest NumOrdre for
            ' @CdOrganisme and @Annee, plus 1. A maximum of 118 gives 119, and the first invoice
            ' of a year gets 1. Orders, by contrast, are numbered per accounting code. @NextNum is
            ' a smallint, so the step past 32767 overflows. The update does not touch NumOrdre,
            ' DtCreation, UserCreation or OrigineCreation, which keep their insert values. The new
            ' address parameters are stored as given and are not read from dbo.TIERS.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine &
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
"       @AjustementSuiteTitre decimal(5,3)," & Environment.NewLine &
"       @TauxRemise decimal(5,3)," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @Destinataire1 varchar(38)," & Environment.NewLine &
"       @Destinataire2 varchar(38)," & Environment.NewLine &
"       @ComplAdresse varchar(38)," & Environment.NewLine &
"       @AdresseVoie varchar(100)," & Environment.NewLine &
"       @DistribSpeciale varchar(38)," & Environment.NewLine &
"       @CPostal varchar(10)," & Environment.NewLine &
"       @Commune varchar(100)," & Environment.NewLine &
"       @Pays varchar(100)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine & Environment.NewLine &
"     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
"     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(NumOrdre)" & Environment.NewLine &
"     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_FACTURE" & Environment.NewLine &
"     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & Environment.NewLine &
"               " & vbTab & "             )" & Environment.NewLine &
"            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine & Environment.NewLine &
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
"       " & vbTab & vbTab & vbTab & vbTab & "Pays)" & Environment.NewLine &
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
"       " & vbTab & vbTab & vbTab & vbTab & "@Pays);" & Environment.NewLine &
"            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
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
"       " & vbTab & vbTab & vbTab & "Pays=@Pays" & Environment.NewLine &
"            WHERE IdFacture=@IdFacture;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
"            WHERE IdFacture = @IdFacture;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Reads FAC_FACTURE directly, not V_FAC_FACTURE, so invoices that the view's INNER
            ' JOINs would hide are still returned. All four values must match exactly, and Annee
            ' is compared as char(2) text.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_TiersAnneePrest" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @CdPrestation int," & Environment.NewLine &
"       @Annee char(2)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_FACTURE" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdPrestation=@CdPrestation) AND (Annee=@Annee))" & Environment.NewLine &
"END")

            ' Sorted by Annee, then DtCreation, both newest first. Annee is char(2) text, so it
            ' sorts as text.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_Tiers" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_FACTURE" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers)) ORDER BY Annee DESC, DtCreation DESC" & Environment.NewLine &
"END")

            ' The organisme is tested twice, on the prestation and on the invoice, so an invoice
            ' whose CdOrganisme differs from its prestation's is left out. @CdCampagne is compared
            ' with Annee. Only uncancelled receipts outside any payment lot come back, sorted by
            ' NumeroTiers as text.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_EnCoursForLotPaiements_CatPrest" & Environment.NewLine &
"       @CdCampagne char(2)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @CdCategorie varchar(5)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     SELECT f.*" & Environment.NewLine &
"     FROM dbo.FAC_FACTURE f" & Environment.NewLine &
"     INNER JOIN dbo.FAC_PRESTATIONS p" & Environment.NewLine &
"     ON f.CdPrestation = p.IdPrestation" & Environment.NewLine &
"     WHERE p.CdOrganisme=@CdOrganisme" & Environment.NewLine &
"       AND p.CdCategorie=@CdCategorie" & Environment.NewLine &
"       AND f.CdLotPaiements IS NULL" & Environment.NewLine &
"       AND f.Annule=0" & Environment.NewLine &
"       AND f.TypeFacture='R'" & Environment.NewLine &
"       AND f.Annee=@CdCampagne" & Environment.NewLine &
"       AND f.CdOrganisme=@CdOrganisme" & Environment.NewLine &
"     ORDER BY f.NumeroTiers ASC;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Keyed by a single prestation, so the prestation's own organisme is not checked, only
            ' the invoice's. Otherwise the filters match the CatPrest variant: uncancelled
            ' receipts outside any payment lot for the given campaign, sorted by NumeroTiers.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_EnCoursForLotPaiements_Prest" & Environment.NewLine &
"       @CdPrestation int," & Environment.NewLine &
"       @CdCampagne char(2)," & Environment.NewLine &
"       @CdOrganisme char(5)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     SELECT f.*" & Environment.NewLine &
"     FROM dbo.FAC_FACTURE f" & Environment.NewLine &
"     WHERE f.CdPrestation=@CdPrestation" & Environment.NewLine &
"       AND f.CdLotPaiements IS NULL" & Environment.NewLine &
"       AND f.Annule=0" & Environment.NewLine &
"       AND f.TypeFacture='R'" & Environment.NewLine &
"       AND f.Annee=@CdCampagne" & Environment.NewLine &
"       AND f.CdOrganisme=@CdOrganisme" & Environment.NewLine &
"     ORDER BY f.NumeroTiers ASC;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Same filter chain as sp_getcol_FAC_COMPL_COTISATION; keep both in step. This one
            ' returns FAC_FACTURE rows, ordered by NumOrdre instead of NumeroTiers. The view it
            ' reads only holds invoices that have a contribution and pass the INNER JOINs of
            ' V_FAC_FACTURE.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_Cotisation" & Environment.NewLine &
"       @Annee char(2)," & Environment.NewLine &
"       @CdTypeCotisation int," & Environment.NewLine &
"       @Departement varchar(3)," & Environment.NewLine &
"       @TestMiseEnFact bit," & Environment.NewLine &
"       @EstMiseEnFact bit," & Environment.NewLine &
"       @TestDemandeFact bit," & Environment.NewLine &
"       @EstDemandeFact bit," & Environment.NewLine &
"       @TestAnnule bit," & Environment.NewLine &
"       @EstAnnule bit," & Environment.NewLine &
"       @TestPaye bit," & Environment.NewLine &
"       @EstPaye bit," & Environment.NewLine &
"       @AdhHCP bit," & Environment.NewLine &
"       @AdhCPL bit," & Environment.NewLine &
"       @AdhCPV bit," & Environment.NewLine &
"       @AdhCPLV bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     --- IDEM dbo.sp_getcol_FAC_COMPL_COTISATION mais renvoi un type FAC_FACTURE" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
"     WITH" & Environment.NewLine &
"     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT IdFacture," & Environment.NewLine &
"                NumeroTiers," & Environment.NewLine &
"                Annule," & Environment.NewLine &
"                Categorie," & Environment.NewLine &
"                DtMiseEnFact," & Environment.NewLine &
"                CdDemandeFact," & Environment.NewLine &
"                CdComplCotisation," & Environment.NewLine &
"                NumOrdre," & Environment.NewLine &
"                ResteAPayer" & Environment.NewLine &
"         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (Annee=@Annee)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (NumeroTiers like @Departement)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((CdTypeCotisation=@CdTypeCotisation) AND (@CdTypeCotisation>0)) /* Un type de cotisation en particulier */" & Environment.NewLine &
"                 OR" & Environment.NewLine &
"                 (@CdTypeCotisation<=0) /* Tout type de cotisation */" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmpListeCot" & Environment.NewLine &
"         WHERE ((@TestAnnule=1) AND (Annule=@EstAnnule))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (@TestAnnule=0)" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmpFiltreAnnule" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (@TestMiseEnFact=1)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((@EstMiseEnFact=1) AND (DtMiseEnFact is not null))" & Environment.NewLine &
"                 OR" & Environment.NewLine &
"                 ((@EstMiseEnFact=0) AND (DtMiseEnFact is null))" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (@TestMiseEnFact=0)" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmpFiltreMiseEnFact" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (@TestDemandeFact=1)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((@EstDemandeFact=1) AND (CdDemandeFact is not null))" & Environment.NewLine &
"                 OR" & Environment.NewLine &
"                 ((@EstDemandeFact=0) AND (CdDemandeFact is null))" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (@TestDemandeFact=0)" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmpFiltreDemFact" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (@TestPaye=1)" & Environment.NewLine &
"                AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((@EstPaye=1) AND (ResteAPayer=0))" & Environment.NewLine &
"                 OR" & Environment.NewLine &
"                 ((@EstPaye=0) AND (ResteAPayer>0))" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (@TestPaye=0)" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT tmpFiltrePaye.*" & Environment.NewLine &
"         FROM tmpFiltrePaye" & Environment.NewLine &
"         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
"        )" & Environment.NewLine & Environment.NewLine &
"     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
"     SELECT dbo.FAC_FACTURE.*" & Environment.NewLine &
"     FROM dbo.FAC_FACTURE" & Environment.NewLine &
"     INNER JOIN tmp_FiltreCategorie" & Environment.NewLine &
"     ON (tmp_FiltreCategorie.IdFacture = dbo.FAC_FACTURE.IdFacture)" & Environment.NewLine &
"     ORDER BY tmp_FiltreCategorie.NumOrdre ASC;" & Environment.NewLine & Environment.NewLine &
"END")

            ' This reads V_FAC_FACTURE, so invoices hidden by that view's INNER JOINs are absent
            ' here as well.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_Cotisation_TiersAnnee" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @Annee char(2)," & Environment.NewLine &
"       @CatPrest varchar(5)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.V_FAC_FACTURE" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (Numerotiers=@NumeroTiers) AND (CategoriePrestation=@CatPrest) AND (Annee=@Annee))" & Environment.NewLine &
"END")

        End Sub

        ''' <summary>
        ''' The foreign keys pointing at FAC_INTERLOCUTEUR are dropped before anything else. SQL
        ''' Server will not drop a table that a foreign key still references, nor a column that a
        ''' constraint still uses.
        ''' </summary>
        Private Sub Suppr_FAC_INTERLOCUTEUR()

            ' The same sequence is used for REF_ORGANISME below: constraints, then indexes, then
            ' columns, then the procedure that wrote those columns. Only once both tables are done
            ' do the interlocuteur procedures, key and table go.
            EnqueueDropForeignKey("dbo.FAC_PRESTATIONS", "FAC_PRESTATIONS_fk3")
            EnqueueDropForeignKey("dbo.FAC_PRESTATIONS", "FAC_PRESTATIONS_fk4")

            ' Neither index is recreated anywhere in this upgrade, so FAC_PRESTATIONS ends up
            ' without FAC_PRESTATIONS_idx and FAC_PRESTATIONS_idx2.
            EnqueueDropIndex("dbo.FAC_PRESTATIONS", "FAC_PRESTATIONS_idx", False)
            EnqueueDropIndex("dbo.FAC_PRESTATIONS", "FAC_PRESTATIONS_idx2", False)

            ' No step copies CdInterlocuteur67 or CdInterlocuteur68 before they are dropped, so a
            ' prestation's links to its interlocuteurs are lost with them.
            EnqueueDropColumn("dbo", "FAC_PRESTATIONS", "CdInterlocuteur67", False)
            EnqueueDropColumn("dbo", "FAC_PRESTATIONS", "CdInterlocuteur68", False)

            ' The interlocuteur parameters are gone, so a caller still passing them gets an error
            ' about an unknown parameter.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_PRESTATIONS" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdPrestation int OUTPUT," & Environment.NewLine &
"       @CodePrestation varchar(10)," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @CdCategorie varchar(5)," & Environment.NewLine &
"       @LibPrestation varchar(100)," & Environment.NewLine &
"       @LibForPrint varchar(100)," & Environment.NewLine &
"       @DtDebValidite datetime," & Environment.NewLine &
"       @DtFinValidite datetime," & Environment.NewLine &
"       @TypeSpecial varchar(4)," & Environment.NewLine &
"       @TauxRemisePrelAuto decimal(5,2)," & Environment.NewLine &
"       @IsIpgCpbBovins bit," & Environment.NewLine &
"       @IsIpgOvins bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine &
"            INSERT INTO dbo.FAC_PRESTATIONS" & Environment.NewLine &
"                   (CodePrestation," & Environment.NewLine &
"                    CdOrganisme," & Environment.NewLine &
"                    CdCategorie," & Environment.NewLine &
"                    LibPrestation," & Environment.NewLine &
"                    LibForPrint," & Environment.NewLine &
"                    DtDebValidite," & Environment.NewLine &
"                    DtFinValidite," & Environment.NewLine &
"                    TypeSpecial," & Environment.NewLine &
"                    TauxRemisePrelAuto," & Environment.NewLine &
"                    IsIpgCpbBovins," & Environment.NewLine &
"                    IsIpgOvins)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@CodePrestation," & Environment.NewLine &
"                    @CdOrganisme," & Environment.NewLine &
"                    @CdCategorie," & Environment.NewLine &
"                    @LibPrestation," & Environment.NewLine &
"                    @LibForPrint," & Environment.NewLine &
"                    @DtDebValidite," & Environment.NewLine &
"                    @DtFinValidite," & Environment.NewLine &
"                    @TypeSpecial," & Environment.NewLine &
"                    @TauxRemisePrelAuto," & Environment.NewLine &
"                    @IsIpgCpbBovins," & Environment.NewLine &
"                    @IsIpgOvins);" & Environment.NewLine &
"            SET @IdPrestation = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_PRESTATIONS" & Environment.NewLine &
"            SET CodePrestation=@CodePrestation," & Environment.NewLine &
"                CdOrganisme=@CdOrganisme," & Environment.NewLine &
"                CdCategorie=@CdCategorie," & Environment.NewLine &
"                LibPrestation=@LibPrestation," & Environment.NewLine &
"                LibForPrint=@LibForPrint," & Environment.NewLine &
"                DtDebValidite=@DtDebValidite," & Environment.NewLine &
"                DtFinValidite=@DtFinValidite," & Environment.NewLine &
"                TypeSpecial=@TypeSpecial," & Environment.NewLine &
"                TauxRemisePrelAuto=@TauxRemisePrelAuto," & Environment.NewLine &
"                IsIpgCpbBovins=@IsIpgCpbBovins," & Environment.NewLine &
"                IsIpgOvins=@IsIpgOvins" & Environment.NewLine &
"            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
"            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine & Environment.NewLine &
"END")

            ' V_FAC_FACTURE, recreated before this step, is schema-bound on REF_ORGANISME. It
            ' names only IdOrganisme, CodeComptabilite, LibelleCourt and LibelleLong there, so
            ' these constraints and the columns below can still be removed.
            EnqueueDropForeignKey("dbo.REF_ORGANISME", "REF_ORGANISME_fk2")
            ' Action_FAC_CDE_COMMANDE reads REF_ORGANISME.CodeComptabilite to number orders, and
            ' none of these removals touches that column.
            EnqueueDropForeignKey("dbo.REF_ORGANISME", "REF_ORGANISME_fk3")

            ' As on FAC_PRESTATIONS, both indexes are dropped with no replacement.
            EnqueueDropIndex("dbo.REF_ORGANISME", "REF_ORGANISME_idx2", False)
            EnqueueDropIndex("dbo.REF_ORGANISME", "REF_ORGANISME_idx3", False)

            ' The default interlocuteurs are not copied anywhere before these columns go.
            EnqueueDropColumn("dbo", "REF_ORGANISME", "InterlocuteurDefaut67", False)
            EnqueueDropColumn("dbo", "REF_ORGANISME", "InterlocuteurDefaut68", False)

            ' IdOrganisme is given by the caller, not generated. An update cannot change it, since
            ' it is only used to find the row.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_REF_ORGANISME" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdOrganisme char(5)," & Environment.NewLine &
"       @LibelleCourt varchar(10)," & Environment.NewLine &
"       @LibelleLong varchar(100)," & Environment.NewLine &
"       @EstExterne bit," & Environment.NewLine &
"       @Denomination varchar(100)," & Environment.NewLine &
"       @Adresse1 varchar(100)," & Environment.NewLine &
"       @Adresse2 varchar(100)," & Environment.NewLine &
"       @CPostal varchar(5)," & Environment.NewLine &
"       @Ville varchar(50)," & Environment.NewLine &
"       @Telephone varchar(20)," & Environment.NewLine &
"       @Fax varchar(20)," & Environment.NewLine &
"       @Mail varchar(50)," & Environment.NewLine &
"       @DtDebValidite datetime," & Environment.NewLine &
"       @DtFinValidite datetime," & Environment.NewLine &
"       @CodeComptabilite varchar(3)," & Environment.NewLine &
"       @NomService varchar(50)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"     BEGIN" & Environment.NewLine &
"            INSERT INTO dbo.REF_ORGANISME" & Environment.NewLine &
"                   (IdOrganisme," & Environment.NewLine &
"                    LibelleCourt," & Environment.NewLine &
"                    LibelleLong," & Environment.NewLine &
"                    EstExterne," & Environment.NewLine &
"                    Denomination," & Environment.NewLine &
"                    Adresse1," & Environment.NewLine &
"                    Adresse2," & Environment.NewLine &
"                    CPostal," & Environment.NewLine &
"                    Ville," & Environment.NewLine &
"                    Telephone," & Environment.NewLine &
"                    Fax," & Environment.NewLine &
"                    Mail," & Environment.NewLine &
"                    DtDebValidite," & Environment.NewLine &
"                    DtFinValidite," & Environment.NewLine &
"                    CodeComptabilite," & Environment.NewLine &
"                    NomService)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@IdOrganisme," & Environment.NewLine &
"                    @LibelleCourt," & Environment.NewLine &
"                    @LibelleLong," & Environment.NewLine &
"                    @EstExterne," & Environment.NewLine &
"                    @Denomination," & Environment.NewLine &
"                    @Adresse1," & Environment.NewLine &
"                    @Adresse2," & Environment.NewLine &
"                    @CPostal," & Environment.NewLine &
"                    @Ville," & Environment.NewLine &
"                    @Telephone," & Environment.NewLine &
"                    @Fax," & Environment.NewLine &
"                    @Mail," & Environment.NewLine &
"                    @DtDebValidite," & Environment.NewLine &
"                    @DtFinValidite," & Environment.NewLine &
"                    @CodeComptabilite," & Environment.NewLine &
"                    @NomService);" & Environment.NewLine &
"     END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.REF_ORGANISME" & Environment.NewLine &
"            SET LibelleCourt=@LibelleCourt," & Environment.NewLine &
"                LibelleLong=@LibelleLong," & Environment.NewLine &
"                EstExterne=@EstExterne," & Environment.NewLine &
"                Denomination=@Denomination," & Environment.NewLine &
"                Adresse1=@Adresse1," & Environment.NewLine &
"                Adresse2=@Adresse2," & Environment.NewLine &
"                CPostal=@CPostal," & Environment.NewLine &
"                Ville=@Ville," & Environment.NewLine &
"                Telephone=@Telephone," & Environment.NewLine &
"                Fax=@Fax," & Environment.NewLine &
"                Mail=@Mail," & Environment.NewLine &
"                DtDebValidite=@DtDebValidite," & Environment.NewLine &
"                DtFinValidite=@DtFinValidite," & Environment.NewLine &
"                CodeComptabilite=@CodeComptabilite," & Environment.NewLine &
"                NomService=@NomService" & Environment.NewLine &
"            WHERE IDOrganisme=@IDOrganisme;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.REF_ORGANISME" & Environment.NewLine &
"            WHERE IdOrganisme = @IdOrganisme;" & Environment.NewLine & Environment.NewLine &
"END")

            ' All five procedures whose names target FAC_INTERLOCUTEUR are dropped before its key
            ' and table, so none is left pointing at a table that no longer exists.
            EnqueueDropProcedure("dbo.Action_FAC_INTERLOCUTEUR", False)
            EnqueueDropProcedure("dbo.sp_get_FAC_INTERLOCUTEUR", False)
            EnqueueDropProcedure("dbo.sp_getcol_FAC_INTERLOCUTEUR_All", False)
            EnqueueDropProcedure("dbo.sp_getexists_FAC_INTERLOCUTEUR", False)
            EnqueueDropProcedure("dbo.sp_getused_FAC_INTERLOCUTEUR", False)
            ' The primary key is dropped just before the table, once no foreign key or procedure
            ' above still uses it.
            EnqueueDropPrimaryKey("dbo.FAC_INTERLOCUTEUR", "FAC_INTERLOCUTEUR_pk", False)
            ' Last statement of this step. No step in this upgrade copies FAC_INTERLOCUTEUR rows
            ' elsewhere before the table is dropped.
            EnqueueDropTable("dbo.FAC_INTERLOCUTEUR", False)

        End Sub

        ''' <summary>
        ''' Print history follows the same key move. What sets it apart is V_FAC_EDI_HISTO, which is
        ''' schema-bound on FAC_EDI_HISTO and FAC_EDI_HISTO_SUIVI and is dropped and recreated
        ''' inside this step. FAC_EDI_HISTO_SUIVI itself is not changed; it points to a history row
        ''' by CdEditHisto, an id, so the remapping of tiers keys leaves it alone.
        ''' </summary>
        Private Sub Maj_FAC_EDI_HISTO()

            ' ExtLinkID, which the search procedures use to link a history row to an invoice, is
            ' not changed. The renumbering affects only the history row's tiers key.
            Enqueue("UPDATE dbo.FAC_EDI_HISTO SET NumTiers='4954' WHERE ((NumTiers='2116') AND (TypeTiers=4));")
            Enqueue("UPDATE dbo.FAC_EDI_HISTO SET NumTiers='1056' WHERE ((NumTiers='3026') AND (TypeTiers=4));")

            ' Nullable until the type 1 copy and the octave join have filled it.
            EnqueueCreateColumn("dbo", "FAC_EDI_HISTO", "NumeroTiers", "varchar(16)", False)
            ' Type 1 rows keep their number. sp_cherche_facture_a_relancer joins these rows to
            ' dbo.TIERS on TypeTiers and NumeroTiers, so a history row drops out of that search
            ' when its tiers is missing from the register.
            Enqueue("UPDATE dbo.FAC_EDI_HISTO SET NumeroTiers=NumTiers WHERE TypeTiers=1;")

            ' Type 4 rows move to type 2 with the octave code, by the same rule as the other
            ' tables. A history row and the invoice it points to through ExtLinkID therefore keep
            ' matching keys wherever their old keys matched.
            Enqueue("UPDATE dbo.FAC_EDI_HISTO" & Environment.NewLine &
"SET NumeroTiers = oct.CodeOctave, TypeTiers=2" & Environment.NewLine &
"FROM (SELECT * FROM octave.V_ENTERPRISE_As_Tiers WHERE EntCleRDO like '67%') AS oct INNER JOIN dbo.FAC_EDI_HISTO edi ON oct.EntCodeInt = edi.NumTiers" & Environment.NewLine &
"WHERE edi.TypeTiers=4;")

            ' This view is schema-bound on FAC_EDI_HISTO, so it must be dropped before NumTiers
            ' and CpTiers can go. It is recreated below on NumeroTiers. The procedures created
            ' last in Create_Other_SProc read it.
            EnqueueDropView("dbo.V_FAC_EDI_HISTO", False)
            ' The index goes after the view and before the column drops. It is rebuilt under the
            ' same name once NumeroTiers is NOT NULL.
            EnqueueDropIndex("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_idx", False)

            ' NumTiers can go now that the view, the index and both UPDATEs that read it are out
            ' of the way.
            EnqueueDropColumn("dbo", "FAC_EDI_HISTO", "NumTiers", False)
            ' CpTiers is removed without being read, as in the other tables.
            EnqueueDropColumn("dbo", "FAC_EDI_HISTO", "CpTiers", False)

            ' As in the other tables, every row must have a NumeroTiers here, or this ALTER fails.
            Enqueue("ALTER TABLE [dbo].[FAC_EDI_HISTO] ALTER COLUMN [NumeroTiers] varchar(16) COLLATE French_CI_AS NOT NULL;")

            ' Rebuilt after the ALTER, because SQL Server will not alter a column that an index
            ' uses. It also comes before the view, which is bound to NumeroTiers and would
            ' likewise have blocked that ALTER.
            EnqueueCreateIndex("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_idx", "TypeTiers, NumeroTiers", "PRIMARY")

            ' One row per follow-up, so a history with no FAC_EDI_HISTO_SUIVI row is absent. Rang
            ' 0 reads 'Initial' and Rang n reads 'Relance n°n'. LblSuivi reads '[Non suivi]' when
            ' SuiviReponse is 0, 'Attente de réponse' when there is no CdReponse yet, 'Répondu le'
            ' plus the date for CdReponse 'OK', and 'Relancé le' plus the date otherwise. Style
            ' 103 prints the date as dd/mm/yyyy.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"SELECT dbo.FAC_EDI_HISTO.IdEditHisto," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO.TypeTiers," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO.NumeroTiers," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO.CdEdition," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO.CdAnnee," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO.TypeEdition," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO.ExtLinkID," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO.ExtLinkType," & Environment.NewLine &
"       (case when dbo.FAC_EDI_HISTO.TypeEdition=1 then 'Masse' else 'Ponctuelle' end) AS LblTypeEdition," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO.CdOrganisme," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO_SUIVI.Rang," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO_SUIVI.DtHeEdition," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO_SUIVI.SuiviReponse," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO_SUIVI.CdReponse," & Environment.NewLine &
"       dbo.FAC_EDI_HISTO_SUIVI.DtReponse," & Environment.NewLine &
"       (case when dbo.FAC_EDI_HISTO_SUIVI.Rang=0 then 'Initial' else 'Relance n°'+CONVERT(varchar(4),dbo.FAC_EDI_HISTO_SUIVI.Rang,0) end) AS LblRelance," & Environment.NewLine &
"       (case when dbo.FAC_EDI_HISTO_SUIVI.SuiviReponse=0 then '[Non suivi]' else case when dbo.FAC_EDI_HISTO_SUIVI.CdReponse IS NULL then 'Attente de réponse' else case when dbo.FAC_EDI_HISTO_SUIVI.CdReponse='OK' then 'Répondu le '+CONVERT(char(10),dbo.FAC_EDI_HISTO_SUIVI.DtReponse,103) else 'Relancé le '+CONVERT(char(10),dbo.FAC_EDI_HISTO_SUIVI.DtReponse,103) end end end) AS LblSuivi" & Environment.NewLine &
"FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
"INNER JOIN dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
"ON dbo.FAC_EDI_HISTO.IdEditHisto = dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto")

            ' 'I' inserts and returns the identity through @IdEditHisto, 'U' rewrites the row, and
            ' 'D' deletes it. Any other @MODE does nothing.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_EDI_HISTO" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdEditHisto int OUTPUT," & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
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
"            INSERT INTO dbo.FAC_EDI_HISTO" & Environment.NewLine &
"                   (TypeTiers," & Environment.NewLine &
"                    NumeroTiers," & Environment.NewLine &
"                    CdEdition," & Environment.NewLine &
"                    CdAnnee," & Environment.NewLine &
"                    TypeEdition," & Environment.NewLine &
"                    ExtLinkID," & Environment.NewLine &
"                    ExtLinkType," & Environment.NewLine &
"                    CdOrganisme)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@TypeTiers," & Environment.NewLine &
"                    @NumeroTiers," & Environment.NewLine &
"                    @CdEdition," & Environment.NewLine &
"                    @CdAnnee," & Environment.NewLine &
"                    @TypeEdition," & Environment.NewLine &
"                    @ExtLinkID," & Environment.NewLine &
"                    @ExtLinkType," & Environment.NewLine &
"                    @CdOrganisme);" & Environment.NewLine &
"            SET @IdEditHisto = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_EDI_HISTO" & Environment.NewLine &
"            SET TypeTiers=@TypeTiers," & Environment.NewLine &
"                NumeroTiers=@NumeroTiers," & Environment.NewLine &
"                CdEdition=@CdEdition," & Environment.NewLine &
"                CdAnnee=@CdAnnee," & Environment.NewLine &
"                TypeEdition=@TypeEdition," & Environment.NewLine &
"                ExtLinkID=@ExtLinkID," & Environment.NewLine &
"                ExtLinkType=@ExtLinkType," & Environment.NewLine &
"                CdOrganisme=@CdOrganisme" & Environment.NewLine &
"            WHERE IdEditHisto=@IdEditHisto;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
"            WHERE IdEditHisto = @IdEditHisto;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Reads FAC_EDI_HISTO directly, so it includes history rows that have no
            ' FAC_EDI_HISTO_SUIVI row. The V_FAC_EDI_HISTO variants leave those out and repeat
            ' each history once per follow-up.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_EDI_HISTO_Tiers" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers))" & Environment.NewLine &
"END")

            ' The table search above with the organisme added, still unsorted and including
            ' histories that have no follow-up.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_EDI_HISTO_TiersOrganisme" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @CdOrganisme char(5)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
"END")

            ' Returns one row per follow-up from V_FAC_EDI_HISTO, earlier ranks included, as long
            ' as no reply has been recorded for them.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_cherche_edit_fact_non_reponse" & Environment.NewLine &
"      @idEdit int, -- IDEdition" & Environment.NewLine &
"      @CdAnnee char(2), -- Code de l'année" & Environment.NewLine &
"      @DtLimite Datetime -- Date en-dessous de laquelle le rappel est généré" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"  SELECT *" & Environment.NewLine &
"  FROM dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
"  WHERE ((SuiviReponse=1)" & Environment.NewLine &
"         AND (CdEdition=@idEdit)" & Environment.NewLine &
"         AND (CdAnnee=@CdAnnee)" & Environment.NewLine &
"         AND (DtHeEdition<@DtLimite)" & Environment.NewLine &
"         AND (CdReponse Is Null))" & Environment.NewLine &
"  ORDER BY NumeroTiers ASC;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Reads V_FAC_EDI_HISTO, so it returns one row per follow-up with the labels the view
            ' computes, and it leaves out histories that have no follow-up yet.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_V_FAC_EDI_HISTO_Tiers" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers))" & Environment.NewLine &
"END")

            ' The view-based search restricted to one organisme. Like the previous one, it returns
            ' one row per follow-up, unsorted.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_V_FAC_EDI_HISTO_TiersOrganisme" & Environment.NewLine &
"       @TypeTiers int," & Environment.NewLine &
"       @NumeroTiers varchar(16)," & Environment.NewLine &
"       @CdOrganisme char(5)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
"     WHERE ((TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
"END")

        End Sub

        ''' <summary>
        ''' These procedures must be created after the register, the NumeroTiers columns and
        ''' V_FAC_EDI_HISTO exist, which is why this step runs last.
        ''' </summary>
        Private Sub Create_Other_SProc()

            ' The semicolon after the @MaxTiers default is required, because a WITH that opens a
            ' CTE must follow a terminated statement. A @MaxTiers of 0 or NULL becomes a cap of
            ' 100000 rows. @TypeFacture is a LIKE pattern: 'F' or 'P' selects one type and '%'
            ' selects both. A 'F' invoice qualifies only with no payment, and a 'P' invoice only
            ' once it has a titre. An invoice already linked to a mass edition (TypeEdition 1,
            ' ExtLinkType 1) of this @idEdit and year is left out. The category is taken from the
            ' tiers' latest period, so an invoice whose tiers is absent from dbo.TIERS drops out.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_cherche_edit_masse_cotisation" & Environment.NewLine &
"       @idEdit int," & Environment.NewLine &
"       @CdAnnee Char(2)," & Environment.NewLine &
"       @Departement varchar(3)," & Environment.NewLine &
"       @AdhCPL bit," & Environment.NewLine &
"       @AdhCPV bit," & Environment.NewLine &
"       @AdhHCP bit," & Environment.NewLine &
"       @AdhCPLV bit," & Environment.NewLine &
"       @CdTypeCotisation int," & Environment.NewLine &
"       @MaxTiers int," & Environment.NewLine &
"       @TypeFacture varchar(1)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine & Environment.NewLine &
"     WITH" & Environment.NewLine &
"     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT f.IdFacture," & Environment.NewLine &
"                f.NumeroTiers," & Environment.NewLine &
"                c.IdComplCotisation," & Environment.NewLine &
"                t.CategorieCheptelBovin" & Environment.NewLine &
"         FROM dbo.FAC_FACTURE f" & Environment.NewLine &
"         INNER JOIN dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
"         ON ((f.TypeTiers = t.TypeTiers) AND (f.NumeroTiers = t.NumeroTiers))" & Environment.NewLine &
"         INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
"         ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (f.Annee=@CdAnnee)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (f.DtMiseEnFact Is Not Null)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (f.Annule=0)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (f.TypeFacture LIKE @TypeFacture)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((f.TypeFacture='F') AND (f.NbPaiements=0)) -- Une facture doit n'avoir aucun paiement" & Environment.NewLine &
"                  OR" & Environment.NewLine &
"                 ((f.TypeFacture='P') AND (f.CdMuseTitre IS NOT NULL)) -- Un prélèvement doit avoir un n° de titre" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmp_Editions /* Création de la table temporaire contenant les éditions de masse relatives à un type d'édition*/" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmp_Facture" & Environment.NewLine &
"              LEFT JOIN" & Environment.NewLine &
"                   (SELECT IdEditHisto," & Environment.NewLine &
"                           ExtLinkID" & Environment.NewLine &
"                    FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
"                    WHERE ((TypeEdition=1)" & Environment.NewLine &
"                          AND" & Environment.NewLine &
"                          (CdEdition=@idEDit)" & Environment.NewLine &
"                          AND" & Environment.NewLine &
"                          (ExtLinkType=1)" & Environment.NewLine &
"                          AND" & Environment.NewLine &
"                          (CdAnnee = @CdAnnee))" & Environment.NewLine &
"                   ) AS edit" & Environment.NewLine &
"         ON tmp_Facture.IdFacture = edit.ExtLinkID" & Environment.NewLine &
"         WHERE edit.IdEditHisto Is Null" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmp_Editions" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                ((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
"                OR" & Environment.NewLine &
"                ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
"                OR" & Environment.NewLine &
"                (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
"                OR" & Environment.NewLine &
"                ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1))" & Environment.NewLine &
"               )" & Environment.NewLine &
"               AND (NumeroTiers LIKE @Departement)" & Environment.NewLine &
"        )" & Environment.NewLine & Environment.NewLine &
"     /* Renvoi des données */" & Environment.NewLine &
"     SELECT TOP (@MaxTiers)" & Environment.NewLine &
"            c.*" & Environment.NewLine &
"     FROM tmp_FiltreCategorie" & Environment.NewLine &
"     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
"     ON c.IdComplCotisation = tmp_FiltreCategorie.IdComplCotisation" & Environment.NewLine &
"     ORDER BY NumeroTiers;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Returns tiers rows, not invoices: one latest-period row per tiers that has an
            ' uncancelled invoice with something left to pay, put into billing before @DtLimite.
            ' An invoice never put into billing (DtMiseEnFact NULL) is not counted. @CdOrganisme
            ' is a LIKE pattern, and '%' covers every organisme. Grouping by organisme gives a
            ' tiers in debt with two organismes two rows in tmp_Impayes; since only ti.* is
            ' selected, DISTINCT folds them back into one. A NULL category counts as HCP.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_cherche_tiers_avec_impaye" & Environment.NewLine &
"       @CdOrganisme varchar(5), -- Organisme pour filtrage" & Environment.NewLine &
"       @DtLimite datetime, -- Date en-dessous de laquelle la facture est considérée impayée" & Environment.NewLine &
"       @AdhCPL bit," & Environment.NewLine &
"       @AdhCPV bit," & Environment.NewLine &
"       @AdhHCP bit," & Environment.NewLine &
"       @AdhCPLV bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     WITH" & Environment.NewLine &
"     tmp_Impayes /* Table avec les factures hors délai par organisme et par tiers */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT fa.CdOrganisme," & Environment.NewLine &
"         fa.TypeTiers, fa.NumeroTiers," & Environment.NewLine &
"         COUNT(fa.IdFacture) AS NbFactures," & Environment.NewLine &
"         SUM(fa.ResteAPayer) AS TotalAPayer" & Environment.NewLine &
vbTab & vbTab & " FROM dbo.V_FAC_FACTURE fa" & Environment.NewLine &
vbTab & vbTab & " WHERE ((fa.CdOrganisme LIKE @CdOrganisme) AND (fa.Annule=0) AND (fa.ResteAPayer>0) AND (fa.DtMiseEnFact<@DtLimite))" & Environment.NewLine &
vbTab & vbTab & " GROUP BY fa.CdOrganisme, fa.TypeTiers, fa.NumeroTiers" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT ti.*" & Environment.NewLine &
"         FROM tmp_Impayes imp" & Environment.NewLine &
"         INNER JOIN dbo.V_TIERS_DernierePeriode ti" & Environment.NewLine &
"         ON ((imp.TypeTiers=ti.TypeTiers) AND (imp.NumeroTiers=ti.NumeroTiers))" & Environment.NewLine &
"         WHERE (((ti.CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((ti.CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (((ti.CategorieCheptelBovin='HCP') OR (ti.CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((ti.CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
"        )" & Environment.NewLine & Environment.NewLine &
"     /* Renvoi des données */" & Environment.NewLine &
"     SELECT DISTINCT *" & Environment.NewLine &
"     FROM tmp_FiltreCategorie" & Environment.NewLine &
"     ORDER BY TypeTiers, NumeroTiers;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Receipts (TypeFacture 'R') of one prestation and year that are put into billing and
            ' not cancelled. Any edition of this @idEdit for the invoice, mass or single, already
            ' excludes it, since TypeEdition is not tested here as it is in the contribution
            ' search. A @MaxTiers of 0 or NULL becomes 100000.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_cherche_edit_masse_recu" & Environment.NewLine &
"       @idEdit int," & Environment.NewLine &
"       @CdAnnee Char(2)," & Environment.NewLine &
"       @CdPrestation int," & Environment.NewLine &
"       @MaxTiers int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine & Environment.NewLine &
"     WITH" & Environment.NewLine &
"     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT dbo.FAC_FACTURE.IDFacture," & Environment.NewLine &
"                dbo.TIERS.CategorieCheptelBovin" & Environment.NewLine &
"         FROM dbo.FAC_FACTURE" & Environment.NewLine &
"              INNER JOIN dbo.TIERS ON ((dbo.FAC_FACTURE.TypeTiers = dbo.TIERS.TypeTiers) AND (dbo.FAC_FACTURE.NumeroTiers = dbo.TIERS.NumeroTiers))" & Environment.NewLine &
"         WHERE ((dbo.FAC_FACTURE.CdPrestation=@CdPrestation)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.FAC_FACTURE.Annee=@CdAnnee)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.FAC_FACTURE.DtMiseEnFact Is Not Null)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.FAC_FACTURE.TypeFacture='R')" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.FAC_FACTURE.Annule=0))" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmp_Editions /* Création de la table temporaire contenant les éditions relatives à un type d'édition*/" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmp_Facture" & Environment.NewLine &
"              LEFT JOIN" & Environment.NewLine &
"                   (SELECT dbo.FAC_EDI_HISTO.IdEditHisto," & Environment.NewLine &
"                           dbo.FAC_EDI_HISTO.ExtLinkID" & Environment.NewLine &
"                    FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
"                    WHERE ((dbo.FAC_EDI_HISTO.CdEdition=@idEDit)" & Environment.NewLine &
"                          AND" & Environment.NewLine &
"                          (dbo.FAC_EDI_HISTO.ExtLinkType=1)" & Environment.NewLine &
"                          AND" & Environment.NewLine &
"                          (dbo.FAC_EDI_HISTO.CdAnnee = @CdAnnee))" & Environment.NewLine &
"                   ) AS Editions ON tmp_Facture.IdFacture = Editions.ExtLinkID" & Environment.NewLine &
"         WHERE Editions.IdEditHisto Is Null" & Environment.NewLine &
"        )" & Environment.NewLine & Environment.NewLine &
"     /* Renvoi des données */" & Environment.NewLine &
"     SELECT DISTINCT TOP (@MaxTiers)" & Environment.NewLine &
"            dbo.FAC_FACTURE.*" & Environment.NewLine &
"     FROM tmp_Editions" & Environment.NewLine &
"          INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_FACTURE.IdFacture = tmp_Editions.IdFacture" & Environment.NewLine &
"     ORDER BY NumeroTiers;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Keeps, for each mass edition of this @idEdit and year, only its highest Rang, which
            ' is the latest follow-up. It is returned when that follow-up was issued before
            ' @DtLimite and the linked invoice is of type 'F', put into billing, uncancelled,
            ' unpaid and without a titre. dbo.TIERS is joined on every period of the tiers, so the
            ' same history can come out several times; DISTINCT folds those repeats. A @MaxTiers
            ' of 0 or NULL becomes 100000.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_cherche_facture_a_relancer" & Environment.NewLine &
"       @idEdit int, -- IDEdition" & Environment.NewLine &
"       @CdAnnee char(2), -- Code de l'année" & Environment.NewLine &
"       @DtLimite Datetime, -- Date en-dessous de laquelle le rappel est généré" & Environment.NewLine &
"       @AdhCPL bit," & Environment.NewLine &
"       @AdhCPV bit," & Environment.NewLine &
"       @AdhHCP bit," & Environment.NewLine &
"       @AdhCPLV bit," & Environment.NewLine &
"       @MaxTiers int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine & Environment.NewLine &
"     WITH" & Environment.NewLine &
"     tmp_DernEdition /* Table avec les dernières editions factures pour l'année */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT dbo.V_FAC_EDI_HISTO.ExtLinkID," & Environment.NewLine &
"                dbo.V_FAC_EDI_HISTO.Rang," & Environment.NewLine &
"                dbo.V_FAC_EDI_HISTO.DtHeEdition," & Environment.NewLine &
"                dbo.V_FAC_EDI_HISTO.IDEditHisto," & Environment.NewLine &
"                dbo.TIERS.CategorieCheptelBovin" & Environment.NewLine &
"         FROM (" & Environment.NewLine &
"               SELECT dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto," & Environment.NewLine &
"                      Max(dbo.FAC_EDI_HISTO_SUIVI.Rang) AS MaxDeRang" & Environment.NewLine &
"               FROM dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
"               GROUP BY dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto" & Environment.NewLine &
"              ) AS MaxSuivi" & Environment.NewLine &
"         INNER JOIN dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
"         ON (MaxSuivi.MaxDeRang = dbo.V_FAC_EDI_HISTO.Rang)" & Environment.NewLine &
"            AND" & Environment.NewLine &
"            (MaxSuivi.CdEditHisto = dbo.V_FAC_EDI_HISTO.IdEditHisto)" & Environment.NewLine &
"         INNER JOIN dbo.TIERS" & Environment.NewLine &
"         ON ((dbo.V_FAC_EDI_HISTO.TypeTiers = dbo.TIERS.TypeTiers) AND (dbo.V_FAC_EDI_HISTO.NumeroTiers = dbo.TIERS.NumeroTiers))" & Environment.NewLine &
"         WHERE ((dbo.V_FAC_EDI_HISTO.CdEdition=@idEdit)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.V_FAC_EDI_HISTO.CdAnnee=@CdAnnee)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.V_FAC_EDI_HISTO.TypeEdition=1)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.V_FAC_EDI_HISTO.ExtLinkType=1))" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmp_Impaye" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT tmp_DernEdition.IdEditHisto," & Environment.NewLine &
"                tmp_DernEdition.CategorieCheptelBovin" & Environment.NewLine &
"         FROM tmp_DernEdition" & Environment.NewLine &
"              INNER JOIN dbo.V_FAC_FACTURE" & Environment.NewLine &
"              ON tmp_DernEdition.ExtLinkID=dbo.V_FAC_FACTURE.IdFacture" & Environment.NewLine &
"         WHERE ((tmp_DernEdition.DtHeEdition<@DtLimite)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.V_FAC_FACTURE.NbPaiements=0)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.V_FAC_FACTURE.TypeFacture='F')" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.V_FAC_FACTURE.DtTitre Is Null)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.V_FAC_FACTURE.DtMiseEnFact Is Not Null)" & Environment.NewLine &
"               AND" & Environment.NewLine &
"               (dbo.V_FAC_FACTURE.Annule=0))" & Environment.NewLine &
"        )," & Environment.NewLine &
"     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT *" & Environment.NewLine &
"         FROM tmp_Impaye" & Environment.NewLine &
"         WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
"        )" & Environment.NewLine & Environment.NewLine &
"     /* Renvoi des données */" & Environment.NewLine &
"     SELECT DISTINCT TOP (@MaxTiers)" & Environment.NewLine &
"            dbo.FAC_EDI_HISTO.*" & Environment.NewLine &
"     FROM tmp_FiltreCategorie" & Environment.NewLine &
"          INNER JOIN dbo.FAC_EDI_HISTO ON dbo.FAC_EDI_HISTO.IdEditHisto = tmp_FiltreCategorie.IdEditHisto" & Environment.NewLine &
"     ORDER BY NumeroTiers;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Reads FAC_TYPE_COTISATION by its id alone and uses no tiers column. No other step in
            ' this upgrade touches that table, so its place at the end does not depend on the
            ' other steps; it only requires the procedure to exist already, since it is altered.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_get_FAC_TYPE_COTISATION_Id" & Environment.NewLine &
"       @IdTypeCotisation int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
"     WHERE IdTypeCotisation=@IdTypeCotisation" & Environment.NewLine &
"END")

        End Sub

    End Class

End Namespace
