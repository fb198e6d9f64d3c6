Namespace Lordaren.Belterex.Data.Updates

    Friend NotInheritable Class Version0018To0019Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 18, 19)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            Me.EnqueueDropView("belterex.V_MAX_RECENSEMENT_OC", True)
            ' SCHEMABINDING blocks changes to belterex.ROC that would alter this view while it
            ' exists. MaxAnnee is the latest Annee per Cheptel; NULL years are ignored.
            Me.EnqueueWithInfo("CREATE VIEW belterex.V_MAX_RECENSEMENT_OC" + Environment.NewLine +
                "WITH SCHEMABINDING" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "  SELECT Cheptel," + Environment.NewLine +
                "         Max(Annee) AS MaxAnnee" + Environment.NewLine +
                "  FROM belterex.ROC" + Environment.NewLine +
                "  GROUP BY Cheptel;")

        End Sub

    End Class

End Namespace
