' Moves the database from version 74 to 75. It recreates a procedure that returns the rows of
' stats.V_ANO_CHEP_BELLEMEX having a given one-character status. It then turns every existing
' status 'X' into 'E', both in the anomaly table and in the STANCH reference list. Finally it adds
' 'X' back to that list with a new label. FillSqlCommands queues the procedure statements before
' the data statements.
Imports System.Runtime.CompilerServices
Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0074To0075Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 74, 75)
        End Sub

#End Region

#Region "Methods (private)"

        Protected Overrides Sub FillSqlCommands()

            ' Procédures
            AddProcedures()

            ' Mise à jour des VALRF 'X' existantes
            Maj_References()

        End Sub

#End Region

        Public Sub AddProcedures()
            ' The drop is queued ahead of the CREATE because CREATE PROCEDURE fails in SQL Server
            ' when the procedure already exists.
            EnqueueDropProcedure("stats.sp_getcol_V_ANO_CHEP_BELLEMEX_OnlyStatut", True)
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_V_ANO_CHEP_BELLEMEX_OnlyStatut" & Environment.NewLine _
                & vbTab & "@Statut char(1)" & Environment.NewLine _
                & "AS" & Environment.NewLine _
                & "BEGIN" & Environment.NewLine _
                & Environment.NewLine _
                & "  SELECT *" & Environment.NewLine _
                & "  FROM stats.V_ANO_CHEP_BELLEMEX" & Environment.NewLine _
                & "  WHERE (Statut=@Statut);" & Environment.NewLine _
                & Environment.NewLine _
                & "END")
        End Sub

#Region "Methods"

        Private Sub Maj_References()

            Enqueue("UPDATE stats.ANO_CHEP_BELLEMEX SET Statut='E' WHERE Statut='X';")
            ' Both renames must run before the INSERT below; otherwise the newly added 'X' row
            ' would match this WHERE and become 'E' as well.
            Enqueue("UPDATE ref.REF_DIVERS SET ValRef='E' WHERE ValRef='X' AND CodeRef='STANCH';")
            ' Ordre is left NULL for the new entry.
            Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('STANCH','X','Anomalie ignorée',NULL);")

        End Sub

#End Region

    End Class
End Namespace
