' Upgrades the belterex schema from version 86 to 87 by dropping and recreating the view
' belterex.V_RVG_FG over RVG_BOFIGE and the three stored procedures that read it. FillSqlCommands
' only queues SQL text through the base class's Enqueue helpers, and queue order is the order the
' statements are listed. The view is dropped and recreated first, so the procedures created
' afterwards refer to the new view.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0086To0087Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' Passes the base class a new data worker, a BelterexDataChecker, and the source and
            ' target version numbers 86 and 87.
            MyBase.New(BelterexDataWorker.NewInstance, _
                        New BelterexDataChecker, 86, 87)
        End Sub

        ''' <summary>
        ''' Queues four drops and then four creates, so each CREATE comes after the drop of any
        ''' object with the same name.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The view goes before the procedures that select from it, since the procedures are
            ' recreated afterwards anyway.
            EnqueueDropView("belterex.V_RVG_FG", True)
            EnqueueDropProcedure("belterex.sp_get_V_RVG_FG", True)
            EnqueueDropProcedure("belterex.sp_get_V_RVG_FG_DerniereFg", True)
            EnqueueDropProcedure("belterex.sp_getcol_V_RVG_FG", True)

            ' SCHEMABINDING needs the two-part name belterex.RVG_BOFIGE and an explicit column
            ' list. While the view exists, it also blocks changes to the RVG_BOFIGE columns it
            ' reads.
            EnqueueWithInfo("CREATE VIEW belterex.V_RVG_FG" & Environment.NewLine & _
                            "WITH SCHEMABINDING" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "  SELECT f.COPAIP AS CpMere," & Environment.NewLine & _
                            "  " & vbTab & "     f.NUNATI AS NumMere," & Environment.NewLine & _
                            "         f.DAFIGE AS DtFinGestation," & Environment.NewLine & _
                            "         f.COCOFG AS ConditionsFinGestation," & Environment.NewLine & _
                            "         f.COPCFG AS CpCheptel," & Environment.NewLine & _
                            "         f.NUCHFG AS NumCheptel," & Environment.NewLine & _
                            "         f.COFGMU AS CodeMultiple," & Environment.NewLine & _
                            "         f.COFIGE AS CodeFinGestation," & Environment.NewLine & _
                            "         f.RAVELA AS RangVelage" & Environment.NewLine & _
                            "  FROM belterex.RVG_BOFIGE f;")
            ' Matches one mother on both key columns plus an exact datetime, so the time part must
            ' match as well; it returns zero rows or every row sharing that key.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_V_RVG_FG" & Environment.NewLine & _
                              "       @CpMere char(2)," & Environment.NewLine & _
                              "       @NumMere varchar(12)," & Environment.NewLine & _
                              "       @DtFinGestation datetime" & Environment.NewLine & _
                              "AS" & Environment.NewLine & _
                              "BEGIN" & Environment.NewLine & _
                              "  SELECT *" & Environment.NewLine & _
                              "  FROM belterex.V_RVG_FG" & Environment.NewLine & _
                              "  WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere) AND (DtFinGestation=@DtFinGestation))" & Environment.NewLine & _
                              "END")
            ' Returns every row for one mother, oldest end-of-gestation date first, or an empty
            ' set if she has none.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_V_RVG_FG" & Environment.NewLine & _
                              "       @CpMere char(2)," & Environment.NewLine & _
                              "       @NumMere varchar(12)" & Environment.NewLine & _
                              "AS" & Environment.NewLine & _
                              "BEGIN" & Environment.NewLine & _
                              "  SELECT *" & Environment.NewLine & _
                              "  FROM belterex.V_RVG_FG" & Environment.NewLine & _
                              "  WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere))" & Environment.NewLine & _
                              "  ORDER BY DtFinGestation ASC" & Environment.NewLine & _
                              "END")
            ' The subquery finds the mother's latest DtFinGestation, and the join keeps her rows
            ' with that date. If two of three rows share the latest date, both are returned. With
            ' no rows, MAX yields NULL, the equality fails and the result is empty.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_V_RVG_FG_DerniereFg" & Environment.NewLine & _
                              "       @CpMere char(2)," & Environment.NewLine & _
                              "       @NumMere varchar(12)" & Environment.NewLine & _
                              "AS" & Environment.NewLine & _
                              "BEGIN" & Environment.NewLine & Environment.NewLine & _
                              vbTab & "SELECT f.*" & Environment.NewLine & _
                              "    FROM belterex.V_RVG_FG f" & Environment.NewLine & _
                              "    INNER JOIN (SELECT MAX(DtFinGestation) AS MaxDtFg FROM belterex.V_RVG_FG" & Environment.NewLine & _
                              "                WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere))" & Environment.NewLine & _
                              "               ) As rqMaxFg" & Environment.NewLine & _
                              "    ON ((f.CpMere=@CpMere) AND (f.NumMere=@NumMere) AND (f.DtFinGestation=rqMaxFg.MaxDtFg));" & Environment.NewLine & Environment.NewLine & _
                              "END")
        End Sub
    End Class
End Namespace
