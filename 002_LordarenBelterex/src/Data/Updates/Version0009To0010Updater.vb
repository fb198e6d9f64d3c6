' Moves the belterex schema from version 9 to 10 by filling a queue of SQL commands for the base
' SQL Server updater to run. The constructor hands the base a new data worker, a checker and the
' numbers 9 and 10. FillSqlCommands then queues, in a fixed order, drops of old views and
' procedures, new lookup procedures on CL_AGTS and CL_UL, a redefinition of dbo.V_ADRESSE, and
' finally drops of the SECT and UL tables.
Namespace Lordaren.Belterex.Data.Updates

    Friend NotInheritable Class Version0009To0010Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            ' The 9 and 10 match the version step in the class name, and a new data worker
            ' instance is requested for each updater.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 9, 10)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            Me.EnqueueDropView("belterex.V_PREL_AUTO_CL", True)
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_AGTS_FOR_SECT", False)
            Me.EnqueueDropProcedure("belterex.sp_get_SECT", False)
            Me.EnqueueDropProcedure("belterex.sp_getcol_SECT", False)
            ' Both filters must match, and under the default ANSI_NULLS setting a NULL argument
            ' matches no row, because = never compares true against NULL.
            Me.EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_get_CL_AGTS" & Environment.NewLine &
                "       @Departement char(2)," & Environment.NewLine &
                "       @SectCL char(3)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT * FROM belterex.CL_AGTS" & Environment.NewLine &
                "     WHERE ((Departement=@Departement) AND (SectCL=@SectCL));" & Environment.NewLine &
                Environment.NewLine &
                "END")
            ' Returns every agent row, sorted by sector first and then by department.
            Me.EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_getcol_CL_AGTS" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT * FROM belterex.CL_AGTS" & Environment.NewLine &
                "     ORDER BY SectCL ASC, Departement ASC;" & Environment.NewLine &
                Environment.NewLine &
                "END")
            ' Because the view uses SCHEMABINDING, it is redefined before SECT is dropped, since
            ' SQL Server refuses to drop a table that a schema-bound view still references. The
            ' first branch builds Cheptel from the sector, so SectCL '012' gives 'CL012', and sets
            ' TDFin to NULL. UNION, not UNION ALL, drops rows that are identical in both branches,
            ' and both branches keep only department '67'.
            Me.EnqueueWithInfo(
                "ALTER VIEW dbo.V_ADRESSE" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "SELECT 'FR' AS CpCheptel," & Environment.NewLine &
                "       'CL' + SectCL AS Cheptel," & Environment.NewLine &
                "       Civ AS Civil," & Environment.NewLine &
                "       Nom AS Nom," & Environment.NewLine &
                "       Tel1 AS Tel1," & Environment.NewLine &
                "       Tel2 AS Tel2," & Environment.NewLine &
                "       Fax AS Fax," & Environment.NewLine &
                "       Adr1 AS Adresse," & Environment.NewLine &
                "       Adr2 AS Adresse2," & Environment.NewLine &
                "       Copost AS CPostal," & Environment.NewLine &
                "       Commune AS Commune," & Environment.NewLine &
                "       NULL AS TDFin" & Environment.NewLine &
                "FROM belterex.CL_AGTS WHERE Departement='67'" & Environment.NewLine &
                "UNION" & Environment.NewLine &
                "SELECT CpCheptel," & Environment.NewLine &
                "       Cheptel," & Environment.NewLine &
                "       Civil," & Environment.NewLine &
                "       Nom," & Environment.NewLine &
                "       Tel1," & Environment.NewLine &
                "       Tel2," & Environment.NewLine &
                "       Fax," & Environment.NewLine &
                "       Adresse," & Environment.NewLine &
                "       Adresse2," & Environment.NewLine &
                "       CPostal," & Environment.NewLine &
                "       Commune," & Environment.NewLine &
                "       TDFin" & Environment.NewLine &
                "FROM belterex.ADR WHERE Departement='67'")
            ' This drop is queued after the ALTER VIEW above, so the schema binding on V_ADRESSE
            ' cannot block it.
            Me.EnqueueDropTable("belterex.SECT", False)
            Me.EnqueueDropProcedure("belterex.sp_get_UL", False)
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_UL67", False)
            ' Returns the CL_UL rows whose Cheptel equals the given eight-character code.
            Me.EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_get_CL_UL" & Environment.NewLine &
                "       @Cheptel char(8)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "  SELECT *" & Environment.NewLine &
                "  FROM belterex.CL_UL" & Environment.NewLine &
                "  WHERE Cheptel=@Cheptel" & Environment.NewLine &
                "END")
            ' UL is dropped last, after both of its procedures have been queued for removal.
            Me.EnqueueDropTable("belterex.UL", False)
        End Sub

    End Class

End Namespace
