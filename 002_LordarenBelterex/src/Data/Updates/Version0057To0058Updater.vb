' Moves the belterex database from step 57 to 58 by redefining three stored procedures that
' already exist over the belterex.SKB table. Two of them are report queries that count SKB rows
' per Cheptel. One keeps rows whose Electro is set and the other keeps rows whose Electro is NULL,
' so together they split the same filtered rows into two groups that never overlap. The third
' inserts a single SKB row and converts its date strings to datetime on the server. All SQL text
' is built in VB and handed to the base updater through FillSqlCommands; nothing in this class
' runs it directly.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' The class is sealed and Friend, so it cannot be subclassed or built outside this assembly.
    ''' Its whole behaviour comes from the constructor arguments and the SQL it passes in
    ''' FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0057To0058Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The constructor takes no arguments, so every instance gets the same setup: a worker from
        ''' BelterexDataWorker.NewInstance, a new BelterexDataChecker and the fixed pair 57, 58.
        ''' </summary>
        Public Sub New()
            ' The second number, 58, equals the first number that Version0058To0059Updater passes.
            ' Changing either side breaks that match between the two consecutive updaters.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker(), 57, 58)
        End Sub

        ''' <summary>
        ''' All three statements use ALTER PROCEDURE, so each procedure must already exist in the
        ''' belterex schema, or that statement fails.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Keeps only rows whose TDComm lies between @DtMin and @DtMax, both bounds included,
            ' whose TDRetour is set and whose Electro is not NULL. It then counts them per
            ' Cheptel, TypeBou and Electro. Because Electro is in the GROUP BY, one Cheptel can
            ' give several rows: 3 rows with one Electro value and 2 with another yield two rows,
            ' with NbBoucles 3 and 2. @TypeBou is compared with LIKE, so '%' keeps every non-NULL
            ' TypeBou, while a plain letter acts as equality. A @DtMax at midnight excludes later
            ' times on that day.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_Bilan_SKB_Electronique" & Environment.NewLine &
                            "	@DtMin datetime," & Environment.NewLine &
                            "	@DtMax datetime," & Environment.NewLine &
                            "	@TypeBou varchar(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "    SELECT Cheptel," & Environment.NewLine &
                            "    	   TypeBou," & Environment.NewLine &
                            "    	   Count(*) AS NbBoucles," & Environment.NewLine &
                            "    	   Electro" & Environment.NewLine &
                            "	FROM belterex.SKB" & Environment.NewLine &
                            "	WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & Environment.NewLine &
                            "       AND (TypeBou LIKE @TypeBou)" & Environment.NewLine &
                            "       AND (Electro IS NOT NULL)" & Environment.NewLine &
                            "       AND (TDRetour IS NOT NULL))" & Environment.NewLine &
                            "	GROUP BY Cheptel, TypeBou, Electro" & Environment.NewLine &
                            "    ORDER BY Cheptel;" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' Same filter, grouping and order as the previous procedure, except that it keeps only
            ' rows whose Electro IS NULL. For the same parameters, the NbBoucles of the two
            ' procedures therefore add up to all rows passing the date, TypeBou and TDRetour
            ' filters. Since Electro is always NULL here, grouping by it splits nothing: each
            ' Cheptel and TypeBou pair gives exactly one row, and its Electro column comes back
            ' NULL.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_Bilan_SKB_Conventionelle" & Environment.NewLine &
                            "	@DtMin datetime," & Environment.NewLine &
                            "	@DtMax datetime," & Environment.NewLine &
                            "	@TypeBou varchar(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "    SELECT Cheptel," & Environment.NewLine &
                            "    	   TypeBou," & Environment.NewLine &
                            "    	   Count(*) AS NbBoucles," & Environment.NewLine &
                            "    	   Electro" & Environment.NewLine &
                            "	FROM belterex.SKB" & Environment.NewLine &
                            "	WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & Environment.NewLine &
                            "       AND (TypeBou LIKE @TypeBou)" & Environment.NewLine &
                            "       AND (Electro IS NULL)" & Environment.NewLine &
                            "       AND (TDRetour IS NOT NULL))" & Environment.NewLine &
                            "	GROUP BY Cheptel, TypeBou, Electro" & Environment.NewLine &
                            "    ORDER BY Cheptel;" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' Inserts one belterex.SKB row per call, mapping each parameter to the column of the
            ' same name. The four date parameters arrive as strings and go through CONVERT style
            ' 102, the ANSI yyyy.mm.dd form; @TDaUtil is char(10), exactly that width. A string
            ' that cannot be read as a date raises a conversion error and the whole insert fails,
            ' while a NULL date parameter is stored as NULL. Nothing checks for an existing row
            ' first, so calling twice with the same values inserts twice unless a table constraint
            ' rejects it.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_SKB" & Environment.NewLine &
                                "       @CodUtil char(1)," & Environment.NewLine &
                                "       @TDaUtil char(10)," & Environment.NewLine &
                                "       @NuCom int," & Environment.NewLine &
                                "       @NuCompRendu int," & Environment.NewLine &
                                "       @NuEnt char(8)," & Environment.NewLine &
                                "       @TypeBou char(1)," & Environment.NewLine &
                                "       @Cheptel char(8)," & Environment.NewLine &
                                "       @CpBovin varchar(2)," & Environment.NewLine &
                                "       @Bovin varchar(12)," & Environment.NewLine &
                                "       @NuSerie varchar(8)," & Environment.NewLine &
                                "       @NuTrav varchar(4)," & Environment.NewLine &
                                "       @CodReb char(1)," & Environment.NewLine &
                                "       @TDComm varchar(10)," & Environment.NewLine &
                                "       @TDLivr varchar(10)," & Environment.NewLine &
                                "       @TDRetour varchar(10)," & Environment.NewLine &
                                "       @NuComFab varchar(8)," & Environment.NewLine &
                                "       @CodRetour varchar(1)," & Environment.NewLine &
                                "       @Electro varchar(3)," & Environment.NewLine &
                                "       @CodeFab varchar(1)," & Environment.NewLine &
                                "       @CodeEspece varchar(1)," & Environment.NewLine &
                                "       @TypPdt varchar(1)," & Environment.NewLine &
                                "       @RepPdt1 varchar(8)," & Environment.NewLine &
                                "       @RepPdt2 varchar(8)," & Environment.NewLine &
                                "       @Departement varchar(2)" & Environment.NewLine &
                                "AS" & Environment.NewLine &
                                "BEGIN" & Environment.NewLine & Environment.NewLine &
                                "     INSERT INTO belterex.SKB" & Environment.NewLine &
                                "         (CodUtil," & Environment.NewLine &
                                "          TDaUtil," & Environment.NewLine &
                                "          NuCom," & Environment.NewLine &
                                "          NuCompRendu," & Environment.NewLine &
                                "          NuEnt," & Environment.NewLine &
                                "          TypeBou," & Environment.NewLine &
                                "          Cheptel," & Environment.NewLine &
                                "          CpBovin," & Environment.NewLine &
                                "          Bovin," & Environment.NewLine &
                                "          NuSerie," & Environment.NewLine &
                                "          NuTrav," & Environment.NewLine &
                                "          CodReb," & Environment.NewLine &
                                "          TDComm," & Environment.NewLine &
                                "          TDLivr," & Environment.NewLine &
                                "          TDRetour," & Environment.NewLine &
                                "          NuComFab," & Environment.NewLine &
                                "          CodRetour," & Environment.NewLine &
                                "          Electro," & Environment.NewLine &
                                "          CodeFab," & Environment.NewLine &
                                "          CodeEspece," & Environment.NewLine &
                                "          TypPdt," & Environment.NewLine &
                                "          RepPdt1," & Environment.NewLine &
                                "          RepPdt2," & Environment.NewLine &
                                "          Departement)" & Environment.NewLine &
                                "     VALUES" & Environment.NewLine &
                                "         (@CodUtil," & Environment.NewLine &
                                "          CONVERT(datetime, @TDaUtil, 102)," & Environment.NewLine &
                                "          @NuCom," & Environment.NewLine &
                                "          @NuCompRendu," & Environment.NewLine &
                                "          @NuEnt," & Environment.NewLine &
                                "          @TypeBou," & Environment.NewLine &
                                "          @Cheptel," & Environment.NewLine &
                                "          @CpBovin," & Environment.NewLine &
                                "          @Bovin," & Environment.NewLine &
                                "          @NuSerie," & Environment.NewLine &
                                "          @NuTrav," & Environment.NewLine &
                                "          @CodReb," & Environment.NewLine &
                                "          CONVERT(datetime, @TDComm, 102)," & Environment.NewLine &
                                "          CONVERT(datetime, @TDLivr, 102)," & Environment.NewLine &
                                "          CONVERT(datetime, @TDRetour, 102)," & Environment.NewLine &
                                "          @NuComFab," & Environment.NewLine &
                                "          @CodRetour," & Environment.NewLine &
                                "          @Electro," & Environment.NewLine &
                                "          @CodeFab," & Environment.NewLine &
                                "          @CodeEspece," & Environment.NewLine &
                                "          @TypPdt," & Environment.NewLine &
                                "          @RepPdt1," & Environment.NewLine &
                                "          @RepPdt2," & Environment.NewLine &
                                "          @Departement);" & Environment.NewLine & Environment.NewLine &
                                "END")
        End Sub

    End Class

End Namespace
