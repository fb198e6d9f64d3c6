' Upgrades a SQL Server database from schema version 46 to 47 by passing DDL and data-fix SQL
' texts to the inherited Enqueue helpers. FillSqlCommands drives the whole step. It drops obsolete
' ref tables and views, reworks SKB to carry a TypeBoucle code, and creates REFREP and
' REF_CC_BOVINS. It then builds a chain of schema-bound views over SKB and finally alters or
' creates the stored procedures that maintain SKB and the stats tables. Each private method only
' hands over SQL text, so correctness depends on the call order in FillSqlCommands: columns before
' the views that bind to them, and base views before the views built on them. The stats table and
' procedure must also come before the procedure that executes them.
Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Sealed and visible only inside its assembly, it declares no fields. Everything it produces
    ''' goes out through the inherited Enqueue helpers, in the order the calls are made.
    ''' </summary>
    Friend NotInheritable Class Version0046To0047Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Uses a fresh BelterexDataWorker and a new BelterexDataChecker for this step.
        ''' </summary>
        Public Sub New()
            ' The last two arguments match the source and target version numbers in the class
            ' name.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 46, 47)
        End Sub

        ''' <summary>
        ''' Builds the whole upgrade as an ordered list of SQL texts. Drops come first, then SKB is
        ''' reshaped, then reference tables and views are created. Procedures are altered or created
        ''' last because several of them read the new column, tables and views.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The old reference tables in schema ref are removed. REF_CC_BOVINS is recreated below
            ' in schema belterex.
            EnqueueDropTable("ref.MODELE_BOUCLE_BOVINS", True)
            ' No object created further down references the ref schema, so the new views and
            ' procedures do not depend on these two tables.
            EnqueueDropTable("ref.CC_BOVINS", True)
            EnqueueDropView("belterex.V_STOCK_N98_DISPO", True)
            EnqueueDropView("belterex.V_BOUCLES_N98_LIVREES", True)
            ' V_REBOUCLAGES is created again below under the same name, so dropping it here is
            ' what lets that CREATE VIEW succeed on a database where it already exists.
            EnqueueDropView("belterex.V_REBOUCLAGES", True)

            ' Must run before the views. Each new view selects b.TypeBoucle, and a WITH
            ' SCHEMABINDING view cannot be created over a column that does not exist yet. Running
            ' it first also means existing rows already carry TypeBoucle codes when the views are
            ' first queried.
            Maj_SKB()
            ' Nothing else here references REFREP, so its position only matters relative to its
            ' own drop. It is rebuilt empty because its method drops the table first.
            Create_REFREP()
            ' REF_CC_BOVINS is read by sp_recalc_TENUE_BOUCLES and sp_SPGLAF_StatBoucles, so it
            ' has to exist before either procedure is executed. SQL Server only resolves table
            ' names inside a procedure body when the procedure runs.
            Create_REF_CC_BOVINS()
            ' Creation follows the view chain: V_BOUCLES_BOVINES first, then
            ' V_BOUCLES_NAISSANCES_LIVREES on top of it, then V_STOCK_ELEVEUR_DISPO on top of
            ' that. Schema-bound views must reference existing objects, so swapping these calls
            ' makes the later CREATE VIEW fail.
            Create_V_BOUCLES_BOVINES()
            Create_V_BOUCLES_NAISSANCES_LIVREES()
            Create_V_STOCK_ELEVEUR_DISPO()
            ' V_REBOUCLAGES reads V_BOUCLES_BOVINES directly, so it only needs to follow
            ' Create_V_BOUCLES_BOVINES.
            Create_V_REBOUCLAGES()

            ' The next two methods use ALTER PROCEDURE, so belterex.sp_SPTBAF_V_SKB and
            ' stats.sp_Calcul_Etat_Stock_N98 must already exist in the target database, otherwise
            ' the ALTER fails.
            Maj_sp_SPTBAF_V_SKB()
            Maj_sp_Calcul_Etat_Stock_N98()
            ' Creates stats.TENUE_BOUCLES and stats.sp_recalc_TENUE_BOUCLES with plain CREATE
            ' statements and no prior drop, so this step fails if either object is already
            ' present.
            Maj_StatTenue()
            ' Altered last because its new body updates through V_BOUCLES_BOVINES and executes
            ' stats.sp_recalc_TENUE_BOUCLES and stats.sp_Calcul_Etat_Stock_N98, all of which are
            ' set up by the calls above.
            Maj_sp_SPGLAF_StatBoucles()
        End Sub

        ''' <summary>
        ''' Replaces the Fabriquant column of SKB with TypeBoucle and fills it from the TypeBou
        ''' code. Statements run top to bottom, and later UPDATEs overwrite earlier ones for TypeBou
        ''' '4', so a row's final code is the one from the last rule that matches it.
        ''' </summary>
        Private Sub Maj_SKB()
            ' SKB_idx11 is dropped here and recreated on TypeBoucle once that column exists, so
            ' the index name survives with a new key column. Creating it before the column exists
            ' would fail.
            EnqueueDropIndex("belterex.SKB", "SKB_idx11", True)
            ' Any data in Fabriquant is discarded; nothing in this step copies it elsewhere.
            EnqueueDropColumn("belterex", "SKB", "Fabriquant", True)
            ' varchar(3) is just long enough for the longest codes assigned below, such as 'N98',
            ' 'N10' and 'FIC'.
            EnqueueCreateColumn("belterex", "SKB", "TypeBoucle", "varchar(3)", True)
            ' Recreated as a plain non-unique index, since many rows share each TypeBoucle value
            ' and the views and procedures filter on codes such as N98, N10, R1 and R2.
            EnqueueCreateIndex("belterex.SKB", "SKB_idx11",
                               "TypeBoucle", "INDEX")

            ' Fills a missing CpBovin with 'FR' for TypeBou '4' rows only. sp_SPTBAF_V_SKB carries
            ' the same statement, so the rule still applies after this step.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.CpBovin = 'FR' WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CpBovin IS NULL));")
            ' One-to-one mapping for the simple types: TypeBou '1' becomes T1, '2' T2, '5' N2, '7'
            ' R1 and '8' R2. There is no step for TypeBou '3' here, whereas sp_SPTBAF_V_SKB maps
            ' it to T3. Rows with any other TypeBou value get no code from this method.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'T1' WHERE (belterex.SKB.TypeBou='1');")
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'T2' WHERE (belterex.SKB.TypeBou='2');")
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N2' WHERE (belterex.SKB.TypeBou='5');")
            ' R1 and R2 are the codes V_REBOUCLAGES filters on, so these two statements decide
            ' which SKB entries count as rebouclages in the tenue statistics.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'R1' WHERE (belterex.SKB.TypeBou='7');")
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'R2' WHERE (belterex.SKB.TypeBou='8');")

            ' Every TypeBou '4' row is first set to N1, and the following statements narrow that
            ' default. Order matters: the N10 update must come after the N98 date update so that a
            ' row matching both ends as N10.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N1' WHERE (belterex.SKB.TypeBou='4');")
            ' A TypeBou '4' row with no TDLivr, or delivered on or after the date literal, becomes
            ' N98. The string literal is converted under the session's DATEFORMAT and language
            ' settings, which decide whether its first two digits are read as the day or the
            ' month.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98' WHERE ((belterex.SKB.TypeBou='4') AND ((TDLivr>='01/04/2003') OR (TDLivr IS NULL)));")
            ' Any TypeBou '4' row with an Electro value ends as N10 whatever the previous step
            ' set. Example: TDLivr NULL with Electro filled goes N1, then N98, then N10.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N10' WHERE ((belterex.SKB.TypeBou='4') AND (Electro IS NOT NULL));")

            ' Only rows still N1 after the date and Electro steps are reconsidered here, and both
            ' bounds are exclusive, so a Bovin equal to either literal stays N1. Example:
            ' Departement '67', Bovin '6770100000', TDLivr before the cutoff and no Electro goes
            ' to N1 and is skipped by the N98 and N10 steps. It is then matched here and set to
            ' N98.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98' WHERE ((belterex.SKB.TypeBoucle='N1') AND (Departement='67') AND (Bovin>'6770085500') AND (Bovin<'6770999999'));")
            ' Same idea for Departement '68' with a prefix test: any row still N1 whose Bovin
            ' starts with '6868' becomes N98.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98' WHERE ((belterex.SKB.TypeBoucle='N1') AND (Departement='68') AND (Bovin like '6868%'));")

            ' FIC is applied only to rows still N1 at this point, so a row already set to N98 or
            ' N10 keeps that code even when its Bovin matches the prefix.
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'FIC' WHERE ((belterex.SKB.TypeBoucle='N1') AND (Departement='67') AND (Bovin like '6769%'));")
            Enqueue("UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'FIC' WHERE ((belterex.SKB.TypeBoucle='N1') AND (Departement='68') AND (Bovin like '680%'));")
        End Sub

        ''' <summary>
        ''' Creates REFREP with four single-column lookup indexes and a procedure that inserts one
        ''' row from string parameters.
        ''' </summary>
        Private Sub Create_REFREP()
            ' Dropping first lets the CREATE TABLE below succeed even when REFREP exists, at the
            ' cost of any rows it held; nothing here reloads them.
            EnqueueDropTable("belterex.REFREP", True)
            ' The clustered key allows one row per CodeFab, TypPdt, RefPdt and CodeEspece.
            ' French_CI_AS compares case-insensitively but accent-sensitively, so codes differing
            ' only by letter case collide on the key. The table is placed on filegroup BELTEREX.
            EnqueueWithInfo("CREATE TABLE [belterex].[REFREP] (" + Environment.NewLine +
                             "  [CodeFab] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [NomFab] varchar(30) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [TypPdt] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [RefPdt] char(8) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [CodeEspece] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [DescPdt] varchar(50) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [CodePdtIE] varchar(6) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [TypRep] varchar(1) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [TypLecElec] varchar(1) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [CodePdtAcc] varchar(3) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [FoPaFe] varchar(2) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [FoPaMa] varchar(2) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [TDDaDeVa] datetime NOT NULL," + Environment.NewLine +
                             "  [TDDaFiVa] datetime NULL," + Environment.NewLine +
                             "  CONSTRAINT [REFREP_pk] PRIMARY KEY CLUSTERED ([CodeFab], [TypPdt], [RefPdt], [CodeEspece])" + Environment.NewLine +
                             "    WITH (" + Environment.NewLine +
                             "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                             "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                             ")" + Environment.NewLine +
                             "ON [BELTEREX]")

            ' Each index covers one non-key column, so lookups by TypRep, CodePdtIE, CodePdtAcc or
            ' TDDaFiVa alone can use them. The key columns are already served by the clustered
            ' primary key.
            EnqueueCreateIndex("belterex.REFREP", "REFREP_idx", "TypRep", "INDEX")
            EnqueueCreateIndex("belterex.REFREP", "REFREP_idx2", "CodePdtIE", "INDEX")
            EnqueueCreateIndex("belterex.REFREP", "REFREP_idx3", "CodePdtAcc", "INDEX")
            EnqueueCreateIndex("belterex.REFREP", "REFREP_idx4", "TDDaFiVa", "INDEX")

            ' Dropped before the CREATE PROCEDURE below, because CREATE fails when the name
            ' already exists.
            EnqueueDropProcedure("belterex.sp_SPTBCH_VS_REFREP", True)
            ' Inserts exactly one REFREP row per call. Dates arrive as varchar(10) and are
            ' converted with style 102, which reads the yyyy.mm.dd layout. A NULL @TDDaFiVa yields
            ' a NULL end date, while a NULL @TDDaDeVa violates the NOT NULL TDDaDeVa column. A
            ' call that repeats an existing CodeFab, TypPdt, RefPdt and CodeEspece fails on the
            ' primary key, since IGNORE_DUP_KEY is OFF.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_REFREP" + Environment.NewLine +
                             "       @CodeFab char(1)," + Environment.NewLine +
                             "       @NomFab varchar(30)," + Environment.NewLine +
                             "       @TypPdt char(1)," + Environment.NewLine +
                             "       @RefPdt char(8)," + Environment.NewLine +
                             "       @CodeEspece char(1)," + Environment.NewLine +
                             "       @DescPdt varchar(50)," + Environment.NewLine +
                             "       @CodePdtIE varchar(6)," + Environment.NewLine +
                             "       @TypRep varchar(1)," + Environment.NewLine +
                             "       @TypLecElec varchar(1)," + Environment.NewLine +
                             "       @CodePdtAcc varchar(3)," + Environment.NewLine +
                             "       @FoPaFe varchar(2)," + Environment.NewLine +
                             "       @FoPaMa varchar(2)," + Environment.NewLine +
                             "       @TDDaDeVa varchar(10)," + Environment.NewLine +
                             "       @TDDaFiVa varchar(10)" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine + Environment.NewLine +
                             "     INSERT INTO belterex.REFREP" + Environment.NewLine +
                             "         (CodeFab," + Environment.NewLine +
                             "          NomFab," + Environment.NewLine +
                             "          TypPdt," + Environment.NewLine +
                             "          RefPdt," + Environment.NewLine +
                             "          CodeEspece," + Environment.NewLine +
                             "          DescPdt," + Environment.NewLine +
                             "          CodePdtIE," + Environment.NewLine +
                             "          TypRep," + Environment.NewLine +
                             "          TypLecElec," + Environment.NewLine +
                             "          CodePdtAcc," + Environment.NewLine +
                             "          FoPaFe," + Environment.NewLine +
                             "          FoPaMa," + Environment.NewLine +
                             "          TDDaDeVa," + Environment.NewLine +
                             "          TDDaFiVa)" + Environment.NewLine +
                             "     VALUES" + Environment.NewLine +
                             "         (@CodeFab," + Environment.NewLine +
                             "          @NomFab," + Environment.NewLine +
                             "          @TypPdt," + Environment.NewLine +
                             "          @RefPdt," + Environment.NewLine +
                             "          @CodeEspece," + Environment.NewLine +
                             "          @DescPdt," + Environment.NewLine +
                             "          @CodePdtIE," + Environment.NewLine +
                             "          @TypRep," + Environment.NewLine +
                             "          @TypLecElec," + Environment.NewLine +
                             "          @CodePdtAcc," + Environment.NewLine +
                             "          @FoPaFe," + Environment.NewLine +
                             "          @FoPaMa," + Environment.NewLine +
                             "          CONVERT(datetime, @TDDaDeVa, 102)," + Environment.NewLine +
                             "          CONVERT(datetime, @TDDaFiVa, 102));" + Environment.NewLine + Environment.NewLine +
                             "END")
        End Sub

        ''' <summary>
        ''' Maps each NuCahCharg to a TypeBoucle, a manufacturer and up to two product references.
        ''' sp_recalc_TENUE_BOUCLES reads its distinct N98 and N10 product combinations as the list
        ''' of products to report on.
        ''' </summary>
        Private Sub Create_REF_CC_BOVINS()
            ' One row per NuCahCharg. sp_SPGLAF_StatBoucles joins on this key to copy product
            ' references into SKB. Unlike REFREP, no drop precedes this CREATE, so the table must
            ' not already exist in the belterex schema. TypeBoucle has no explicit collation and
            ' takes the database default.
            EnqueueWithInfo("CREATE TABLE [belterex].[REF_CC_BOVINS] (" + Environment.NewLine +
                             "  [NuCahCharg] varchar(10) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [TypeBoucle] varchar(3) NOT NULL," + Environment.NewLine +
                             "  [Electronisation] bit NOT NULL," + Environment.NewLine +
                             "  [CodeFab] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [CodeEspece] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [TypPdt] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [RepPdt1] varchar(8) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [RepPdt2] varchar(8) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  CONSTRAINT [REF_CC_BOVINS_pk] PRIMARY KEY CLUSTERED ([NuCahCharg])" + Environment.NewLine +
                             "    WITH (" + Environment.NewLine +
                             "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                             "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                             ")" + Environment.NewLine +
                             "ON [BELTEREX]")

            ' The primary key already serves lookups by NuCahCharg; this index serves filtering by
            ' Departement.
            EnqueueCreateIndex("belterex.REF_CC_BOVINS", "REF_CC_BOVINS_idx", "Departement", "INDEX")
            ' idx2 and idx3 share the CodeFab, CodeEspece and TypPdt prefix and end in RepPdt1 or
            ' RepPdt2 respectively. These match the two product references that
            ' sp_SPGLAF_StatBoucles copies into SKB depending on TypeBoucle.
            EnqueueCreateIndex("belterex.REF_CC_BOVINS", "REF_CC_BOVINS_idx2", "CodeFab, CodeEspece, TypPdt, RepPdt1", "INDEX")
            EnqueueCreateIndex("belterex.REF_CC_BOVINS", "REF_CC_BOVINS_idx3", "CodeFab, CodeEspece, TypPdt, RepPdt2", "INDEX")
        End Sub

        ''' <summary>
        ''' Base of the view chain: every SKB column listed plus the NuCahCharg of the matching COF
        ''' row.
        ''' </summary>
        Private Sub Create_V_BOUCLES_BOVINES()
            ' The INNER JOIN leaves out SKB rows whose NuComFab is NULL or has no COF match, so
            ' those rows are invisible to every view built on this one and to the updates in
            ' sp_SPGLAF_StatBoucles. That procedure fills NuComFab from CMO first, which brings
            ' more rows in. WITH SCHEMABINDING requires the two-part names used here. If COF holds
            ' several rows with one NuComFab, the SKB row appears once per match.
            EnqueueWithInfo("CREATE VIEW belterex.V_BOUCLES_BOVINES" + Environment.NewLine +
                             "WITH SCHEMABINDING" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "  SELECT b.CodUtil," + Environment.NewLine +
                             "  " + vbTab + vbTab + " b.TDaUtil," + Environment.NewLine +
                             "         b.NuCom," + Environment.NewLine +
                             "         b.NuCompRendu," + Environment.NewLine +
                             "         b.NuEnt," + Environment.NewLine +
                             "         b.TypeBou," + Environment.NewLine +
                             "         b.Cheptel," + Environment.NewLine +
                             "         b.CpBovin," + Environment.NewLine +
                             "         b.Bovin," + Environment.NewLine +
                             "         b.NuSerie," + Environment.NewLine +
                             "         b.NuTrav," + Environment.NewLine +
                             "         b.CodReb," + Environment.NewLine +
                             "         b.TDComm," + Environment.NewLine +
                             "         b.TDLivr," + Environment.NewLine +
                             "         b.TDRetour," + Environment.NewLine +
                             "         b.CodRetour," + Environment.NewLine +
                             "         b.NuComFab," + Environment.NewLine +
                             "         b.TDAttribution," + Environment.NewLine +
                             "         b.Electro," + Environment.NewLine +
                             "         b.CodeFab," + Environment.NewLine +
                             "         b.CodeEspece," + Environment.NewLine +
                             "         b.TypPdt," + Environment.NewLine +
                             "         b.RepPdt1," + Environment.NewLine +
                             "         b.RepPdt2," + Environment.NewLine +
                             "         b.Departement," + Environment.NewLine +
                             "         b.TypeBoucle," + Environment.NewLine +
                             "         cf.NuCahCharg" + Environment.NewLine +
                             "  FROM belterex.SKB b" + Environment.NewLine +
                             "  INNER JOIN belterex.COF cf ON b.NuComFab = cf.NuComFab;")
        End Sub

        ''' <summary>
        ''' Narrows V_BOUCLES_BOVINES to N98 and N10 rows that have a delivery date.
        ''' </summary>
        Private Sub Create_V_BOUCLES_NAISSANCES_LIVREES()
            ' A row needs both a TypeBoucle of N98 or N10 and a non-NULL TDLivr. Example: an N98
            ' row with TDLivr NULL is excluded here, and therefore from V_STOCK_ELEVEUR_DISPO and
            ' the stock figures. Because this view is schema-bound to V_BOUCLES_BOVINES, that view
            ' cannot be dropped or altered while this one exists.
            EnqueueWithInfo("CREATE VIEW belterex.V_BOUCLES_NAISSANCES_LIVREES" + Environment.NewLine +
                             "WITH SCHEMABINDING" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "SELECT b.CodUtil," + Environment.NewLine +
                             "       b.TDaUtil," + Environment.NewLine +
                             "       b.NuCom," + Environment.NewLine +
                             "       b.NuCompRendu," + Environment.NewLine +
                             "       b.NuEnt," + Environment.NewLine +
                             "       b.TypeBou," + Environment.NewLine +
                             "       b.Cheptel," + Environment.NewLine +
                             "       b.CpBovin," + Environment.NewLine +
                             "       b.Bovin," + Environment.NewLine +
                             "       b.NuSerie," + Environment.NewLine +
                             "       b.NuTrav," + Environment.NewLine +
                             "       b.CodReb," + Environment.NewLine +
                             "       b.TDComm," + Environment.NewLine +
                             "       b.TDLivr," + Environment.NewLine +
                             "       b.TDRetour," + Environment.NewLine +
                             "       b.CodRetour," + Environment.NewLine +
                             "       b.NuComFab," + Environment.NewLine +
                             "       b.TDAttribution," + Environment.NewLine +
                             "       b.Electro," + Environment.NewLine +
                             "       b.CodeFab," + Environment.NewLine +
                             "       b.CodeEspece," + Environment.NewLine +
                             "       b.TypPdt," + Environment.NewLine +
                             "       b.RepPdt1," + Environment.NewLine +
                             "       b.RepPdt2," + Environment.NewLine +
                             "       b.Departement," + Environment.NewLine +
                             "       b.TypeBoucle," + Environment.NewLine +
                             "       b.NuCahCharg" + Environment.NewLine +
                             "FROM   belterex.V_BOUCLES_BOVINES b" + Environment.NewLine +
                             "WHERE  (((b.TypeBoucle = 'N98') OR (b.TypeBoucle='N10')) AND (b.TDLivr IS NOT NULL));")
        End Sub

        ''' <summary>
        ''' Keeps the delivered N98 and N10 rows whose CodUtil is NULL or '5';
        ''' sp_Calcul_Etat_Stock_N98 counts these per Cheptel.
        ''' </summary>
        Private Sub Create_V_STOCK_ELEVEUR_DISPO()
            ' Rows with any other CodUtil are left out, and every row here has a TDLivr because
            ' the source view requires one. sp_Calcul_Etat_Stock_N98 counts this view twice: in
            ' full for StockActuel, and limited by TDAttribution for StockPlus2ans. Example: a
            ' Cheptel with three rows here, one of them with TDAttribution more than two years
            ' before the latest SKB TDaUtil, gets StockActuel 3 and StockPlus2ans 1.
            EnqueueWithInfo("CREATE VIEW belterex.V_STOCK_ELEVEUR_DISPO" + Environment.NewLine +
                             "WITH SCHEMABINDING" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "SELECT b.CodUtil," + Environment.NewLine +
                             "       b.TDaUtil," + Environment.NewLine +
                             "       b.NuCom," + Environment.NewLine +
                             "       b.NuCompRendu," + Environment.NewLine +
                             "       b.NuEnt," + Environment.NewLine +
                             "       b.TypeBou," + Environment.NewLine +
                             "       b.Cheptel," + Environment.NewLine +
                             "       b.CpBovin," + Environment.NewLine +
                             "       b.Bovin," + Environment.NewLine +
                             "       b.NuSerie," + Environment.NewLine +
                             "       b.NuTrav," + Environment.NewLine +
                             "       b.CodReb," + Environment.NewLine +
                             "       b.TDComm," + Environment.NewLine +
                             "       b.TDLivr," + Environment.NewLine +
                             "       b.TDRetour," + Environment.NewLine +
                             "       b.CodRetour," + Environment.NewLine +
                             "       b.NuComFab," + Environment.NewLine +
                             "       b.TDAttribution," + Environment.NewLine +
                             "       b.Electro," + Environment.NewLine +
                             "       b.CodeFab," + Environment.NewLine +
                             "       b.CodeEspece," + Environment.NewLine +
                             "       b.TypPdt," + Environment.NewLine +
                             "       b.RepPdt1," + Environment.NewLine +
                             "       b.RepPdt2," + Environment.NewLine +
                             "       b.Departement," + Environment.NewLine +
                             "       b.TypeBoucle," + Environment.NewLine +
                             "       b.NuCahCharg" + Environment.NewLine +
                             "FROM   belterex.V_BOUCLES_NAISSANCES_LIVREES b" + Environment.NewLine +
                             "WHERE  ((b.CodUtil IS NULL) OR (b.CodUtil = '5'));")
        End Sub

        ''' <summary>
        ''' Selects the R1 and R2 rows that sp_recalc_TENUE_BOUCLES counts as rebouclage orders.
        ''' </summary>
        Private Sub Create_V_REBOUCLAGES()
            ' LIKE with a pattern that has no wildcard acts like equality here, so R1 rows need
            ' CodUtil '1' while R2 rows accept CodUtil '1' or NULL. Example: an R1 row with
            ' CodUtil NULL is excluded, while an R2 row with CodUtil NULL is included. Rows
            ' lacking NuComFab or a COF match never reach this view through V_BOUCLES_BOVINES.
            EnqueueWithInfo("CREATE VIEW belterex.V_REBOUCLAGES" + Environment.NewLine +
                             "WITH SCHEMABINDING" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "  SELECT b.CodUtil," + Environment.NewLine +
                             "       b.TDaUtil," + Environment.NewLine +
                             "       b.NuCom," + Environment.NewLine +
                             "       b.NuCompRendu," + Environment.NewLine +
                             "       b.NuEnt," + Environment.NewLine +
                             "       b.TypeBou," + Environment.NewLine +
                             "       b.Cheptel," + Environment.NewLine +
                             "       b.CpBovin," + Environment.NewLine +
                             "       b.Bovin," + Environment.NewLine +
                             "       b.NuSerie," + Environment.NewLine +
                             "       b.NuTrav," + Environment.NewLine +
                             "       b.CodReb," + Environment.NewLine +
                             "       b.TDComm," + Environment.NewLine +
                             "       b.TDLivr," + Environment.NewLine +
                             "       b.TDRetour," + Environment.NewLine +
                             "       b.CodRetour," + Environment.NewLine +
                             "       b.NuComFab," + Environment.NewLine +
                             "       b.TDAttribution," + Environment.NewLine +
                             "       b.Electro," + Environment.NewLine +
                             "       b.CodeFab," + Environment.NewLine +
                             "       b.CodeEspece," + Environment.NewLine +
                             "       b.TypPdt," + Environment.NewLine +
                             "       b.RepPdt1," + Environment.NewLine +
                             "       b.RepPdt2," + Environment.NewLine +
                             "       b.Departement," + Environment.NewLine +
                             "       b.TypeBoucle," + Environment.NewLine +
                             "       b.NuCahCharg" + Environment.NewLine +
                             "  FROM   belterex.V_BOUCLES_BOVINES b" + Environment.NewLine +
                             "  WHERE ((TypeBoucle like 'R1') AND (CodUtil='1'))" + Environment.NewLine +
                             "        OR" + Environment.NewLine +
                             "        ((TypeBoucle like 'R2') AND ((CodUtil='1') OR (CodUtil IS NULL)));")
        End Sub

        ''' <summary>
        ''' Redefines the SKB maintenance procedure so that each run recomputes TDAttribution for
        ''' TypeBou '4' rows and TypeBoucle for every mapped TypeBou.
        ''' </summary>
        Private Sub Maj_sp_SPTBAF_V_SKB()
            ' Statement order defines the result. CpBovin defaults come first, then TDAttribution
            ' is taken from TDaUtil when CodUtil is '5' or from TDLivr when CodUtil is NULL. The
            ' TypeBoucle rules follow in the same sequence as Maj_SKB, plus a T3 step. The FIC
            ' rules here test TypeBou '4' instead of TypeBoucle 'N1', so they also override
            ' earlier N98 and N10 results. MajDtAttributionSKB runs last, after every TypeBoucle
            ' is set.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_V_SKB" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine + Environment.NewLine +
                             "  /* BELTEREX - Nettoyage de SKB */" + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.CpBovin = 'FR'" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CpBovin IS NULL));" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TDAttribution = belterex.skb.TDaUtil" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil='5'));" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TDAttribution = belterex.SKB.TDLivr" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil is null));" + Environment.NewLine + Environment.NewLine + Environment.NewLine +
                             "  /* BELTEREX - Mise à jour du pointeur 'TypeBoucle' */" + Environment.NewLine +
                             "  UPDATE belterex.SKB" + Environment.NewLine +
                             "  SET belterex.SKB.TypeBoucle = 'T1'" + Environment.NewLine +
                             "  WHERE (belterex.SKB.TypeBou='1');" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB" + Environment.NewLine +
                             "  SET belterex.SKB.TypeBoucle = 'T2'" + Environment.NewLine +
                             "  WHERE (belterex.SKB.TypeBou='2');" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB" + Environment.NewLine +
                             "  SET belterex.SKB.TypeBoucle = 'T3'" + Environment.NewLine +
                             "  WHERE (belterex.SKB.TypeBou='3');" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB" + Environment.NewLine +
                             "  SET belterex.SKB.TypeBoucle = 'N2'" + Environment.NewLine +
                             "  WHERE (belterex.SKB.TypeBou='5');" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB" + Environment.NewLine +
                             "  SET belterex.SKB.TypeBoucle = 'R1'" + Environment.NewLine +
                             "  WHERE (belterex.SKB.TypeBou='7');" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB" + Environment.NewLine +
                             "  SET belterex.SKB.TypeBoucle = 'R2'" + Environment.NewLine +
                             "  WHERE (belterex.SKB.TypeBou='8');" + Environment.NewLine + Environment.NewLine +
                             "  -- Cas des TypeBou=4 --" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N1'" + Environment.NewLine +
                             "  WHERE (belterex.SKB.TypeBou='4');" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98'" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBou='4') AND ((TDLivr>='01/04/2003') OR (TDLivr IS NULL)));" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N10'" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBou='4') AND (Electro IS NOT NULL));" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98'" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBoucle='N1') AND (Departement='67') AND (Bovin>'6770085500') AND (Bovin<'6770999999'));" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98'" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBoucle='N1') AND (Departement='68') AND (Bovin like '6868%'));" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'FIC'" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBou='4') AND (Departement='67') AND (Bovin like '6769%'));" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'FIC'" + Environment.NewLine +
                             "  WHERE ((belterex.SKB.TypeBou='4') AND (Departement='68') AND (Bovin like '680%'));" + Environment.NewLine + Environment.NewLine +
                             "  /* Mise à jour de la date d'attribution par rapport à stats.BDN_ATTRIBUTION_N98 */" + Environment.NewLine +
                             "  EXEC belterex.MajDtAttributionSKB;" + Environment.NewLine + Environment.NewLine +
                             "END")
        End Sub

        ''' <summary>
        ''' Rebuilds stats.ETAT_STOCK_N98 in full on every run. The last step derives
        ''' TauxStockRestant as StockTotal divided by NbNaissances12mois, times 100, using
        ''' decimal(7,2) operands. Example: StockActuel 6 and StockEnCommande 4 give StockTotal 10,
        ''' and with 40 births the rate is 25. Holdings with no births in the window are skipped, so
        ''' their rate keeps whatever the INSERT left. Updates join on Cheptel alone, so CHS rows
        ''' sharing a Cheptel under different CpCheptel values receive the same counts.
        ''' </summary>
        Private Sub Maj_sp_Calcul_Etat_Stock_N98()
            ' TRUNCATE empties the table, then the INSERT adds one row per CHS entry, with
            ' NbTotalBovins defaulting to 0 when the LEFT JOIN finds no match. Each later figure
            ' takes two steps: an UPDATE joined on Cheptel fills holdings that have data, and a
            ' second UPDATE turns the remaining NULLs into 0. Reference dates are the latest
            ' TDNais in MVT and the latest TDaUtil in SKB, not today. On an empty MVT both dates
            ' compare as NULL, so the birth and female counts end as 0.
            EnqueueWithInfo("ALTER PROCEDURE stats.sp_Calcul_Etat_Stock_N98" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine + Environment.NewLine +
                             "     -- Cette procédure recharge les données concernant l'état du stock de N98 par éleveur" + Environment.NewLine +
                             "     -- Table : stats.ETAT_STOCK_N98" + Environment.NewLine + Environment.NewLine +
                             "     /* Utilise les tables" + Environment.NewLine +
                             "                - belterex.MVT" + Environment.NewLine +
                             "                - belterex.SKB" + Environment.NewLine +
                             "                - belterex.LCM" + Environment.NewLine +
                             "                - belterex.CMO" + Environment.NewLine +
                             "     */" + Environment.NewLine + Environment.NewLine + Environment.NewLine + Environment.NewLine +
                             "     -- Recherche de la date de copie du fichier MVT" + Environment.NewLine +
                             "     DECLARE @DtFicMVT datetime;" + Environment.NewLine +
                             "     SELECT @DtFicMVT = (SELECT Max(TDNais) AS MaxDeTDNais" + Environment.NewLine +
                             "                         FROM belterex.MVT);" + Environment.NewLine + Environment.NewLine +
                             "     -- Recherche de la date de copie du fichier SKB" + Environment.NewLine +
                             "     DECLARE @DtFicSKB datetime;" + Environment.NewLine +
                             "     SELECT @DtFicSKB = (SELECT Max(TDaUtil) AS MaxDeTDaUtil" + Environment.NewLine +
                             "                         FROM belterex.SKB);" + Environment.NewLine + Environment.NewLine +
                             "     -- Vidage de la TABLE" + Environment.NewLine +
                             "     TRUNCATE TABLE stats.ETAT_STOCK_N98;" + Environment.NewLine + Environment.NewLine +
                             "     -- Chargement de tous les éleveurs connus" + Environment.NewLine +
                             "     INSERT INTO stats.ETAT_STOCK_N98 (Cheptel, NbTotalBovins, DtMajMVT, DtMajSKB)" + Environment.NewLine +
                             "     SELECT c.Cheptel," + Environment.NewLine +
                             "            ISNULL(m.NbBovin, 0) As NbBovins," + Environment.NewLine +
                             "            @DtFicMVT AS DtMajMVT," + Environment.NewLine +
                             "            @DtFicSKB AS DtMajSKB" + Environment.NewLine +
                             "     FROM belterex.CHS c" + Environment.NewLine +
                             "     LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" + Environment.NewLine +
                             "     ON ((c.CpCheptel=m.CpCheptel) AND (c.Cheptel=m.Cheptel));" + Environment.NewLine + Environment.NewLine +
                             "     -- Chargement du nombre de naissances des 12 derniers mois" + Environment.NewLine +
                             "     UPDATE e" + Environment.NewLine +
                             "     SET e.NbNaissances12mois = Naissances12mois.NbNaissances" + Environment.NewLine +
                             "     FROM" + Environment.NewLine +
                             "       (SELECT m.Cheptel," + Environment.NewLine +
                             "               Count(m.Bovin) AS NbNaissances" + Environment.NewLine +
                             "        FROM belterex.MVT m" + Environment.NewLine +
                             "        WHERE ((m.TDNais>=DATEADD(year,-1,@DtFicMVT))" + Environment.NewLine +
                             "           AND (m.CauseE='N')" + Environment.NewLine +
                             "           AND (m.Bovin Not Like '6769%'))" + Environment.NewLine +
                             "        GROUP BY m.Cheptel" + Environment.NewLine +
                             "       ) AS Naissances12mois" + Environment.NewLine +
                             "       INNER JOIN stats.ETAT_STOCK_N98 e" + Environment.NewLine +
                             "       ON Naissances12mois.Cheptel = e.Cheptel;" + Environment.NewLine + Environment.NewLine +
                             "     UPDATE stats.ETAT_STOCK_N98" + Environment.NewLine +
                             "     SET NbNaissances12mois = 0" + Environment.NewLine +
                             "     WHERE NbNaissances12mois IS NULL;" + Environment.NewLine + Environment.NewLine +
                             "     -- Chargement du nombre de femelles de plus de 12 mois" + Environment.NewLine +
                             "     UPDATE e" + Environment.NewLine +
                             "     SET e.NbFemellesPlus1an = FemellesPlus1an.NbFemelles" + Environment.NewLine +
                             "     FROM" + Environment.NewLine +
                             "       (SELECT m.Cheptel, Count(m.Bovin) AS NbFemelles" + Environment.NewLine +
                             "        FROM belterex.MVT m" + Environment.NewLine +
                             "        WHERE ((m.Sexe='2')" + Environment.NewLine +
                             "           AND (m.TDNais<DateAdd(year,-1,@DtFicMVT))" + Environment.NewLine +
                             "           AND (m.TDsortie Is Null))" + Environment.NewLine +
                             "        GROUP BY m.Cheptel" + Environment.NewLine +
                             "       ) AS FemellesPlus1an" + Environment.NewLine +
                             "       INNER JOIN stats.ETAT_STOCK_N98 e" + Environment.NewLine +
                             "       ON FemellesPlus1an.Cheptel = e.Cheptel;" + Environment.NewLine + Environment.NewLine +
                             "     UPDATE stats.ETAT_STOCK_N98" + Environment.NewLine +
                             "     SET NbFemellesPlus1an = 0" + Environment.NewLine +
                             "     WHERE NbFemellesPlus1an IS NULL;" + Environment.NewLine + Environment.NewLine +
                             "     -- Chargement du stock actuel de boucles" + Environment.NewLine +
                             "     UPDATE e" + Environment.NewLine +
                             "     SET e.StockActuel = Stock.NbN98" + Environment.NewLine +
                             "     FROM" + Environment.NewLine +
                             "       (SELECT s.Cheptel," + Environment.NewLine +
                             "               Count(s.Bovin) AS NbN98" + Environment.NewLine +
                             "        FROM belterex.V_STOCK_ELEVEUR_DISPO s" + Environment.NewLine +
                             "        GROUP BY s.Cheptel" + Environment.NewLine +
                             "       ) AS Stock" + Environment.NewLine +
                             "       INNER JOIN stats.ETAT_STOCK_N98 e" + Environment.NewLine +
                             "       ON Stock.Cheptel = e.Cheptel;" + Environment.NewLine + Environment.NewLine +
                             "     UPDATE stats.ETAT_STOCK_N98" + Environment.NewLine +
                             "     SET StockActuel = 0" + Environment.NewLine +
                             "     WHERE StockActuel IS NULL;" + Environment.NewLine + Environment.NewLine +
                             "     -- Chargement du stock de boucles en commande" + Environment.NewLine +
                             "     UPDATE e" + Environment.NewLine +
                             "     SET e.StockEnCommande = StockCommande.NbN98Commande" + Environment.NewLine +
                             "     FROM" + Environment.NewLine +
                             "       (SELECT c.NuEnt AS Cheptel," + Environment.NewLine +
                             "               Sum(l.NbCom) AS NbN98Commande" + Environment.NewLine +
                             "        FROM belterex.LCM l" + Environment.NewLine +
                             "        INNER JOIN belterex.CMO c" + Environment.NewLine +
                             "        ON ((l.NuCom = c.NuCom) AND (l.Departement = c.Departement))" + Environment.NewLine +
                             "        WHERE ((l.TypLigCom='4')" + Environment.NewLine +
                             "           AND (c.TDaLiv Is Null))" + Environment.NewLine +
                             "        GROUP BY c.NuEnt" + Environment.NewLine +
                             "       ) AS StockCommande" + Environment.NewLine +
                             "       INNER JOIN stats.ETAT_STOCK_N98 e" + Environment.NewLine +
                             "       ON StockCommande.Cheptel = e.Cheptel;" + Environment.NewLine + Environment.NewLine +
                             "     UPDATE stats.ETAT_STOCK_N98" + Environment.NewLine +
                             "     SET StockEnCommande = 0" + Environment.NewLine +
                             "     WHERE StockEnCommande IS NULL;" + Environment.NewLine + Environment.NewLine +
                             "     -- Chargement du stock N-2 de boucles" + Environment.NewLine +
                             "     UPDATE e" + Environment.NewLine +
                             "     SET e.StockPlus2ans = StockPlus2ans.NbN98Plus2ans" + Environment.NewLine +
                             "     FROM" + Environment.NewLine +
                             "       (SELECT s.Cheptel," + Environment.NewLine +
                             "               Count(s.Bovin) AS NbN98Plus2ans" + Environment.NewLine +
                             "        FROM belterex.V_STOCK_ELEVEUR_DISPO s" + Environment.NewLine +
                             "        WHERE s.TDAttribution<=DATEADD(year,-2,@DtFicSKB)" + Environment.NewLine +
                             "        GROUP BY s.Cheptel" + Environment.NewLine +
                             "       ) AS StockPlus2ans" + Environment.NewLine +
                             "       INNER JOIN stats.ETAT_STOCK_N98 e" + Environment.NewLine +
                             "       ON StockPlus2ans.Cheptel = e.Cheptel;" + Environment.NewLine + Environment.NewLine +
                             "     UPDATE stats.ETAT_STOCK_N98" + Environment.NewLine +
                             "     SET StockPlus2ans = 0" + Environment.NewLine +
                             "     WHERE StockPlus2ans IS NULL;" + Environment.NewLine + Environment.NewLine +
                             "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" + Environment.NewLine +
                             "     UPDATE stats.ETAT_STOCK_N98" + Environment.NewLine +
                             "     SET StockTotal = StockActuel + StockEnCommande;" + Environment.NewLine + Environment.NewLine +
                             "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" + Environment.NewLine +
                             "     UPDATE stats.ETAT_STOCK_N98" + Environment.NewLine +
                             "     SET TauxStockRestant =" + Environment.NewLine +
                             "         ((convert(decimal(7,2), StockTotal)" + Environment.NewLine +
                             "         / convert(decimal(7,2), NbNaissances12mois))*100)" + Environment.NewLine +
                             "     WHERE NbNaissances12mois > 0;" + Environment.NewLine + Environment.NewLine +
                             "END")
        End Sub

        ''' <summary>
        ''' A SQL Server UNIQUE constraint treats NULLs as equal, so at most one row per key may
        ''' have a NULL RepPdt2. The table is placed on filegroup EDE, not BELTEREX.
        ''' </summary>
        Private Sub Maj_StatTenue()
            ' Holds one row per product, birth year, rebouclage year and department, filled by
            ' stats.sp_recalc_TENUE_BOUCLES. Years are stored as char(4) text, and DMAJ records
            ' when the row was inserted.
            EnqueueWithInfo("CREATE TABLE [stats].[TENUE_BOUCLES] (" + Environment.NewLine +
                             "  [CodeFab] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [CodeEspece] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [TypPdt] char(1) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [RepPdt1] varchar(8) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [RepPdt2] varchar(8) COLLATE French_CI_AS NULL," + Environment.NewLine +
                             "  [AnneeNaiss] char(4) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [AnneeRebouc] char(4) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [NbBovins] int NOT NULL," + Environment.NewLine +
                             "  [NbRebouc] int NOT NULL," + Environment.NewLine +
                             "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                             "  [DMAJ] datetime NOT NULL," + Environment.NewLine +
                             "  CONSTRAINT [TENUE_BOUCLES_uq] UNIQUE ([CodeFab], [CodeEspece], [TypPdt], [RepPdt1], [RepPdt2], [AnneeNaiss], [AnneeRebouc], [Departement])" + Environment.NewLine +
                             "    WITH (" + Environment.NewLine +
                             "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                             "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                             ")" + Environment.NewLine +
                             "ON [EDE]")

            ' Loops over each rebouclage year, from the starting year in the code to the current
            ' year, and each birth year from that start up to the rebouclage year. For each pair
            ' it rebuilds two tmp tables with SELECT INTO, which is why they are dropped first:
            ' bovines born that year and present during the rebouclage year, and their
            ' V_REBOUCLAGES orders dated in it. Then, for departments 67 and 68, it reopens the
            ' cursor and inserts nonzero counts per N98/N10 product. ISNULL to the text 'NULL'
            ' lets NULL product codes match. Three years give six pairs and twelve cursor passes.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_recalc_TENUE_BOUCLES" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN -- Begin_1" + Environment.NewLine + Environment.NewLine +
                             "  /* Vidage de la table statistiques */" + Environment.NewLine +
                             "  TRUNCATE TABLE stats.TENUE_BOUCLES;" + Environment.NewLine + Environment.NewLine + Environment.NewLine +
                             "  /* Déclaration des variables */" + Environment.NewLine +
                             "  DECLARE @AnneeNais INT;" + Environment.NewLine +
                             "  DECLARE @AnneeRebouc INT;" + Environment.NewLine + Environment.NewLine +
                             "  DECLARE @CodeFab CHAR(1);" + Environment.NewLine +
                             "  DECLARE @CodeEspece CHAR(1);" + Environment.NewLine +
                             "  DECLARE @TypPdt CHAR(1);" + Environment.NewLine +
                             "  DECLARE @RepPdt1 VARCHAR(8);" + Environment.NewLine +
                             "  DECLARE @RepPdt2 VARCHAR(8);" + Environment.NewLine +
                             "  DECLARE @NbBov INT;" + Environment.NewLine +
                             "  DECLARE @NbRebouc INT;" + Environment.NewLine + Environment.NewLine +
                             "  DECLARE @iDept INT;" + Environment.NewLine +
                             "  DECLARE @DtDebAnneeNaiss datetime;" + Environment.NewLine +
                             "  DECLARE @DtFinAnneeNaiss datetime;" + Environment.NewLine +
                             "  DECLARE @DtDebAnneeRebouc datetime;" + Environment.NewLine +
                             "  DECLARE @DtFinAnneeRebouc datetime;" + Environment.NewLine + Environment.NewLine +
                             "  /* Requête des différents types de produits N98/N10 */" + Environment.NewLine +
                             "  DECLARE pdt_cursor CURSOR FOR" + Environment.NewLine +
                             "  SELECT cc.CodeFab," + Environment.NewLine +
                             "       cc.CodeEspece," + Environment.NewLine +
                             "       cc.TypPdt," + Environment.NewLine +
                             "       cc.RepPdt1," + Environment.NewLine +
                             "       cc.RepPdt2" + Environment.NewLine +
                             "  FROM belterex.REF_CC_BOVINS cc" + Environment.NewLine +
                             "  WHERE ((cc.TypeBoucle='N98') Or (cc.TypeBoucle='N10'))" + Environment.NewLine +
                             "  GROUP BY cc.CodeFab, cc.CodeEspece, cc.TypPdt, cc.RepPdt1, cc.RepPdt2;" + Environment.NewLine + Environment.NewLine +
                             "  /* Début de la boucle de traitement */" + Environment.NewLine +
                             "  SELECT @AnneeRebouc=1999;" + Environment.NewLine + Environment.NewLine +
                             "  WHILE (@AnneeRebouc <= CONVERT(int, year(getdate())))" + Environment.NewLine +
                             "  BEGIN  -- Begin_2" + Environment.NewLine + Environment.NewLine +
                             "  " + vbTab + "SELECT @AnneeNais=1999;" + Environment.NewLine + Environment.NewLine +
                             "    WHILE (@AnneeNais <= @AnneeRebouc)" + Environment.NewLine +
                             "    BEGIN -- Begin_3" + Environment.NewLine + Environment.NewLine +
                             "    " + vbTab + "-- Suppression des tables temporaires si jamais elles existent" + Environment.NewLine +
                             "        IF EXISTS (SELECT name FROM sysobjects" + Environment.NewLine +
                             "                   WHERE name = 'sp_recalc_TENUE_BOUCLES_NAIS' AND type = 'U')" + Environment.NewLine +
                             "        DROP TABLE tmp.sp_recalc_TENUE_BOUCLES_NAIS;" + Environment.NewLine + Environment.NewLine +
                             "        IF EXISTS (SELECT name FROM sysobjects" + Environment.NewLine +
                             "                   WHERE name = 'sp_recalc_TENUE_BOUCLES_REBOUC' AND type = 'U')" + Environment.NewLine +
                             "        DROP TABLE tmp.sp_recalc_TENUE_BOUCLES_REBOUC;" + Environment.NewLine + Environment.NewLine +
                             "        /* Mise en place des bornes pour les dates */" + Environment.NewLine +
                             "        SELECT @DtDebAnneeNaiss = CONVERT(datetime, (CONVERT(char(4),@AnneeNais) + '.01.01'), 102);" + Environment.NewLine +
                             "        SELECT @DtFinAnneeNaiss = CONVERT(datetime, (CONVERT(char(4),@AnneeNais) + '.12.31'), 102);" + Environment.NewLine +
                             "        SELECT @DtDebAnneeRebouc = CONVERT(datetime, (CONVERT(char(4),@AnneeRebouc) + '.01.01'), 102);" + Environment.NewLine +
                             "        SELECT @DtFinAnneeRebouc = CONVERT(datetime, (CONVERT(char(4),@AnneeRebouc) + '.12.31'), 102);" + Environment.NewLine + Environment.NewLine +
                             "        /* Recherche les bovins présents sur @AnneeRebouc et étant né de @AnneeNais */" + Environment.NewLine +
                             "        SELECT s.Bovin," + Environment.NewLine +
                             "               s.CodeFab, s.CodeEspece, s.TypPdt, ISNULL(s.RepPdt1,'NULL') AS RepPdt1, ISNULL(s.RepPdt2,'NULL') AS RepPdt2," + Environment.NewLine +
                             "               s.Departement" + Environment.NewLine +
                             "        INTO tmp.sp_recalc_TENUE_BOUCLES_NAIS" + Environment.NewLine +
                             "        FROM belterex.MVT m INNER JOIN belterex.SKB s ON m.Bovin = s.Bovin" + Environment.NewLine +
                             "        WHERE ((m.TDNais between @DtDebAnneeNaiss and @DtFinAnneeNaiss)" + Environment.NewLine +
                             "           AND (m.TDentree <= @DtFinAnneeRebouc)" + Environment.NewLine +
                             "           AND ((m.TDsortie Is Null) OR (m.TDsortie >= @DtDebAnneeRebouc))" + Environment.NewLine +
                             "           AND (s.TypeBou=4))" + Environment.NewLine +
                             "        GROUP BY s.Bovin," + Environment.NewLine +
                             "                 s.CodeFab, s.CodeEspece, s.TypPdt, s.RepPdt1, s.RepPdt2," + Environment.NewLine +
                             "                 s.Departement;" + Environment.NewLine + Environment.NewLine +
                             "        /* Recherche les rebouclages sur @AnneeRebouc pour les bovins né de @AnneeNais */" + Environment.NewLine +
                             "        SELECT r.Bovin," + Environment.NewLine +
                             "               r.CodeFab, r.CodeEspece, r.TypPdt, ISNULL(r.RepPdt1,'NULL') AS RepPdt1, ISNULL(r.RepPdt2,'NULL') AS RepPdt2," + Environment.NewLine +
                             "                r.TDComm, r.NuSerie," + Environment.NewLine +
                             "               r.Departement" + Environment.NewLine +
                             "        INTO tmp.sp_recalc_TENUE_BOUCLES_REBOUC" + Environment.NewLine +
                             "        FROM belterex.MVT m INNER JOIN belterex.V_REBOUCLAGES r ON m.Bovin = r.Bovin" + Environment.NewLine +
                             "        WHERE ((m.TDNais between @DtDebAnneeNaiss and @DtFinAnneeNaiss)" + Environment.NewLine +
                             "           AND (r.TDComm between @DtDebAnneeRebouc and @DtFinAnneeRebouc))" + Environment.NewLine +
                             "        GROUP BY r.Bovin," + Environment.NewLine +
                             "               r.CodeFab, r.CodeEspece, r.TypPdt, r.RepPdt1, r.RepPdt2," + Environment.NewLine +
                             "               r.TDComm, r.NuSerie," + Environment.NewLine +
                             "               r.Departement;" + Environment.NewLine + Environment.NewLine +
                             "        SELECT @iDept = 67;" + Environment.NewLine + Environment.NewLine +
                             "        WHILE (@iDept <= 68)" + Environment.NewLine +
                             "        BEGIN -- Begin_4" + Environment.NewLine + Environment.NewLine +
                             "  " + vbTab + vbTab + vbTab + "OPEN pdt_cursor" + Environment.NewLine + Environment.NewLine +
                             "  " + vbTab + vbTab + vbTab + "FETCH NEXT FROM pdt_cursor" + Environment.NewLine +
                             "  " + vbTab + vbTab + vbTab + "INTO @CodeFab, @CodeEspece, @TypPdt, @RepPdt1, @RepPdt2" + Environment.NewLine + Environment.NewLine +
                             "  " + vbTab + vbTab + vbTab + "WHILE @@FETCH_STATUS = 0" + Environment.NewLine +
                             "  " + vbTab + vbTab + vbTab + "BEGIN -- Begin_5" + Environment.NewLine + Environment.NewLine +
                             "            " + vbTab + "/* Nb de bovin présents pour un fabriquant et un département */" + Environment.NewLine +
                             "                SET @NbBov = (SELECT Count(*)" + Environment.NewLine +
                             "                              FROM tmp.sp_recalc_TENUE_BOUCLES_NAIS rq" + Environment.NewLine +
                             "                              WHERE (rq.CodeFab=@CodeFab)" + Environment.NewLine +
                             "                                AND (rq.CodeEspece=@CodeEspece)" + Environment.NewLine +
                             "                                AND (rq.TypPdt=@TypPdt)" + Environment.NewLine +
                             "                                AND (rq.RepPdt1=ISNULL(@RepPdt1,'NULL'))" + Environment.NewLine +
                             "                                AND (rq.RepPdt2=ISNULL(@RepPdt2,'NULL'))" + Environment.NewLine +
                             "                                AND (rq.Departement=CONVERT(varchar(2),@iDept)));" + Environment.NewLine + Environment.NewLine +
                             "                /* Compte des rebouclages commandés sur @AnneeRebouc pour ces bovins */" + Environment.NewLine +
                             "                SET @NbRebouc = (SELECT Count(r.NuSerie)" + Environment.NewLine +
                             "                                 FROM tmp.sp_recalc_TENUE_BOUCLES_NAIS n" + Environment.NewLine +
                             "                                 INNER JOIN tmp.sp_recalc_TENUE_BOUCLES_REBOUC r" + Environment.NewLine +
                             "                                 ON n.Bovin = r.Bovin" + Environment.NewLine +
                             "                                 WHERE (n.CodeFab=@CodeFab)" + Environment.NewLine +
                             "                                 AND (n.CodeEspece=@CodeEspece)" + Environment.NewLine +
                             "                                 AND (n.TypPdt=@TypPdt)" + Environment.NewLine +
                             "                                 AND (n.RepPdt1=ISNULL(@RepPdt1,'NULL'))" + Environment.NewLine +
                             "                                 AND (n.RepPdt2=ISNULL(@RepPdt2,'NULL'))" + Environment.NewLine +
                             "                                 AND (n.Departement=CONVERT(varchar(2),@iDept)));" + Environment.NewLine + Environment.NewLine +
                             "                IF ((@NbBov>0) OR (@NbRebouc>0))" + Environment.NewLine +
                             "                BEGIN -- Begin_6" + Environment.NewLine + Environment.NewLine +
                             "                      /* Memorisation dans stats.TenueBoucle */" + Environment.NewLine +
                             "                      INSERT INTO stats.TENUE_BOUCLES" + Environment.NewLine +
                             "                        (CodeFab, CodeEspece, TypPdt, RepPdt1, RepPdt2," + Environment.NewLine +
                             "                         AnneeNaiss," + Environment.NewLine +
                             "                         AnneeRebouc," + Environment.NewLine +
                             "                         NbBovins," + Environment.NewLine +
                             "                         NbRebouc," + Environment.NewLine +
                             "                         DMAJ," + Environment.NewLine +
                             "                         Departement)" + Environment.NewLine +
                             "                      VALUES" + Environment.NewLine +
                             "                        (@CodeFab, @CodeEspece, @TypPdt, ISNULL(@RepPdt1,'NULL'), @RepPdt2," + Environment.NewLine +
                             "                         CONVERT(CHAR(4),@AnneeNais)," + Environment.NewLine +
                             "                         CONVERT(CHAR(4),@AnneeRebouc)," + Environment.NewLine +
                             "                         @NbBov," + Environment.NewLine +
                             "                         @NbRebouc," + Environment.NewLine +
                             "                         GETDATE()," + Environment.NewLine +
                             "                         CONVERT(varchar(2), @iDept));" + Environment.NewLine + Environment.NewLine +
                             "                 END -- End_6" + Environment.NewLine + Environment.NewLine +
                             "                 FETCH NEXT FROM pdt_cursor" + Environment.NewLine +
                             "  " + vbTab + vbTab + vbTab + "     INTO @CodeFab, @CodeEspece, @TypPdt, @RepPdt1, @RepPdt2" + Environment.NewLine + Environment.NewLine +
                             "            END --End_5" + Environment.NewLine + Environment.NewLine +
                             "            CLOSE pdt_cursor;" + Environment.NewLine + Environment.NewLine +
                             "            SELECT @iDept=@iDept + 1;" + Environment.NewLine + Environment.NewLine +
                             "        END -- End_4" + Environment.NewLine + Environment.NewLine +
                             "        SELECT @AnneeNais=@AnneeNais + 1;" + Environment.NewLine + Environment.NewLine +
                             "      END -- End_3" + Environment.NewLine + Environment.NewLine +
                             "      SELECT @AnneeRebouc=@AnneeRebouc + 1;" + Environment.NewLine + Environment.NewLine +
                             "   END -- End_2" + Environment.NewLine + Environment.NewLine +
                             "   DEALLOCATE pdt_cursor;" + Environment.NewLine + Environment.NewLine +
                             "END -- End_1")
        End Sub

        ''' <summary>
        ''' Redefines the statistics procedure: it links SKB rows to manufacturer orders, fills
        ''' missing product references, then reruns the three stats procedures in sequence.
        ''' </summary>
        Private Sub Maj_sp_SPGLAF_StatBoucles()
            ' NuComFab is copied from CMO first because V_BOUCLES_BOVINES joins COF on it, so more
            ' SKB rows reach the view. Each fill touches only rows whose CodeFab is NULL, and
            ' REF_CC_BOVINS.CodeFab is NOT NULL, so a filled row is never picked again. N98 and
            ' N10 rows get both references, R1 and R2 rows without Electro get RepPdt1, and R2
            ' rows with Electro get RepPdt2. Updating through the view works because every SET
            ' column belongs to SKB.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPGLAF_StatBoucles" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine + Environment.NewLine +
                             "  -- Mise à jour de la colonne n° Commande Fabricant" + Environment.NewLine +
                             "  UPDATE belterex.SKB SET belterex.SKB.NuComFab=belterex.CMO.NuComFab" + Environment.NewLine +
                             "  FROM belterex.SKB INNER JOIN belterex.CMO ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement));" + Environment.NewLine + Environment.NewLine +
                             "  -- Remplissage de référence produit pour les enregistrements qui n'en ont pas --" + Environment.NewLine +
                             "  UPDATE belterex.V_BOUCLES_BOVINES" + Environment.NewLine +
                             "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.RepPdt1 = cc.RepPdt1," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.RepPdt2 = cc.RepPdt2" + Environment.NewLine +
                             "  FROM belterex.V_BOUCLES_BOVINES" + Environment.NewLine +
                             "  INNER JOIN belterex.REF_CC_BOVINS cc" + Environment.NewLine +
                             "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" + Environment.NewLine +
                             "  WHERE ((belterex.V_BOUCLES_BOVINES.TypeBoucle='N98') Or (belterex.V_BOUCLES_BOVINES.TypeBoucle='N10'))" + Environment.NewLine +
                             "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL);" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.V_BOUCLES_BOVINES" + Environment.NewLine +
                             "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.RepPdt1 = cc.RepPdt1" + Environment.NewLine +
                             "  FROM belterex.V_BOUCLES_BOVINES" + Environment.NewLine +
                             "  INNER JOIN belterex.REF_CC_BOVINS cc" + Environment.NewLine +
                             "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" + Environment.NewLine +
                             "  WHERE ((belterex.V_BOUCLES_BOVINES.TypeBoucle='R1') Or (belterex.V_BOUCLES_BOVINES.TypeBoucle='R2'))" + Environment.NewLine +
                             "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL)" + Environment.NewLine +
                             "     AND (belterex.V_BOUCLES_BOVINES.Electro IS NULL);" + Environment.NewLine + Environment.NewLine +
                             "  UPDATE belterex.V_BOUCLES_BOVINES" + Environment.NewLine +
                             "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," + Environment.NewLine +
                             "      belterex.V_BOUCLES_BOVINES.RepPdt2 = cc.RepPdt2" + Environment.NewLine +
                             "  FROM belterex.V_BOUCLES_BOVINES" + Environment.NewLine +
                             "  INNER JOIN belterex.REF_CC_BOVINS cc" + Environment.NewLine +
                             "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" + Environment.NewLine +
                             "  WHERE (belterex.V_BOUCLES_BOVINES.TypeBoucle='R2')" + Environment.NewLine +
                             "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL)" + Environment.NewLine +
                             "     AND (belterex.V_BOUCLES_BOVINES.Electro IS NOT NULL);" + Environment.NewLine + Environment.NewLine +
                             "  -- Recalcul des statistiques de tenue" + Environment.NewLine +
                             "  EXEC stats.sp_recalc_TENUE_BOUCLES;" + Environment.NewLine + Environment.NewLine +
                             "  -- Rechargement des Etats de Stock N98" + Environment.NewLine +
                             "  EXEC stats.sp_Calcul_Etat_Stock_N98;" + Environment.NewLine + Environment.NewLine +
                             "  -- Recherche des tranches libres" + Environment.NewLine +
                             "  EXEC stats.sp_ChercheTrancheN98Disponible;" + Environment.NewLine + Environment.NewLine +
                             "END")
        End Sub
    End Class
End Namespace
