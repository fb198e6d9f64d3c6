' Rebuilds two schema-bound views over dbo.V_TIERS_DernierePeriode for the step numbered 19 to 20.
' For each view, EnqueueDropView is queued first and CREATE VIEW second, in that order, because
' CREATE VIEW fails when the name already exists. Both views expose the same column list. They
' differ in their filter, their sort, and the aliases given to PaysTiers and NumTiers.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0019To0020Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            ' The constructor passes 19 and 20, the pair the class name carries. Everything else
            ' about running the step is inherited from BaseSqlServerUpdater.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 19, 20)
        End Sub
#End Region

#Region "Traitement"
        ''' <summary>
        ''' Each CREATE VIEW is passed as its own string, since SQL Server requires it to be the
        ''' only statement in its batch. WITH SCHEMABINDING ties both views to
        ''' dbo.V_TIERS_DernierePeriode. That view cannot be dropped, or altered in a way that
        ''' affects these views, until these views are dropped first.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            '***********************************************************
            ' Mise à jour de V_TIERS_Cheptel_DernierDetenteur
            '***********************************************************
            EnqueueDropView("dbo.V_TIERS_Cheptel_DernierDetenteur", True)
            ' Keeps only TypeTiers 1 and exposes PaysTiers and NumTiers as PaysCheptel and
            ' NumCheptel. A view may contain ORDER BY only together with TOP, hence TOP(100000).
            ' Beyond 100000 rows, the rows with the highest NumTiers are left out. A query over
            ' the view still needs its own ORDER BY to rely on the row order.
            EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_Cheptel_DernierDetenteur" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT TOP(100000)" & Environment.NewLine &
                            "         t.TypeTiers," & Environment.NewLine &
                            "         t.PaysTiers AS PaysCheptel," & Environment.NewLine &
                            "         t.NumTiers AS NumCheptel," & Environment.NewLine &
                            "         t.DtDebutActivite," & Environment.NewLine &
                            "         t.DtFinActivite," & Environment.NewLine &
                            "         t.Civilite," & Environment.NewLine &
                            "         t.Nom," & Environment.NewLine &
                            "         t.Adresse," & Environment.NewLine &
                            "         t.Adresse2," & Environment.NewLine &
                            "         t.CPostal," & Environment.NewLine &
                            "         t.Commune," & Environment.NewLine &
                            "         t.Tel1," & Environment.NewLine &
                            "         t.Tel2," & Environment.NewLine &
                            "         t.Fax," & Environment.NewLine &
                            "         t.Detenteur," & Environment.NewLine &
                            "         t.CdBdChab67," & Environment.NewLine &
                            "         t.NumCompta," & Environment.NewLine &
                            "         t.NumSiren," & Environment.NewLine &
                            "         t.CategorieCheptelBovin" & Environment.NewLine &
                            "  FROM dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
                            "  WHERE t.TypeTiers=1" & Environment.NewLine &
                            "  ORDER BY NumTiers ASC")

            '***********************************************************
            ' Mise à jour de V_TIERS_CA67_DernierePeriode
            '***********************************************************
            EnqueueDropView("dbo.V_TIERS_CA67_DernierePeriode", True)
            ' Keeps rows of any TypeTiers whose CdBdChab67 is set, so a tiers can appear both here
            ' and in the view above. PaysTiers is exposed as CodeTiers, and NumTiers keeps its own
            ' name. The same 100000-row cap applies, taken in TypeTiers then NumTiers order.
            EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_CA67_DernierePeriode" & Environment.NewLine &
                            "WITH SCHEMABINDING AS" & Environment.NewLine &
                            "  SELECT TOP(100000)" & Environment.NewLine &
                            "         t.TypeTiers," & Environment.NewLine &
                            "         t.PaysTiers AS CodeTiers," & Environment.NewLine &
                            "         t.NumTiers," & Environment.NewLine &
                            "         t.DtDebutActivite," & Environment.NewLine &
                            "         t.DtFinActivite," & Environment.NewLine &
                            "         t.Civilite," & Environment.NewLine &
                            "         t.Nom," & Environment.NewLine &
                            "         t.Adresse," & Environment.NewLine &
                            "         t.Adresse2," & Environment.NewLine &
                            "         t.CPostal," & Environment.NewLine &
                            "         t.Commune," & Environment.NewLine &
                            "         t.Tel1," & Environment.NewLine &
                            "         t.Tel2," & Environment.NewLine &
                            "         t.Fax," & Environment.NewLine &
                            "         t.Detenteur," & Environment.NewLine &
                            "         t.CdBdChab67," & Environment.NewLine &
                            "         t.NumCompta," & Environment.NewLine &
                            "         t.NumSiren," & Environment.NewLine &
                            "         t.CategorieCheptelBovin" & Environment.NewLine &
                            "  FROM dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
                            "  WHERE t.CdBdChab67 IS NOT NULL" & Environment.NewLine &
                            "  ORDER BY TypeTiers ASC, NumTiers ASC")
        End Sub
#End Region

    End Class
End Namespace
