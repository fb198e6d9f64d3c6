' Rewrites belterex.sp_getcol_Cheptels_Actifs so that it filters active records through three
' chained CTEs and returns the matching rows of belterex.V_CheptelAsTiers_DernierDet. The
' constructor registers the 93 → 94 step, and FillSqlCommands enqueues only this one ALTER
' PROCEDURE.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0093To0094Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(
                BelterexDataWorker.NewInstance(),
                New BelterexDataChecker(),
                93, 94)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' @Departement and @Production are used as LIKE patterns against a.Cheptel and
            ' a.Productions, so '%' matches everything and a value such as 'AB%' keeps Cheptels
            ' that start with AB. Each bTest flag switches its filter on only when it is 1. With
            ' @bTestRattachementBellemex=1 and @bEstRattachementBellemex=0, only rows with a NULL
            ' CodeOctave remain. Because the join to ENTERPRISE is a LEFT JOIN, a row with no
            ' match there gets Actif 0 through ISNULL. The final join goes back to
            ' V_CheptelAsTiers_DernierDet to return all of its columns.
            Me.EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_getcol_Cheptels_Actifs" & Environment.NewLine &
                "       @Departement varchar(3)," & Environment.NewLine &
                "       @Production varchar(3)," & Environment.NewLine &
                "       @bTestRattachementBellemex bit," & Environment.NewLine &
                "       @bEstRattachementBellemex bit," & Environment.NewLine &
                "       @bTestActifBellemex bit," & Environment.NewLine &
                "       @bEstActifBellemex bit" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                vbTab & "WITH" & Environment.NewLine &
                "    tmp_ElevagesActifs" & Environment.NewLine &
                "    AS (" & Environment.NewLine &
                "        SELECT ISNULL(oc.Actif,0) AS Actif," & Environment.NewLine &
                "               ch.CodeOctave," & Environment.NewLine &
                "               a.Cheptel" & Environment.NewLine &
                "        FROM belterex.V_ELEVEURS_ACTIF a" & Environment.NewLine &
                "        INNER JOIN belterex.V_CheptelAsTiers_DernierDet ch ON (a.Cheptel = ch.NumeroTiers)" & Environment.NewLine &
                "        LEFT JOIN INTER_SERVICES.octave.ENTERPRISE oc ON (ch.ExternalTableId = oc.EntId)" & Environment.NewLine &
                "        WHERE ((a.Cheptel LIKE @Departement) AND (a.Productions LIKE @Production))" & Environment.NewLine &
                "       )," & Environment.NewLine &
                "    tmp_Rattachement" & Environment.NewLine &
                "    AS (" & Environment.NewLine &
                "    " & vbTab & "SELECT *" & Environment.NewLine &
                "        FROM tmp_ElevagesActifs" & Environment.NewLine &
                "        WHERE ((@bTestRattachementBellemex=0)" & Environment.NewLine &
                "        " & vbTab & vbTab & vbTab & "OR" & Environment.NewLine &
                "               ((@bTestRattachementBellemex=1)" & Environment.NewLine &
                "                 AND (" & Environment.NewLine &
                "                      ((@bEstRattachementBellemex=1) AND (CodeOctave IS NOT NULL))" & Environment.NewLine &
                "                " & vbTab & vbTab & vbTab & vbTab & vbTab & "OR" & Environment.NewLine &
                "                      ((@bEstRattachementBellemex=0) AND (CodeOctave IS NULL))" & Environment.NewLine &
                "                " & vbTab & "  )" & Environment.NewLine &
                "               )" & Environment.NewLine &
                "    " & vbTab & vbTab & "  )" & Environment.NewLine &
                "       )," & Environment.NewLine &
                "    tmp_BellemexActif" & Environment.NewLine &
                "    AS (" & Environment.NewLine &
                "    " & vbTab & "SELECT *" & Environment.NewLine &
                "        FROM tmp_Rattachement" & Environment.NewLine &
                "        WHERE ((@bTestActifBellemex=0)" & Environment.NewLine &
                "        " & vbTab & vbTab & vbTab & "OR" & Environment.NewLine &
                "               ((@bTestActifBellemex=1) AND (Actif=@bEstActifBellemex))" & Environment.NewLine &
                "    " & vbTab & vbTab & "  )" & Environment.NewLine &
                "       )" & Environment.NewLine &
                Environment.NewLine &
                vbTab & "SELECT ch.*" & Environment.NewLine &
                "    FROM tmp_BellemexActif a" & Environment.NewLine &
                "    INNER JOIN belterex.V_CheptelAsTiers_DernierDet ch" & Environment.NewLine &
                "    ON (a.Cheptel = ch.NumeroTiers);" & Environment.NewLine &
                Environment.NewLine &
                "END")
        End Sub
    End Class
End Namespace
