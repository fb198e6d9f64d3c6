' Alters two stored procedures that count belterex.SKB rows per Cheptel, TypeBou and Electro,
' keeping only rows whose TDComm falls in a date range and whose TDRetour is NULL. The two are
' identical except for the Electro test: one counts rows with an Electro value and the other rows
' without one. Any change to the shared filter or grouping therefore has to be made in both. The
' constructor passes the base updater its worker, its checker and the numbers 62 and 63, and the
' base updater handles the rest.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0062To0063Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 62, 63)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' BETWEEN is inclusive at both ends, so a @DtMax at midnight leaves out later times on
            ' that day. @TypeBou is matched with LIKE, so '%' selects every TypeBou. Here each
            ' non-NULL Electro value gets its own group and count. The Conventionelle version
            ' below keeps only NULL Electro, so its grouping yields one row per Cheptel and
            ' TypeBou.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_Bilan_SKB_Electronique" & Environment.NewLine &
                            "	@DtMin datetime," & Environment.NewLine &
                            "	@DtMax datetime," & Environment.NewLine &
                            "	@TypeBou varchar(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "    SELECT Cheptel," & Environment.NewLine &
                            "    	   TypeBou," & Environment.NewLine &
                            "    	   Count(*) AS NbBoucles," & Environment.NewLine &
                            "    	   Electro" & Environment.NewLine &
                            "	FROM belterex.SKB" & Environment.NewLine &
                            "	WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & Environment.NewLine &
                            "       AND (TypeBou LIKE @TypeBou)" & Environment.NewLine &
                            "       AND (Electro IS NOT NULL)" & Environment.NewLine &
                            "       AND (TDRetour IS NULL))" & Environment.NewLine &
                            "	GROUP BY Cheptel, TypeBou, Electro" & Environment.NewLine &
                            "    ORDER BY Cheptel;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            '--End

            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_Bilan_SKB_Conventionelle" & Environment.NewLine &
                            "	@DtMin datetime," & Environment.NewLine &
                            "	@DtMax datetime," & Environment.NewLine &
                            "	@TypeBou varchar(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "    SELECT Cheptel," & Environment.NewLine &
                            "    	   TypeBou," & Environment.NewLine &
                            "    	   Count(*) AS NbBoucles," & Environment.NewLine &
                            "    	   Electro" & Environment.NewLine &
                            "	FROM belterex.SKB" & Environment.NewLine &
                            "	WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & Environment.NewLine &
                            "       AND (TypeBou LIKE @TypeBou)" & Environment.NewLine &
                            "       AND (Electro IS NULL)" & Environment.NewLine &
                            "       AND (TDRetour IS NULL))" & Environment.NewLine &
                            "	GROUP BY Cheptel, TypeBou, Electro" & Environment.NewLine &
                            "    ORDER BY Cheptel;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            '--End

        End Sub
    End Class
End Namespace
