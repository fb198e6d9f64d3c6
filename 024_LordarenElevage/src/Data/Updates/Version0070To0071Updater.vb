' Rebuilds the clustered primary key of stats.N98_TRANCHES_ACTIVES on (Departement, DebutTranche),
' reusing the old constraint name.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0070To0071Updater
        Inherits BaseSqlServerUpdater

#Region "Constructors"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 70, 71)
        End Sub

#End Region

#Region "BaseSqlServerUpdater implementation"

        ''' <summary>
        ''' Modification de la clef primaire de la table stats.N98_TRANCHES_ACTIVES.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            EnqueueDropPrimaryKey("stats.N98_TRANCHES_ACTIVES", "N98_TRANCHES_ACTIVES_pk", True)
            ' The drop is queued first because a table holds only one primary key and this ADD
            ' reuses its name. The ADD fails if any two rows share a Departement and DebutTranche,
            ' or if either column allows NULL.
            EnqueueWithInfo("ALTER TABLE stats.N98_TRANCHES_ACTIVES" & Environment.NewLine &
                "ADD CONSTRAINT N98_TRANCHES_ACTIVES_pk" & Environment.NewLine &
                "PRIMARY KEY CLUSTERED (Departement, DebutTranche)" & Environment.NewLine &
                "WITH (" & Environment.NewLine &
                "  PAD_INDEX = OFF," & Environment.NewLine &
                "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
                "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                "  ALLOW_PAGE_LOCKS = ON)")
        End Sub

#End Region

    End Class

End Namespace
