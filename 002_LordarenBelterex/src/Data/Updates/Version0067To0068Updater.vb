Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Upgrade step from schema version 67 to 68. It adds the technicians' activity table
    ''' CL_ACTIVITE with its insert and lookup procedures, rebuilds the farm and milk-control views,
    ''' and adds RVG_CTRCPB with its insert procedure.
    ''' </summary>
    Friend NotInheritable Class Version0067To0068Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so the version pair and the worker and checker objects are fixed by
        ''' this class, and a step for another version range needs a class of its own.
        ''' BelterexDataWorker.NewInstance is read, and a new BelterexDataChecker is built, each
        ''' time an updater is constructed, so two updater instances do not share a checker object.
        ''' </summary>
        Public Sub New()
            ' 67 is the version this step starts from, and 68 is the one it produces.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 67, 68)
        End Sub

        ''' <inheritdoc/>
        Protected Overrides Sub FillSqlCommands()

            ' The three groups touch separate objects, so their order here does not matter; the
            ' order inside each method does.
            Create_CL_ACTIVITE()
            ' Rebuilds V_CL_DERNIER_REFLET, V_CL_ECHANGE, V_ELEVEURS_CL_ACTIFS and V_CL_REFLETS.
            ' None of them reads CL_ACTIVITE or RVG_CTRCPB. The tables they do read are neither
            ' created nor dropped by this step, so those tables, and every column the views name,
            ' must already exist in a version 67 database or the view creation fails.
            Maj_VueCL()
            ' Unlike CL_ACTIVITE, this table has a primary key, so its insert procedure rejects a
            ' repeated record instead of storing it twice. It also comes back empty after this
            ' step, because the table is dropped before it is created again.
            Create_RVG_CTRCPB()

        End Sub

        ''' <summary>
        ''' Creates the activity table, its six indexes, the insert procedure and five lookup
        ''' procedures by technician.
        ''' </summary>
        Private Sub Create_CL_ACTIVITE()

            ' Dropping the table discards every activity row already stored, so running this step
            ' on a populated database empties CL_ACTIVITE.
            EnqueueDropTable("belterex.CL_ACTIVITE", True)

            ' There is no primary key or unique constraint, so the same activity inserted twice is
            ' stored twice. Annee, Mois, AnneeMois and NbMinutes are not supplied by callers; the
            ' insert procedure derives them from @Date and @CalculTemps. French_CI_AS on the
            ' columns makes comparisons ignore case but not accents, whatever the database
            ' default. SELECT * in the lookup procedures returns the columns in the order declared
            ' here, so reordering them changes what callers read by position.
            EnqueueWithInfo("CREATE TABLE belterex.CL_ACTIVITE (" & Environment.NewLine &
                            "  CalculTemps datetime NULL," & Environment.NewLine &
                            "  Controleur varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  Type varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  Libelle varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Date datetime NOT NULL," & Environment.NewLine &
                            "  NbJour decimal(3, 1) NULL," & Environment.NewLine &
                            "  OrdreDeMission bit NOT NULL," & Environment.NewLine &
                            "  Preparation varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Lieu varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Note1 varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Note2 varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Validation varchar(11) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Km smallint NULL," & Environment.NewLine &
                            "  HeureDebut datetime NULL," & Environment.NewLine &
                            "  HeureFin datetime NULL," & Environment.NewLine &
                            "  Vehicule varchar(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  UL varchar(13) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Nb smallint NULL," & Environment.NewLine &
                            "  HeureRef datetime NULL," & Environment.NewLine &
                            "  Cheptel varchar(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  FraisForfait decimal(6, 2) NULL," & Environment.NewLine &
                            "  FraisNombre decimal(6, 2) NULL," & Environment.NewLine &
                            "  FraisReel decimal(6, 2) NULL," & Environment.NewLine &
                            "  LP_Nb_Agent tinyint NULL," & Environment.NewLine &
                            "  LP_Effectif smallint NULL," & Environment.NewLine &
                            "  LP_ResponsableMesure varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  LP_TraiteObservee varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  Annee smallint NOT NULL," & Environment.NewLine &
                            "  Mois tinyint NOT NULL," & Environment.NewLine &
                            "  AnneeMois varchar(7) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  NbMinutes smallint NULL" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")

            ' Each index covers a single column. The lookups filter on Controleur together with
            ' Date, Type or AnneeMois, and no index combines those columns.
            EnqueueCreateIndex("belterex.CL_ACTIVITE", "CL_ACTIVITE_idx", "Controleur", "BELTEREX")
            ' Type is compared with '=' by the two lookups that take @Type, and both also filter
            ' on Controleur, which has its own index just above. Under French_CI_AS, and because
            ' '=' ignores trailing spaces in SQL Server, 'ab' and 'AB ' compare equal on this key.
            EnqueueCreateIndex("belterex.CL_ACTIVITE", "CL_ACTIVITE_idx2", "Type", "BELTEREX")
            ' Date holds CONVERT(datetime, @Date, 102) from the insert procedure, and from a
            ' ten-character 'yyyy.mm.dd' string it has no time part. The two period lookups filter
            ' it with BETWEEN and every lookup sorts on it first, so a range from the first to the
            ' last day of a month reads one contiguous stretch of this column's values.
            EnqueueCreateIndex("belterex.CL_ACTIVITE", "CL_ACTIVITE_idx3", "Date", "BELTEREX")
            ' Annee comes from LEFT(@Date,4) in the insert procedure and is converted implicitly
            ' to smallint, so a @Date of 'yyyy.mm.dd' stores its four-digit year as a number. If
            ' those four characters are not digits, the conversion fails and the insert stores
            ' nothing.
            EnqueueCreateIndex("belterex.CL_ACTIVITE", "CL_ACTIVITE_idx4", "Annee", "BELTEREX")
            ' Mois comes from SUBSTRING(@Date,6,2), characters 6 and 7, so '05' there becomes 5 in
            ' this tinyint column. With @Date in the 'yyyy.mm.dd' layout, CONVERT rejects a month
            ' outside 1 to 12 before the row is stored, so Mois stays in that range and repeats
            ' the same values every year.
            EnqueueCreateIndex("belterex.CL_ACTIVITE", "CL_ACTIVITE_idx5", "Mois", "BELTEREX")
            ' AnneeMois is LEFT(@Date,4) + '-' + SUBSTRING(@Date,6,2), so 'yyyy.mm.dd' gives
            ' 'yyyy-mm'. The two AnneeMois lookups use LIKE. A pattern that begins with literal
            ' characters, such as 'yyyy-%', can seek this index on that prefix, while one that
            ' begins with '%' or '_' has to scan it.
            EnqueueCreateIndex("belterex.CL_ACTIVITE", "CL_ACTIVITE_idx6", "AnneeMois", "BELTEREX")

            ' Each procedure is dropped before it is created because CREATE PROCEDURE fails when
            ' the name already exists.
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_ACTIVITE", True)
            ' Most parameters are strings that SQL Server converts implicitly on insert, so a
            ' value that does not fit its column's type fails the whole insert; this includes an
            ' LP_Nb_Agent outside 0 to 255 and an NbJour of 100 or more. @Date must follow the
            ' 'yyyy.mm.dd' layout of style 102, because Annee and Mois are cut from fixed
            ' character positions, and a NULL @Date fails the NOT NULL columns. A time-only
            ' @CalculTemps of '01:30' gives NbMinutes 90, but anything past 32767 minutes
            ' overflows the smallint. @HeureRef '1_:30' is stored as 10:30, while HeureDebut and
            ' HeureFin get no such replacement.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_ACTIVITE" & Environment.NewLine &
                            "      @CalculTemps varchar(10)," & Environment.NewLine &
                            "      @Controleur varchar(5)," & Environment.NewLine &
                            "      @Type varchar(4)," & Environment.NewLine &
                            "      @Libelle varchar(255)," & Environment.NewLine &
                            "      @Date varchar(10)," & Environment.NewLine &
                            "      @NbJour varchar(5)," & Environment.NewLine &
                            "      @OrdreDeMission varchar(1)," & Environment.NewLine &
                            "      @Preparation varchar(255)," & Environment.NewLine &
                            "      @Lieu varchar(255)," & Environment.NewLine &
                            "      @Note1 varchar(255)," & Environment.NewLine &
                            "      @Note2 varchar(255)," & Environment.NewLine &
                            "      @Validation varchar(11)," & Environment.NewLine &
                            "      @Km varchar(5)," & Environment.NewLine &
                            "      @HeureDebut varchar(5)," & Environment.NewLine &
                            "      @HeureFin varchar(5)," & Environment.NewLine &
                            "      @Vehicule varchar(8)," & Environment.NewLine &
                            "      @UL varchar(13)," & Environment.NewLine &
                            "      @Nb varchar(5)," & Environment.NewLine &
                            "      @HeureRef varchar(5)," & Environment.NewLine &
                            "      @Cheptel varchar(8)," & Environment.NewLine &
                            "      @FraisForfait varchar(15)," & Environment.NewLine &
                            "      @FraisNombre varchar(10)," & Environment.NewLine &
                            "      @FraisReel varchar(15)," & Environment.NewLine &
                            "      @LP_Nb_Agent int," & Environment.NewLine &
                            "      @LP_Effectif int," & Environment.NewLine &
                            "      @LP_ResponsableMesure varchar(12)," & Environment.NewLine &
                            "      @LP_TraiteObservee varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@OrdreDeMission IS NULL) SET @OrdreDeMission=0;" & Environment.NewLine &
                            "	 IF (@HeureRef IS NOT NULL) SET @HeureRef=REPLACE(@HeureRef,'_','0');" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CL_ACTIVITE" & Environment.NewLine &
                            "           (CalculTemps," & Environment.NewLine &
                            "            Controleur," & Environment.NewLine &
                            "            [Type]," & Environment.NewLine &
                            "            Libelle," & Environment.NewLine &
                            "            [Date]," & Environment.NewLine &
                            "            NbJour," & Environment.NewLine &
                            "            OrdreDeMission," & Environment.NewLine &
                            "            Preparation," & Environment.NewLine &
                            "            Lieu," & Environment.NewLine &
                            "            Note1," & Environment.NewLine &
                            "            Note2," & Environment.NewLine &
                            "            [Validation]," & Environment.NewLine &
                            "            Km," & Environment.NewLine &
                            "            HeureDebut," & Environment.NewLine &
                            "            HeureFin," & Environment.NewLine &
                            "            Vehicule," & Environment.NewLine &
                            "            UL," & Environment.NewLine &
                            "            Nb," & Environment.NewLine &
                            "            HeureRef," & Environment.NewLine &
                            "            Cheptel," & Environment.NewLine &
                            "            FraisForfait," & Environment.NewLine &
                            "            FraisNombre," & Environment.NewLine &
                            "            FraisReel," & Environment.NewLine &
                            "            LP_Nb_Agent," & Environment.NewLine &
                            "            LP_Effectif," & Environment.NewLine &
                            "            LP_ResponsableMesure," & Environment.NewLine &
                            "            LP_TraiteObservee," & Environment.NewLine &
                            "            Annee," & Environment.NewLine &
                            "            Mois," & Environment.NewLine &
                            "            AnneeMois," & Environment.NewLine &
                            "            NbMinutes)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@CalculTemps," & Environment.NewLine &
                            "            @Controleur," & Environment.NewLine &
                            "            @Type," & Environment.NewLine &
                            "            @Libelle," & Environment.NewLine &
                            "            CONVERT(datetime, @Date, 102)," & Environment.NewLine &
                            "            @NbJour," & Environment.NewLine &
                            "            @OrdreDeMission," & Environment.NewLine &
                            "            @Preparation," & Environment.NewLine &
                            "            @Lieu," & Environment.NewLine &
                            "            @Note1," & Environment.NewLine &
                            "            @Note2," & Environment.NewLine &
                            "            @Validation," & Environment.NewLine &
                            "            @Km," & Environment.NewLine &
                            "            @HeureDebut," & Environment.NewLine &
                            "            @HeureFin," & Environment.NewLine &
                            "            @Vehicule," & Environment.NewLine &
                            "            @UL," & Environment.NewLine &
                            "            @Nb," & Environment.NewLine &
                            "            @HeureRef," & Environment.NewLine &
                            "            @Cheptel," & Environment.NewLine &
                            "            @FraisForfait," & Environment.NewLine &
                            "            @FraisNombre," & Environment.NewLine &
                            "            @FraisReel," & Environment.NewLine &
                            "            @LP_Nb_Agent," & Environment.NewLine &
                            "            @LP_Effectif," & Environment.NewLine &
                            "            @LP_ResponsableMesure," & Environment.NewLine &
                            "            @LP_TraiteObservee," & Environment.NewLine &
                            "            LEFT(@Date,4)," & Environment.NewLine &
                            "            SUBSTRING(@Date,6,2)," & Environment.NewLine &
                            "            LEFT(@Date,4) + '-' + SUBSTRING(@Date,6,2)," & Environment.NewLine &
                            "            DATEDIFF(minute,'1900/01/01 00:00:00',@CalculTemps));" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' All five lookups compare Controleur with '=', so a NULL @Controleur returns no rows
            ' and trailing spaces in the argument are ignored. Rows that tie on Date, HeureDebut
            ' and Type come back in no guaranteed order, since no further sort key separates them.
            EnqueueDropProcedure("belterex.sp_getcol_CL_ACTIVITE_Controleur", True)
            ' Returns every activity of one technician, oldest first. Within a day, rows with a
            ' NULL HeureDebut come first, since ascending order puts NULLs first in SQL Server.
            ' Controleur is compared under French_CI_AS, so case is ignored.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_ACTIVITE_Controleur" & Environment.NewLine &
                            "       @Controleur varchar(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT * FROM belterex.CL_ACTIVITE" & Environment.NewLine &
                            "     WHERE Controleur=@Controleur" & Environment.NewLine &
                            "     ORDER BY Date ASC, HeureDebut ASC, [Type] ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' With @DtDebut later than @DtFin, BETWEEN matches nothing and the result is empty
            ' rather than an error. A @DtFin carrying a time, such as 23:59 on the last day, also
            ' keeps that day, because stored dates have no time part. Rows come back in the same
            ' Date, HeureDebut, Type order as sp_getcol_CL_ACTIVITE_Controleur, so a period result
            ' is the matching slice of that output.
            EnqueueDropProcedure("belterex.sp_getcol_CL_ACTIVITE_ControleurPeriode", True)
            ' BETWEEN keeps both ends. Dates stored by sp_SPTBCH_V_CL_ACTIVITE are at midnight, so
            ' a @DtFin at midnight of the last day still includes that day. A NULL bound returns
            ' no rows.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_ACTIVITE_ControleurPeriode" & Environment.NewLine &
                            "       @Controleur varchar(5)," & Environment.NewLine &
                            "       @DtDebut datetime," & Environment.NewLine &
                            "       @DtFin datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT * FROM belterex.CL_ACTIVITE" & Environment.NewLine &
                            "     WHERE ((Controleur=@Controleur) AND ([Date] BETWEEN @DtDebut AND @DtFin))" & Environment.NewLine &
                            "     ORDER BY Date ASC, HeureDebut ASC, [Type] ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' @Type is matched without regard to case or trailing spaces, so 'ab' finds rows
            ' stored as 'AB'. A NULL @Type matches nothing, as does a NULL @Controleur or a NULL
            ' bound. Rows on one date with the same HeureDebut, including several with a NULL
            ' HeureDebut, come back in no fixed order.
            EnqueueDropProcedure("belterex.sp_getcol_CL_ACTIVITE_ControleurPeriodeType", True)
            ' Same period rule as ControleurPeriode, limited to one Type, so Type is left out of
            ' the sort.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_ACTIVITE_ControleurPeriodeType" & Environment.NewLine &
                            "       @Controleur varchar(5)," & Environment.NewLine &
                            "       @DtDebut datetime," & Environment.NewLine &
                            "       @DtFin datetime," & Environment.NewLine &
                            "       @Type varchar(4)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT * FROM belterex.CL_ACTIVITE" & Environment.NewLine &
                            "     WHERE ((Controleur=@Controleur)" & Environment.NewLine &
                            "        AND ([Date] BETWEEN @DtDebut AND @DtFin)" & Environment.NewLine &
                            "        AND ([Type]=@Type))" & Environment.NewLine &
                            "     ORDER BY Date ASC, HeureDebut ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' With @Date in the 'yyyy.mm.dd' layout, the stored month always has two digits, so
            ' 'yyyy-5' matches nothing while 'yyyy-05' does. @AnneeMois is varchar(7), so a longer
            ' argument is cut to seven characters before LIKE sees it: 'yyyy-05%' becomes
            ' 'yyyy-05'. A pattern such as '____-05' picks the same month in every year.
            EnqueueDropProcedure("belterex.sp_getcol_CL_ACTIVITE_ControleurAnneeMoisType", True)
            ' AnneeMois is compared with LIKE, so @AnneeMois may hold wildcards: 'yyyy-%' returns
            ' a whole year, while a plain 'yyyy-mm' matches one month. Any '_' or '%' in the value
            ' always acts as a wildcard.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_ACTIVITE_ControleurAnneeMoisType" & Environment.NewLine &
                            "       @Controleur varchar(5)," & Environment.NewLine &
                            "       @AnneeMois varchar(7)," & Environment.NewLine &
                            "       @Type varchar(4)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT * FROM belterex.CL_ACTIVITE" & Environment.NewLine &
                            "     WHERE ((Controleur=@Controleur)" & Environment.NewLine &
                            "        AND (AnneeMois like @AnneeMois)" & Environment.NewLine &
                            "        AND ([Type]=@Type))" & Environment.NewLine &
                            "     ORDER BY Date ASC, HeureDebut ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' An @AnneeMois of '%' matches every row of the technician, because AnneeMois is NOT
            ' NULL, so it returns the same rows as sp_getcol_CL_ACTIVITE_Controleur. That
            ' procedure also sorts by Type, while this one leaves rows that share Date and
            ' HeureDebut in no fixed order. A NULL @AnneeMois returns nothing.
            EnqueueDropProcedure("belterex.sp_getcol_CL_ACTIVITE_ControleurAnneeMois", True)
            ' Same month rule as ControleurAnneeMoisType, across all types.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_ACTIVITE_ControleurAnneeMois" & Environment.NewLine &
                            "       @Controleur varchar(5)," & Environment.NewLine &
                            "       @AnneeMois varchar(7)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT * FROM belterex.CL_ACTIVITE" & Environment.NewLine &
                            "     WHERE ((Controleur=@Controleur)" & Environment.NewLine &
                            "        AND (AnneeMois like @AnneeMois))" & Environment.NewLine &
                            "     ORDER BY Date ASC, HeureDebut ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' These views are created WITH SCHEMABINDING, which requires the two-part belterex names
        ''' used throughout and forbids SELECT *. While they exist, the columns they read in
        ''' CL_REFLET, CL_ECHANGE, CL_ECHANGE_HISTO, CL_UL, ADR and CL_AGTS cannot be altered or
        ''' dropped. An update changing those columns must drop these views first and rebuild them
        ''' afterwards.
        ''' </summary>
        Private Sub Maj_VueCL()

            ' V_ELEVEURS_CL_ACTIFS and V_CL_REFLETS go first because they are schema-bound to
            ' V_CL_DERNIER_REFLET and V_CL_ECHANGE. SQL Server refuses to drop a view that a
            ' schema-bound view still references, so keep this order when adding views.
            EnqueueDropView("belterex.V_ELEVEURS_CL_ACTIFS", True)
            ' V_CL_REFLETS reads V_CL_ECHANGE, not V_CL_DERNIER_REFLET, so its place among these
            ' three drops can change. What cannot change is that it comes before the later drop of
            ' V_CL_ECHANGE.
            EnqueueDropView("belterex.V_CL_REFLETS", True)
            ' V_CL_DERNIER_REFLET can be dropped only now that V_ELEVEURS_CL_ACTIFS, the one view
            ' here that joins it, is gone. It is recreated at once, before V_CL_ECHANGE is
            ' touched, so it already exists when V_ELEVEURS_CL_ACTIFS is bound to it again further
            ' down. Its new definition names its CL_REFLET columns one by one, so a column added
            ' to CL_REFLET later does not appear in it until it is rebuilt.
            EnqueueDropView("belterex.V_CL_DERNIER_REFLET", True)

            ' Latest control per UL: the date is the highest DaCtle among rows whose NbVP is not
            ' 0. Rows with NbVP 0 or NULL never set that date, and a UL with only such rows is
            ' missing from the view. The join back reads every CL_REFLET row of that UL and date,
            ' whatever its NbVP, so several rows sharing UL and DaCtle all appear.
            EnqueueWithInfo("CREATE VIEW belterex.V_CL_DERNIER_REFLET" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT rfl.UL," & Environment.NewLine &
                            "         rfl.Civili," & Environment.NewLine &
                            "         rfl.NomPre," & Environment.NewLine &
                            "         rfl.Adresse," & Environment.NewLine &
                            "         rfl.Adresse2," & Environment.NewLine &
                            "         rfl.CPostal," & Environment.NewLine &
                            "         rfl.Commune," & Environment.NewLine &
                            "         rfl.DaCtle," & Environment.NewLine &
                            "         rfl.NivEtA," & Environment.NewLine &
                            "         rfl.Baisse," & Environment.NewLine &
                            "         rfl.MG12," & Environment.NewLine &
                            "         rfl.MP12," & Environment.NewLine &
                            "         rfl.CeKgLa," & Environment.NewLine &
                            "         rfl.Cell12," & Environment.NewLine &
                            "         rfl.CoutCompl," & Environment.NewLine &
                            "         rfl.PrixMoyConc," & Environment.NewLine &
                            "         rfl.CoefTraiteAT," & Environment.NewLine &
                            "         rfl.TotCompl," & Environment.NewLine &
                            "         rfl.CoProd," & Environment.NewLine &
                            "         rfl.EuroKgLa," & Environment.NewLine &
                            "         rfl.GrouAli," & Environment.NewLine &
                            "         rfl.GrouProd," & Environment.NewLine &
                            "         rfl.LaitAuton," & Environment.NewLine &
                            "         rfl.Lait12," & Environment.NewLine &
                            "         rfl.LaitTot," & Environment.NewLine &
                            "         rfl.LPUFCO," & Environment.NewLine &
                            "         rfl.LPUFFG," & Environment.NewLine &
                            "         rfl.LaitVT," & Environment.NewLine &
                            "         rfl.CellMoyMu," & Environment.NewLine &
                            "         rfl.CellMoyPri," & Environment.NewLine &
                            "         rfl.CellMoyT," & Environment.NewLine &
                            "         rfl.RgMoyLac," & Environment.NewLine &
                            "         rfl.MMC," & Environment.NewLine &
                            "         rfl.MSU12," & Environment.NewLine &
                            "         rfl.NB300T," & Environment.NewLine &
                            "         rfl.NB800T," & Environment.NewLine &
                            "         rfl.NB300M," & Environment.NewLine &
                            "         rfl.NB380M," & Environment.NewLine &
                            "         rfl.NB800M," & Environment.NewLine &
                            "         rfl.NB300P," & Environment.NewLine &
                            "         rfl.NB380P," & Environment.NewLine &
                            "         rfl.NB800P," & Environment.NewLine &
                            "         rfl.NbL1C1Vel," & Environment.NewLine &
                            "         rfl.NbLXC1Vel," & Environment.NewLine &
                            "         rfl.NbC1Vel," & Environment.NewLine &
                            "         rfl.NbVTMu," & Environment.NewLine &
                            "         rfl.NbNC," & Environment.NewLine &
                            "         rfl.NbTaries," & Environment.NewLine &
                            "         rfl.NbVP," & Environment.NewLine &
                            "         rfl.NbVT," & Environment.NewLine &
                            "         rfl.NiVePri," & Environment.NewLine &
                            "         rfl.NiVeMu," & Environment.NewLine &
                            "         rfl.NumMicro," & Environment.NewLine &
                            "         rfl.Origine," & Environment.NewLine &
                            "         rfl.PC300T," & Environment.NewLine &
                            "         rfl.PC800T," & Environment.NewLine &
                            "         rfl.PCLI80," & Environment.NewLine &
                            "         rfl.PCL1," & Environment.NewLine &
                            "         rfl.PrixLait," & Environment.NewLine &
                            "         rfl.ProdLaHCon," & Environment.NewLine &
                            "         rfl.RaceDom," & Environment.NewLine &
                            "         rfl.RappTrait," & Environment.NewLine &
                            "         rfl.SectCL," & Environment.NewLine &
                            "         rfl.TotLaiPri," & Environment.NewLine &
                            "         rfl.Uree," & Environment.NewLine &
                            "         rfl.TB12," & Environment.NewLine &
                            "         rfl.TBmoy," & Environment.NewLine &
                            "         rfl.TBmoyVelPri," & Environment.NewLine &
                            "         rfl.CellPriVel," & Environment.NewLine &
                            "         rfl.DaCes," & Environment.NewLine &
                            "         rfl.DaCrea," & Environment.NewLine &
                            "         rfl.TotDurLact," & Environment.NewLine &
                            "         rfl.TP12," & Environment.NewLine &
                            "         rfl.TPmoy," & Environment.NewLine &
                            "         rfl.TPmoyVelPri," & Environment.NewLine &
                            "         rfl.PerTraite," & Environment.NewLine &
                            "         rfl.ValEnergFour," & Environment.NewLine &
                            "         rfl.ZoneCL," & Environment.NewLine &
                            "         rfl.EdiReflet," & Environment.NewLine &
                            "         rfl.Cheptel," & Environment.NewLine &
                            "         rfl.Departement," & Environment.NewLine &
                            "         rfl.Ecart_PCon," & Environment.NewLine &
                            "         rfl.Ecart_SigCon," & Environment.NewLine &
                            "         rfl._3Traites," & Environment.NewLine &
                            "         rfl.MonoTraite," & Environment.NewLine &
                            "         rfl.NbHeurRobot," & Environment.NewLine &
                            "         rfl.ECM" & Environment.NewLine &
                            "  FROM (SELECT UL," & Environment.NewLine &
                            "               MAX(Srq1.DaCtle) AS MaxDaCtle" & Environment.NewLine &
                            "        FROM (SELECT UL, DaCtle" & Environment.NewLine &
                            "              FROM belterex.CL_REFLET" & Environment.NewLine &
                            "              WHERE NbVP<>0) AS Srq1" & Environment.NewLine &
                            "        GROUP BY UL) AS Srq2" & Environment.NewLine &
                            "  INNER JOIN belterex.CL_REFLET rfl" & Environment.NewLine &
                            "  ON ((rfl.UL=Srq2.UL) AND (rfl.DaCtle=Srq2.MaxDaCtle));")

            ' V_CL_ECHANGE can be dropped here, apart from the other views, only because
            ' V_CL_REFLETS, which reads it, was already dropped above.
            EnqueueDropView("belterex.V_CL_ECHANGE", True)
            ' UNION, not UNION ALL, so a row that is equal in every column in both tables, or
            ' repeated within one, is returned once. The column names come from the first SELECT.
            ' History rows take Departement from the first two characters of Cheptel, so
            ' '12345678' gives '12' and a NULL Cheptel gives NULL.
            EnqueueWithInfo("CREATE VIEW belterex.V_CL_ECHANGE" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT NUMEUL AS UL," & Environment.NewLine &
                            "         DATE_CONTROLE AS Date_Controle," & Environment.NewLine &
                            "         DATE_TRAIT_SIG AS Date_Trait_SIG," & Environment.NewLine &
                            "         DATE_CHGT_LIST_PESEE AS Date_Chgt_List_Pesee," & Environment.NewLine &
                            "         DATE_CHGT_LABO AS Date_Chgt_Labo," & Environment.NewLine &
                            "         DATE_ANALYSE_LABO AS Date_Analyse_Labo," & Environment.NewLine &
                            "         NUMERO_CONTROLEUR AS SectCL," & Environment.NewLine &
                            "         NumMicro," & Environment.NewLine &
                            "         Origine," & Environment.NewLine &
                            "         Cheptel," & Environment.NewLine &
                            "         Departement" & Environment.NewLine &
                            "  FROM belterex.CL_ECHANGE" & Environment.NewLine &
                            "UNION" & Environment.NewLine &
                            "  SELECT UL," & Environment.NewLine &
                            "         Date_Controle," & Environment.NewLine &
                            "         Date_Trait_SIG," & Environment.NewLine &
                            "         Date_Chgt_List_Pesee," & Environment.NewLine &
                            "         Date_Chgt_Labo," & Environment.NewLine &
                            "         Date_Analyse_Labo," & Environment.NewLine &
                            "         SectCL," & Environment.NewLine &
                            "         NumMicro," & Environment.NewLine &
                            "         Origine," & Environment.NewLine &
                            "         Cheptel," & Environment.NewLine &
                            "         LEFT(Cheptel,2) AS Departement" & Environment.NewLine &
                            "  FROM belterex.CL_ECHANGE_HISTO;")

            ' Only units with no TDaCes are listed. The INNER JOIN drops any unit whose Cheptel
            ' has no ADR row. Units without an agent in CL_AGTS or without a latest control keep
            ' their row, with NULLs in those columns. If V_CL_DERNIER_REFLET yields several rows
            ' for one UL, the unit appears once per row. In NomControleur, LTRIM removes the
            ' leading space when Civ is empty. Under SQL Server's default null concatenation, a
            ' NULL Civ or Nom makes the whole name NULL. This view must be created after
            ' V_CL_DERNIER_REFLET, which schema binding requires to exist.
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_CL_ACTIFS" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT ad.Departement," & Environment.NewLine &
                            "  	     ad.CpCheptel," & Environment.NewLine &
                            "         ad.Cheptel," & Environment.NewLine &
                            "         ad.Civil," & Environment.NewLine &
                            "         ad.Nom," & Environment.NewLine &
                            "         ad.Adresse," & Environment.NewLine &
                            "         ad.Adresse2," & Environment.NewLine &
                            "         ad.CPostal," & Environment.NewLine &
                            "         ad.Commune," & Environment.NewLine &
                            "         u.UL," & Environment.NewLine &
                            "         u.TDaCrea," & Environment.NewLine &
                            "         u.NatureContrat," & Environment.NewLine &
                            "         u.CodRespMesur," & Environment.NewLine &
                            "         u.CodNbTraiObSer," & Environment.NewLine &
                            "         u.NbPass," & Environment.NewLine &
                            "         u.CodPreRobTrai," & Environment.NewLine &
                            "         u.TDaValRobot," & Environment.NewLine &
                            "         u.CodCLEF," & Environment.NewLine &
                            "         u.TDaValCLEF," & Environment.NewLine &
                            "         u.CodTypAdh," & Environment.NewLine &
                            "         u.LibTypAdh," & Environment.NewLine &
                            "         u.BorInf," & Environment.NewLine &
                            "         u.BorSup," & Environment.NewLine &
                            "         u.TypInstal," & Environment.NewLine &
                            "         u.LibTypInstal," & Environment.NewLine &
                            "         u.NbPostTrai," & Environment.NewLine &
                            "         u.HeuTraiMat," & Environment.NewLine &
                            "         u.HeuTraiSoi," & Environment.NewLine &
                            "         u.CodLaiterie," & Environment.NewLine &
                            "         u.LibLaite," & Environment.NewLine &
                            "         u.GrouAli," & Environment.NewLine &
                            "         u.LibGrou," & Environment.NewLine &
                            "         u.GrouPro," & Environment.NewLine &
                            "         u.ZoneCL," & Environment.NewLine &
                            "         u.LibZone," & Environment.NewLine &
                            "         u.Region," & Environment.NewLine &
                            "         u.LibRegion," & Environment.NewLine &
                            "         u.LeucoFax1," & Environment.NewLine &
                            "         u.LeucoFax2," & Environment.NewLine &
                            "         u.LeucoMail1," & Environment.NewLine &
                            "         u.LeucoMail2," & Environment.NewLine &
                            "         u.LeucoSMS1," & Environment.NewLine &
                            "         u.LeucoSMS2," & Environment.NewLine &
                            "         u.Balman," & Environment.NewLine &
                            "         u.Dagents," & Environment.NewLine &
                            "         u.DoubleEch," & Environment.NewLine &
                            "         u.EditionFIVL," & Environment.NewLine &
                            "         ag.SectCL," & Environment.NewLine &
                            "         LTRIM(ag.Civ + ' ' + ag.Nom) AS NomControleur," & Environment.NewLine &
                            "         drfl.DaCtle," & Environment.NewLine &
                            "         drfl.NbVp" & Environment.NewLine &
                            "  FROM belterex.CL_UL u" & Environment.NewLine &
                            "  INNER JOIN belterex.ADR ad ON u.Cheptel = ad.Cheptel" & Environment.NewLine &
                            "  LEFT JOIN belterex.CL_AGTS ag ON u.SectCL = ag.SectCL" & Environment.NewLine &
                            "  LEFT JOIN belterex.V_CL_DERNIER_REFLET drfl ON u.UL = drfl.UL" & Environment.NewLine &
                            "  WHERE u.TDaCes IS NULL;")

            ' One row per CL_REFLET row. The four exchange dates come from the V_CL_ECHANGE row
            ' with the same UL and a Date_Controle equal to DaCtle down to the time part; without
            ' such a row they are NULL. Several matching exchange rows repeat the report row. This
            ' view must be created after V_CL_ECHANGE.
            EnqueueWithInfo("CREATE VIEW belterex.V_CL_REFLETS" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT r.UL," & Environment.NewLine &
                            "         r.Civili," & Environment.NewLine &
                            "  		 r.NomPre," & Environment.NewLine &
                            "         r.Adresse," & Environment.NewLine &
                            "         r.Adresse2," & Environment.NewLine &
                            "         r.CPostal," & Environment.NewLine &
                            "         r.Commune," & Environment.NewLine &
                            "         r.DaCtle," & Environment.NewLine &
                            "         r.NivEtA," & Environment.NewLine &
                            "         r.Baisse," & Environment.NewLine &
                            "         r.MG12," & Environment.NewLine &
                            "         r.MP12," & Environment.NewLine &
                            "         r.CeKgLa," & Environment.NewLine &
                            "         r.Cell12," & Environment.NewLine &
                            "         r.CoutCompl," & Environment.NewLine &
                            "         r.PrixMoyConc," & Environment.NewLine &
                            "         r.CoefTraiteAT," & Environment.NewLine &
                            "         r.TotCompl," & Environment.NewLine &
                            "         r.CoProd," & Environment.NewLine &
                            "         r.EuroKgLa," & Environment.NewLine &
                            "         r.GrouAli," & Environment.NewLine &
                            "         r.GrouProd," & Environment.NewLine &
                            "         r.LaitAuton," & Environment.NewLine &
                            "         r.Lait12," & Environment.NewLine &
                            "         r.LaitTot," & Environment.NewLine &
                            "         r.LPUFCO," & Environment.NewLine &
                            "         r.LPUFFG," & Environment.NewLine &
                            "         r.LaitVT," & Environment.NewLine &
                            "         r.CellMoyMu," & Environment.NewLine &
                            "         r.CellMoyPri," & Environment.NewLine &
                            "         r.CellMoyT," & Environment.NewLine &
                            "         r.RgMoyLac," & Environment.NewLine &
                            "         r.MMC," & Environment.NewLine &
                            "         r.MSU12," & Environment.NewLine &
                            "         r.NB300T," & Environment.NewLine &
                            "         r.NB800T," & Environment.NewLine &
                            "         r.NB300M," & Environment.NewLine &
                            "         r.NB380M," & Environment.NewLine &
                            "         r.NB800M," & Environment.NewLine &
                            "         r.NB300P," & Environment.NewLine &
                            "         r.NB380P," & Environment.NewLine &
                            "         r.NB800P," & Environment.NewLine &
                            "         r.NbL1C1Vel," & Environment.NewLine &
                            "         r.NbLXC1Vel," & Environment.NewLine &
                            "         r.NbC1Vel," & Environment.NewLine &
                            "         r.NbVTMu," & Environment.NewLine &
                            "         r.NbNC," & Environment.NewLine &
                            "         r.NbTaries," & Environment.NewLine &
                            "         r.NbVP," & Environment.NewLine &
                            "         r.NbVT," & Environment.NewLine &
                            "         r.NiVePri," & Environment.NewLine &
                            "         r.NiVeMu," & Environment.NewLine &
                            "         r.NumMicro," & Environment.NewLine &
                            "         r.Origine," & Environment.NewLine &
                            "         r.PC300T," & Environment.NewLine &
                            "         r.PC800T," & Environment.NewLine &
                            "         r.PCLI80," & Environment.NewLine &
                            "         r.PCL1," & Environment.NewLine &
                            "         r.PrixLait," & Environment.NewLine &
                            "         r.ProdLaHCon," & Environment.NewLine &
                            "         r.RaceDom," & Environment.NewLine &
                            "         r.RappTrait," & Environment.NewLine &
                            "         r.SectCL," & Environment.NewLine &
                            "         r.TotLaiPri," & Environment.NewLine &
                            "         r.Uree," & Environment.NewLine &
                            "         r.TB12," & Environment.NewLine &
                            "         r.TBmoy," & Environment.NewLine &
                            "         r.TBmoyVelPri," & Environment.NewLine &
                            "         r.CellPriVel," & Environment.NewLine &
                            "         r.DaCes," & Environment.NewLine &
                            "         r.DaCrea," & Environment.NewLine &
                            "         r.TotDurLact," & Environment.NewLine &
                            "         r.TP12," & Environment.NewLine &
                            "         r.TPmoy," & Environment.NewLine &
                            "         r.TPmoyVelPri," & Environment.NewLine &
                            "         r.PerTraite," & Environment.NewLine &
                            "         r.ValEnergFour," & Environment.NewLine &
                            "         r.ZoneCL," & Environment.NewLine &
                            "         r.EdiReflet," & Environment.NewLine &
                            "         r.Cheptel," & Environment.NewLine &
                            "         r.Departement," & Environment.NewLine &
                            "         r.Ecart_PCon," & Environment.NewLine &
                            "         r.Ecart_SigCon," & Environment.NewLine &
                            "         r._3Traites," & Environment.NewLine &
                            "         r.MonoTraite," & Environment.NewLine &
                            "         r.NbHeurRobot," & Environment.NewLine &
                            "         r.ECM," & Environment.NewLine &
                            "         ec.Date_Trait_SIG," & Environment.NewLine &
                            "         ec.Date_Chgt_List_Pesee," & Environment.NewLine &
                            "         ec.Date_Chgt_Labo," & Environment.NewLine &
                            "         ec.Date_Analyse_Labo" & Environment.NewLine &
                            "  FROM belterex.CL_REFLET r" & Environment.NewLine &
                            "  LEFT JOIN belterex.V_CL_ECHANGE ec" & Environment.NewLine &
                            "  ON ((r.UL=ec.UL) AND (r.DaCtle=ec.Date_Controle));")

        End Sub

        ''' <summary>
        ''' Creates RVG_CTRCPB and its insert procedure; inserted rows always carry COSU '0'.
        ''' </summary>
        Private Sub Create_RVG_CTRCPB()

            ' The insert procedure is dropped before its table and created again only after the
            ' new table, the reverse of the teardown order. The key includes DACECB with its time
            ' part. Two rows with the same COPACH, NUCHEP, CRACEC and TYCECB on one day but at
            ' different times are therefore distinct keys. A repeat at the same instant is
            ' rejected even when COMOEC or other non-key columns differ.
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_RVG_CTRCPB", True)
            ' Dropping the table discards every stored control record.
            EnqueueDropTable("belterex.RVG_CTRCPB", True)

            ' The clustered primary key covers COPACH, NUCHEP, DACECB, CRACEC and TYCECB. With
            ' IGNORE_DUP_KEY OFF, a second insert of the same key raises an error and stores
            ' nothing. Under French_CI_AS, key values that differ only in case count as the same
            ' key. Values shorter than a char column are padded with spaces, so '12' in NUCHEP is
            ' stored followed by six spaces.
            EnqueueWithInfo("CREATE TABLE belterex.RVG_CTRCPB (" & Environment.NewLine &
                            "  COPACH char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  NUCHEP char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  DACECB datetime NOT NULL," & Environment.NewLine &
                            "  CRACEC char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  TYCECB char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  COMOEC char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  CPSCTE varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  TYPRAG varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  COCFCE varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  DFCECB datetime NULL," & Environment.NewLine &
                            "  DCRE datetime NOT NULL," & Environment.NewLine &
                            "  DMAJ datetime NOT NULL," & Environment.NewLine &
                            "  COOC char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  COSI char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  COSU char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT RVG_CTRCPB_pk PRIMARY KEY CLUSTERED (COPACH, NUCHEP, DACECB, CRACEC, TYCECB)" & Environment.NewLine &
                            "    WITH (" & Environment.NewLine &
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [PRIMARY]")

            ' COSU is not a parameter, so every row inserted here gets '0'. The fourteen
            ' parameters have no defaults and must all be passed; only CPSCTE, TYPRAG, COCFCE and
            ' DFCECB may be NULL. A value longer than a parameter's declared length is cut without
            ' error.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_CTRCPB" & Environment.NewLine &
                            "       @COPACH char(2)," & Environment.NewLine &
                            "       @NUCHEP char(8)," & Environment.NewLine &
                            "       @DACECB datetime," & Environment.NewLine &
                            "       @CRACEC char(2)," & Environment.NewLine &
                            "       @TYCECB char(1)," & Environment.NewLine &
                            "       @COMOEC char(4)," & Environment.NewLine &
                            "       @CPSCTE varchar(4)," & Environment.NewLine &
                            "       @TYPRAG varchar(2)," & Environment.NewLine &
                            "       @COCFCE varchar(2)," & Environment.NewLine &
                            "       @DFCECB datetime," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @COOC char(4)," & Environment.NewLine &
                            "       @COSI char(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.RVG_CTRCPB" & Environment.NewLine &
                            "         (COPACH," & Environment.NewLine &
                            "          NUCHEP," & Environment.NewLine &
                            "          DACECB," & Environment.NewLine &
                            "          CRACEC," & Environment.NewLine &
                            "          TYCECB," & Environment.NewLine &
                            "          COMOEC," & Environment.NewLine &
                            "          CPSCTE," & Environment.NewLine &
                            "          TYPRAG," & Environment.NewLine &
                            "          COCFCE," & Environment.NewLine &
                            "          DFCECB," & Environment.NewLine &
                            "          DCRE," & Environment.NewLine &
                            "          DMAJ," & Environment.NewLine &
                            "          COOC," & Environment.NewLine &
                            "          COSI," & Environment.NewLine &
                            "          COSU)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "         (@COPACH," & Environment.NewLine &
                            "          @NUCHEP," & Environment.NewLine &
                            "          @DACECB," & Environment.NewLine &
                            "          @CRACEC," & Environment.NewLine &
                            "          @TYCECB," & Environment.NewLine &
                            "          @COMOEC," & Environment.NewLine &
                            "          @CPSCTE," & Environment.NewLine &
                            "          @TYPRAG," & Environment.NewLine &
                            "          @COCFCE," & Environment.NewLine &
                            "          @DFCECB," & Environment.NewLine &
                            "          @DCRE," & Environment.NewLine &
                            "          @DMAJ," & Environment.NewLine &
                            "          @COOC," & Environment.NewLine &
                            "          @COSI," & Environment.NewLine &
                            "          '0');" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

    End Class

End Namespace
