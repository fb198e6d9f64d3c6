' Replaces five read procedures over belterex.CL_CONTRAT and belterex.CL_HIS_ADHCL when moving
' from version 77 to 78. FillSqlCommands queues the CL_CONTRAT procedures first and then the
' CL_HIS_ADHCL ones. Each procedure is dropped just before its CREATE, so the new text takes over
' the old name. Two query shapes recur. One returns a herd's rows that are active on a given date;
' the other lists all of a herd's rows ordered by start date. CL_HIS_ADHCL also gets a query for
' rows that overlap a period.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Contient la mise à jour de la version 77 à 78.
    ''' </summary>
    Friend NotInheritable Class Version0077To0078Updater

        Inherits BaseSqlServerUpdater

        Public Sub New()

            ' Same worker and checker as in the other updaters, with versions 77 and 78.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 77, 78)

        End Sub

        ''' <inheritdoc />
        Protected Overrides Sub FillSqlCommands()

            ' The contract procedures are queued before the history ones. The two groups touch
            ' different tables, so this order only fixes the sequence of the queued statements.
            Me.Maj_CL_CONTRAT()

            Me.Maj_CL_HIS_ADHCL()

        End Sub

        Private Sub Maj_CL_CONTRAT()

            Me.EnqueueDropProcedure("belterex.sp_get_CL_CONTRAT_ChepDtRech", True)

            ' A row matches when its start is on or before @DtRech and its end is NULL or on or
            ' after @DtRech. Both bounds are therefore inclusive: a contract that ends on the
            ' search date itself is still returned. A row with a NULL AdhCLDeb never matches. When
            ' several contracts of the herd are active on that date, all of them come back, in no
            ' fixed order.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CL_CONTRAT_ChepDtRech" & System.Environment.NewLine &
                               "       @Cheptel char(8)," & System.Environment.NewLine &
                               "       @DtRech datetime" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  SELECT * FROM belterex.CL_CONTRAT" & System.Environment.NewLine &
                               "  WHERE ((Cheptel=@Cheptel)" & System.Environment.NewLine &
                               "     AND (((AdhCLDeb<=@DtRech) AND (AdhCLFin IS NULL))" & System.Environment.NewLine &
                               "       OR ((AdhCLDeb<=@DtRech) AND (AdhCLFin>=@DtRech))));" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

            Me.EnqueueDropProcedure("belterex.sp_getcol_CL_CONTRAT_Cheptel", True)

            ' Lists every contract of the herd, earliest start first. Rows whose AdhCLDeb is NULL
            ' come before the others, because SQL Server sorts NULL lowest in ascending order.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_CONTRAT_Cheptel" & System.Environment.NewLine &
                               "       @Cheptel char(8)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  SELECT * FROM belterex.CL_CONTRAT" & System.Environment.NewLine &
                               "  WHERE (Cheptel=@Cheptel)" & System.Environment.NewLine &
                               "  ORDER BY AdhCLDeb ASC;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        End Sub

        Private Sub Maj_CL_HIS_ADHCL()

            Me.EnqueueDropProcedure("belterex.sp_get_CL_HIS_ADHCL_ChepDtRech", True)

            ' Uses the same inclusive date test as the CL_CONTRAT version above, applied to DaDeb
            ' and DaFin. There is no ORDER BY here, so the row order is not fixed.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CL_HIS_ADHCL_ChepDtRech" & System.Environment.NewLine &
                               "       @Cheptel char(8)," & System.Environment.NewLine &
                               "       @DtRech datetime" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  SELECT * FROM belterex.CL_HIS_ADHCL" & System.Environment.NewLine &
                               "  WHERE ((Cheptel=@Cheptel)" & System.Environment.NewLine &
                               "     AND (((DaDeb<=@DtRech) AND (DaFin IS NULL))" & System.Environment.NewLine &
                               "       OR ((DaDeb<=@DtRech) AND (DaFin>=@DtRech))))" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

            Me.EnqueueDropProcedure("belterex.sp_getcol_CL_HIS_ADHCL_Cheptel", True)

            ' Lists every CL_HIS_ADHCL row of the herd, ordered by DaDeb.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_HIS_ADHCL_Cheptel" & System.Environment.NewLine &
                               "       @Cheptel char(8)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  SELECT * FROM belterex.CL_HIS_ADHCL" & System.Environment.NewLine &
                               "  WHERE (Cheptel=@Cheptel)" & System.Environment.NewLine &
                               "  ORDER BY DaDeb ASC;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

            Me.EnqueueDropProcedure("belterex.sp_getcol_CL_HIS_ADHCL_CheptelPeriode", True)

            ' Returns the rows that overlap the period. A row qualifies when it starts on or
            ' before @DtFinPeriode and is either open-ended or ends strictly after @DtDebPeriode.
            ' A row whose DaFin equals @DtDebPeriode is left out, whereas the single-date query
            ' above keeps a row whose end equals the search date.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_HIS_ADHCL_CheptelPeriode" & System.Environment.NewLine &
                               "       @Cheptel char(8)," & System.Environment.NewLine &
                               "       @DtDebPeriode datetime," & System.Environment.NewLine &
                               "       @DtFinPeriode datetime" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  SELECT * FROM belterex.CL_HIS_ADHCL" & System.Environment.NewLine &
                               "  WHERE ((Cheptel=@Cheptel)" & System.Environment.NewLine &
                               "     AND (DaDeb<=@DtFinPeriode)" & System.Environment.NewLine &
                               "     AND ((DaFin IS NULL) OR (DaFin >@DtDebPeriode)))" & System.Environment.NewLine &
                               "  ORDER BY DaDeb ASC;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        End Sub

    End Class

End Namespace
