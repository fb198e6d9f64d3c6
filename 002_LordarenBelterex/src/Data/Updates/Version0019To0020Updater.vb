' Moves the schema from version 19 to 20 by queuing one statement that creates a stored procedure;
' the procedure is only defined here, not run. When called, it first clears ede.OC_INFO rows whose
' NumIndicatif starts with '48', then inserts 'GT' rows built from belterex.IND.
Namespace Lordaren.Belterex.Data.Updates

    Friend NotInheritable Class Version0019To0020Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 19, 20)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' GROUP BY keeps each (CpIndic, Indic) pair to a single inserted row. For example,
            ' three IND rows with Cheptel starting '68' and the same pair give one OC_INFO row.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_VS_IND" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "-- ############# Mise à jour de tous les indicatifs 68 en GT #############" + Environment.NewLine +
                Environment.NewLine +
                "     DELETE FROM ede.OC_INFO" + Environment.NewLine +
                "     WHERE NumIndicatif like '48%'; -- Série du Haut-Rhin" + Environment.NewLine +
                Environment.NewLine +
                "     INSERT INTO ede.OC_INFO (CpIndicatif, NumIndicatif, BcDefType)" + Environment.NewLine +
                "     SELECT im.CpIndic, im.Indic, 'GT'" + Environment.NewLine +
                "     FROM belterex.IND im" + Environment.NewLine +
                "     WHERE im.Cheptel like '68%'" + Environment.NewLine +
                "     GROUP BY im.CpIndic, im.Indic;" + Environment.NewLine + Environment.NewLine +
                "END")

        End Sub

    End Class

End Namespace
