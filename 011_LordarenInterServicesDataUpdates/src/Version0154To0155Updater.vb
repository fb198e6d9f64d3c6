' Creates the stored procedure sp_SuiviImpaye, which lists unpaid invoices whose effective issue
' date falls on or before a given cutoff. The procedure first gathers candidate invoices into a
' temporary table. It then replaces each invoice's issue date with its title date where one
' exists. Finally it returns the full FAC_FACTURE rows that pass the cutoff.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0154To0155Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 154, 155)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Gestion du suivi des impayés
            MajSuiviImpaye()
        End Sub
#End Region

#Region "MAJ Suivi Impayé"
        Private Sub MajSuiviImpaye()
            ' Candidates need ResteAPayer above 0, a DtMiseEnFact, Annule equal to 0 and an
            ' accounting whose CodeLogiciel is 'MUSE'. The inner joins drop invoices lacking a
            ' matching organisme, accounting or service, while the LEFT JOIN keeps those without a
            ' title. @FiltrerGroupePrestation 0 ignores @GroupePrestation, 1 requires prest.Groupe
            ' to equal it, and NULL matches nothing. Example with day numbers and a cutoff of 30:
            ' an invoice billed on day 10 with no title keeps DtEmission 10 and is returned. With
            ' a title on day 35, DtEmission becomes 35 and the invoice is left out.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_SuiviImpaye" & Environment.NewLine &
                            "       @DtMaxEmissionFact datetime," & Environment.NewLine &
                            "       @FiltrerGroupePrestation bit," & Environment.NewLine &
                            "       @GroupePrestation varchar(4)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "   /* Création d'une table temporaire */" & Environment.NewLine &
                            "   CREATE TABLE #tmpSuiviImpaye(" & Environment.NewLine &
                            "                [IdFacture] int NOT NULL," & Environment.NewLine &
                            "                [DtMiseEnFact] datetime NOT NULL," & Environment.NewLine &
                            "                [DtTitre] datetime NULL," & Environment.NewLine &
                            "                [DtEmission] datetime NULL)" & Environment.NewLine &
                            Environment.NewLine &
                            "   /* Remplissage de la table temporaire */" & Environment.NewLine &
                            "   INSERT INTO #tmpSuiviImpaye" & Environment.NewLine &
                            "   SELECT fa.IdFacture," & Environment.NewLine &
                            "          fa.DtMiseEnFact," & Environment.NewLine &
                            "          ti.DtTitre," & Environment.NewLine &
                            "          fa.DtMiseEnFact AS DtEmission" & Environment.NewLine &
                            "   FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                            "   INNER JOIN dbo.REF_ORGANISME org ON fa.CdOrganisme = org.IdOrganisme" & Environment.NewLine &
                            "   INNER JOIN dbo.REF_COMPTABILITE cpt ON org.CodeComptabilite = cpt.IdComptabilite" & Environment.NewLine &
                            "   INNER JOIN dbo.FAC_PRESTATIONS prest ON fa.CdPrestation = prest.IdPrestation" & Environment.NewLine &
                            "   LEFT JOIN dbo.FAC_MUSE_TITRE ti ON fa.CdMuseTitre = ti.IdMuseTitre" & Environment.NewLine &
                            "   WHERE ((fa.ResteAPayer>0)" & Environment.NewLine &
                            "      AND (fa.DtMiseEnFact IS NOT NULL)" & Environment.NewLine &
                            "      AND (((@FiltrerGroupePrestation=1) AND (prest.Groupe=@GroupePrestation)) OR (@FiltrerGroupePrestation=0))" & Environment.NewLine &
                            "      AND (fa.Annule=0)" & Environment.NewLine &
                            "      AND (cpt.CodeLogiciel='MUSE'));" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Mise à jour de DtEmission s'il y a un titre */" & Environment.NewLine &
                            "  UPDATE #tmpSuiviImpaye" & Environment.NewLine &
                            "  SET DtEmission=DtTitre" & Environment.NewLine &
                            "  WHERE DtTitre IS NOT NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Renvoi des factures où DtEmission<=@DtMaxEmissionFact */" & Environment.NewLine &
                            "  SELECT fa.*" & Environment.NewLine &
                            "  FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                            "  INNER JOIN #tmpSuiviImpaye imp ON fa.IdFacture = imp.IdFacture" & Environment.NewLine &
                            "  WHERE (imp.DtEmission<=@DtMaxEmissionFact);" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Suppression de la table temporaire */" & Environment.NewLine &
                            "  DROP TABLE #tmpSuiviImpaye;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub
#End Region

    End Class
End Namespace
