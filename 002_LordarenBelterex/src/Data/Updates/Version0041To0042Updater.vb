' Schema step from version 41 to 42 that replaces three read-only procedures over the SKB table
' and rebuilds the CL_CPTE_RENDU table with its insert procedure. Each SKB procedure is dropped
' right before it is recreated. For CL_CPTE_RENDU, the procedure is dropped before the table and
' recreated only after the table and its two indexes exist. Dropping the table discards its rows,
' so CL_CPTE_RENDU starts empty at version 42. FillSqlCommands runs none of this itself; it only
' queues the statements in this order.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Met à jour le schéma de la base de données pour la version 42 de l'application.
    ''' </summary>
    Friend NotInheritable Class Version0041To0042Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Crée un nouvel environnement de mise à jour du schéma de la base de données entre les
        ''' versions 41 et 42 de l'application.
        ''' </summary>
        Public Sub New()
            ' Same base-class inputs as the previous step. The starting version 41 is the target
            ' of the 40 to 41 updater, and 42 is the new version.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 41, 42)
        End Sub

        ''' <summary>
        ''' Remplit la collection de commandes SQL nécessaires pour passer le schéma de la DB de la
        ''' version 41 à la version 42.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' SP
            EnqueueDropProcedure("belterex.sp_getcol_Bilan_SKB_Electronique", True)

            ' Counts SKB rows per Cheptel, TypeBou and Electro, among rows whose Electro is set.
            ' BETWEEN includes both bounds, and TDComm is a datetime, so a @DtMax at midnight
            ' leaves out the rest of that day. @TypeBou is a one-character LIKE pattern: '%'
            ' matches any non-NULL TypeBou, a letter matches only that value, and rows with a NULL
            ' TypeBou never match. Rows are sorted by Cheptel only, so the order of groups sharing
            ' a Cheptel is not fixed.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_Bilan_SKB_Electronique" & vbNewLine &
                            "	@DtMin datetime," & vbNewLine &
                            "	@DtMax datetime," & vbNewLine &
                            "	@TypeBou varchar(1)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "    SELECT Cheptel," & vbNewLine &
                            "    	   TypeBou," & vbNewLine &
                            "    	   Count(*) AS NbBoucles," & vbNewLine &
                            "    	   Electro" & vbNewLine &
                            "	FROM belterex.SKB" & vbNewLine &
                            "	WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & vbNewLine &
                            "       AND (TypeBou LIKE @TypeBou)" & vbNewLine &
                            "       AND (Electro IS NOT NULL))" & vbNewLine &
                            "	GROUP BY Cheptel, TypeBou, Electro" & vbNewLine &
                            "    ORDER BY Cheptel;" & vbNewLine &
                            vbNewLine &
                            "END")

            ' SP
            EnqueueDropProcedure("belterex.sp_getcol_Bilan_SKB_Conventionelle", True)

            ' Same query as the electronic report, but restricted to rows whose Electro is NULL.
            ' The Electro column it returns is therefore always NULL, and each group is one
            ' Cheptel and TypeBou pair. For the same dates and pattern, every matching SKB row is
            ' counted by exactly one of the two reports.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_Bilan_SKB_Conventionelle" & vbNewLine &
                            "	@DtMin datetime," & vbNewLine &
                            "	@DtMax datetime," & vbNewLine &
                            "	@TypeBou varchar(1)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "    SELECT Cheptel," & vbNewLine &
                            "    	   TypeBou," & vbNewLine &
                            "    	   Count(*) AS NbBoucles," & vbNewLine &
                            "    	   Electro" & vbNewLine &
                            "	FROM belterex.SKB" & vbNewLine &
                            "	WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & vbNewLine &
                            "       AND (TypeBou LIKE @TypeBou)" & vbNewLine &
                            "       AND (Electro IS NULL))" & vbNewLine &
                            "	GROUP BY Cheptel, TypeBou, Electro" & vbNewLine &
                            "    ORDER BY Cheptel;" & vbNewLine &
                            vbNewLine &
                            "END")

            ' SP
            EnqueueDropProcedure("belterex.sp_getcol_SKB_ForListe", True)

            ' Returns whole SKB rows rather than counts, and every filter is a LIKE pattern, so
            ' passing '%' for @Cheptel, @TypeBou or @Electro lifts that filter for non-NULL
            ' values. A LIKE never matches NULL, so rows with no Electro, the ones the
            ' conventional report counts, never appear here whatever pattern is passed. Rows with
            ' the same TDComm are ordered by Bovin.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_SKB_ForListe" & vbNewLine &
                            "	@DtMin datetime," & vbNewLine &
                            "    @DtMax datetime," & vbNewLine &
                            "    @Cheptel varchar(8)," & vbNewLine &
                            "    @TypeBou varchar(1)," & vbNewLine &
                            "    @Electro varchar(3)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "	SELECT *" & vbNewLine &
                            "    FROM belterex.SKB" & vbNewLine &
                            "    WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & vbNewLine &
                            "       AND (Cheptel LIKE @Cheptel)" & vbNewLine &
                            "       AND (TypeBou LIKE @TypeBou)" & vbNewLine &
                            "       AND (Electro LIKE @Electro))" & vbNewLine &
                            "    ORDER BY TDComm ASC, Bovin ASC;" & vbNewLine &
                            vbNewLine &
                            "END")

            ' SP
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_CPTE_RENDU_Aggrege", True)
            ' Tables
            ' En INSERT partiel :
            EnqueueDropTable("belterex.CL_CPTE_RENDU", True)

            ' Tables
            EnqueueWithInfo("CREATE TABLE [belterex].[CL_CPTE_RENDU] (" & vbNewLine &
                            "  [DaCtleUL] datetime NOT NULL," & vbNewLine &
                            "  [SectCL] varchar(5) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [UL] varchar(13) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NbLignes] int NOT NULL," & vbNewLine &
                            "  [Cheptel] varchar(8) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Departement] varchar(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  CONSTRAINT [CL_CPTE_RENDU_pk] PRIMARY KEY CLUSTERED ([DaCtleUL], [SectCL], [UL])" & vbNewLine &
                            ")" & vbNewLine &
                            "ON [BELTEREX]")
            ' CL_CPTE_RENDU is clustered on its primary key (DaCtleUL, SectCL, UL), so a second
            ' insert with the same three values fails. Callers never pass Cheptel: the procedure
            ' stores LEFT(@UL, 8), so UL '3512345678901' gives Cheptel '35123456'. This index
            ' serves lookups on that prefix.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_CPTE_RENDU_idx] ON [belterex].[CL_CPTE_RENDU]" & vbNewLine &
                            "  ([Cheptel])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' Departement is LEFT(@UL, 2), '35' in the example above, so it always equals the
            ' first two characters of the row's Cheptel. The procedure takes @DaCtleUL as
            ' varchar(10) text converted with style 102, the yyyy.mm.dd form. A NULL or
            ' unconvertible value makes the insert fail, since DaCtleUL is NOT NULL and part of
            ' the key.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_CPTE_RENDU_idx2] ON [belterex].[CL_CPTE_RENDU]" & vbNewLine &
                            "  ([Departement])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' SP
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_CPTE_RENDU_Aggrege" & vbNewLine &
                            "      @DaCtleUL varchar(10)," & vbNewLine &
                            "      @SectCL varchar(5)," & vbNewLine &
                            "      @UL varchar(13)," & vbNewLine &
                            "      @NbLignes int" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     INSERT INTO belterex.CL_CPTE_RENDU" & vbNewLine &
                            "           (DaCtleUL," & vbNewLine &
                            "            SectCL ," & vbNewLine &
                            "            UL," & vbNewLine &
                            "            NbLignes," & vbNewLine &
                            "            Cheptel," & vbNewLine &
                            "            Departement)" & vbNewLine &
                            "     VALUES" & vbNewLine &
                            "           (CONVERT(datetime, @DaCtleUL, 102)," & vbNewLine &
                            "            @SectCL," & vbNewLine &
                            "            @UL," & vbNewLine &
                            "            @NbLignes," & vbNewLine &
                            "            LEFT(@UL, 8)," & vbNewLine &
                            "            LEFT(@UL, 2))" & vbNewLine &
                            vbNewLine &
                            "END")

        End Sub

    End Class

End Namespace
