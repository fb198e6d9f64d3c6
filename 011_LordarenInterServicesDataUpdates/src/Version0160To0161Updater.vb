' Brings the database from level 160 to 161 by queuing three SQL statements in order: it drops and
' recreates a stored procedure that filters muse.MS_ENL rows, then cuts the time off every
' non-null title date in dbo.FAC_MUSE_TITRE. FillSqlCommands runs nothing itself; it only queues
' statements through the inherited Enqueue methods.
Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0160To0161Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 160, 161)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' The procedure is replaced before the date cleanup, but the two steps touch different
            ' tables, so neither depends on the other's result.
            Maj_MS_ENL()
            Maj_DateTitre()
        End Sub

        Private Sub Maj_MS_ENL()
            ' CREATE PROCEDURE fails in SQL Server when the name is already taken, so the drop is
            ' queued ahead of the create.
            Me.EnqueueDropProcedure("muse.sp_getcol_MS_ENL_DiminutionsRecette", True)

            ' Returns all MS_ENL columns for one combination of the five keys, limited to rows
            ' whose TYLIQU is 'DR'. A key passed as NULL matches no rows, because equality with
            ' NULL is never true.
            Me.EnqueueWithInfo("CREATE PROCEDURE muse.sp_getcol_MS_ENL_DiminutionsRecette" + Environment.NewLine +
                               "       @CdComptabilite varchar(3)," + Environment.NewLine +
                               "       @COETAB varchar(5)," + Environment.NewLine +
                               "       @COCOMP varchar(2)," + Environment.NewLine +
                               "       @EXERCI int," + Environment.NewLine +
                               "       @REMAND int" + Environment.NewLine +
                               "AS" + Environment.NewLine +
                               "BEGIN" + Environment.NewLine +
                               "     SELECT * FROM muse.MS_ENL" + Environment.NewLine +
                               "     WHERE ((CdComptabilite=@CdComptabilite)" + Environment.NewLine +
                               "        AND (COETAB=@COETAB)" + Environment.NewLine +
                               "        AND (COCOMP=@COCOMP)" + Environment.NewLine +
                               "        AND (EXERCI=@EXERCI)" + Environment.NewLine +
                               "        AND (REMAND=@REMAND)" + Environment.NewLine +
                               "        AND (TYLIQU='DR'));" + Environment.NewLine +
                               "END")
        End Sub

        Private Sub Maj_DateTitre()
            ' DATEDIFF counts whole days from day 0 to DtTitre, and DATEADD adds that count back
            ' to day 0, which drops the time: 14:35 on a given day becomes 00:00 of the same day.
            Me.Enqueue("UPDATE dbo.FAC_MUSE_TITRE SET DtTitre=DATEADD(dd, DATEDIFF(dd, 0, DtTitre), 0) WHERE DtTitre IS NOT NULL;")
        End Sub

    End Class

End Namespace
