Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Upgrade step from schema 112 to 113. It redefines dbo.sp_SuiviImpayeCL, so the procedure must
''' already exist.
''' </summary>
Friend NotInheritable Class Version0112To0113Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' The base class gets a worker from InterServicesDataWorker.NewInstance, a new
    ''' InterServicesDataChecker and the version pair. No SQL is passed here: the statements for
    ''' this step come from FillSqlCommands.
    ''' </summary>
    Public Sub New()

        ' 112 and 113 must match the class name. The chain continues from the previous updater at
        ' 112.
        MyBase.New(Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance(),
                   New InterServicesDataChecker(),
                   112, 113)

    End Sub

    Protected Overrides Sub FillSqlCommands()

        ' Unpaid invoices are those with a positive balance, a DtMiseEnFact, not cancelled, kept
        ' in MUSE accounting, and whose tiers has a CL_UL row with TDaCes NULL. The emission date
        ' is the title date when one exists, otherwise DtMiseEnFact. An invoice billed before
        ' @DtMaxEmissionFact but titled after it is therefore excluded. The temporary table lives
        ' only for the call.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_SuiviImpayeCL" & System.Environment.NewLine &
                               "       @DtMaxEmissionFact datetime" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "   /* Création d'une table temporaire */" & System.Environment.NewLine &
                               "   CREATE TABLE #tmpSuiviImpayeCL(" & System.Environment.NewLine &
                               "                [IdFacture] int NOT NULL," & System.Environment.NewLine &
                               "                [DtMiseEnFact] datetime NOT NULL," & System.Environment.NewLine &
                               "                [DtTitre] datetime NULL," & System.Environment.NewLine &
                               "                [DtEmission] datetime NULL)" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "   /* Remplissage de la table temporaire */" & System.Environment.NewLine &
                               "   INSERT INTO #tmpSuiviImpayeCL" & System.Environment.NewLine &
                               "   SELECT fa.IdFacture," & System.Environment.NewLine &
                               "          fa.DtMiseEnFact," & System.Environment.NewLine &
                               "          ti.DtTitre," & System.Environment.NewLine &
                               "          fa.DtMiseEnFact AS DtEmission" & System.Environment.NewLine &
                               "   FROM dbo.FAC_FACTURE fa" & System.Environment.NewLine &
                               "   INNER JOIN dbo.REF_ORGANISME org ON fa.CdOrganisme = org.IdOrganisme" & System.Environment.NewLine &
                               "   INNER JOIN dbo.REF_COMPTABILITE cpt ON org.CodeComptabilite = cpt.IdComptabilite" & System.Environment.NewLine &
                               "   INNER JOIN EDE.belterex.CL_UL ul ON fa.NumeroTiers = ul.Cheptel" & System.Environment.NewLine &
                               "   LEFT JOIN dbo.FAC_MUSE_TITRE ti ON fa.CdMuseTitre = ti.IdMuseTitre" & System.Environment.NewLine &
                               "   WHERE ((fa.ResteAPayer>0)" & System.Environment.NewLine &
                               "      AND (fa.DtMiseEnFact IS NOT NULL)" & System.Environment.NewLine &
                               "      AND (ul.TDaCes IS NULL)" & System.Environment.NewLine &
                               "      AND (fa.Annule=0)" & System.Environment.NewLine &
                               "      AND (cpt.CodeLogiciel='MUSE'));" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  /* Mise à jour de DtEmission s'il y a un titre */" & System.Environment.NewLine &
                               "  UPDATE #tmpSuiviImpayeCL" & System.Environment.NewLine &
                               "  SET DtEmission=DtTitre" & System.Environment.NewLine &
                               "  WHERE DtTitre IS NOT NULL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  /* Renvoi des factures où DtEmission<=@DtMaxEmissionFact */" & System.Environment.NewLine &
                               "  SELECT fa.*" & System.Environment.NewLine &
                               "  FROM dbo.FAC_FACTURE fa" & System.Environment.NewLine &
                               "  INNER JOIN #tmpSuiviImpayeCL imp ON fa.IdFacture = imp.IdFacture" & System.Environment.NewLine &
                               "  WHERE (imp.DtEmission<=@DtMaxEmissionFact);" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  /* Suppression de la table temporaire */" & System.Environment.NewLine &
                               "  DROP TABLE #tmpSuiviImpayeCL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

    End Sub

End Class
End Namespace
