Imports GallaTor.Data.SqlServer
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

    '''<summary>
    ''' Updater de version de la base InterServiceData :
    '''   Passage de la version 0.18.2 à la version 0.18.3
    '''</summary>
    Friend NotInheritable Class Version0182To0183Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        ''' <summary>
        ''' Takes no arguments and builds its own dependencies: it passes the object returned by
        ''' InterServicesDataWorker.NewInstance and a new InterServicesDataChecker to the base
        ''' class.
        ''' </summary>
        Public Sub New()
            ' The integers 182 and 183 match the versions 0.18.2 and 0.18.3 named in the summary,
            ' written without the dots.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 182, 183)
        End Sub

#End Region

#Region "Private methods"

        Protected Overrides Sub FillSqlCommands()
            ' @CdPrest has no default, so every caller must now pass five arguments or the call
            ' fails. A negative @CdPrest keeps all prestations, and a positive one keeps only
            ' invoices whose CdPrestation equals it. A value of 0 or NULL fits neither branch and
            ' returns no rows. For example, -1 lists everything, 12 lists only prestation 12, and
            ' 0 lists nothing. The unqualified CdPrestation resolves to V_FAC_FACTURE's column,
            ' the only source in that CTE. ExerciceDemFact and CdOrganisme remain LIKE patterns.
            ' ALTER requires the procedure to exist already and keeps the permissions granted on
            ' it.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_TransmisBellemex" & Environment.NewLine &
                            "       @ExerciceDemFact varchar(2)," & Environment.NewLine &
                            "       @CdOrganisme varchar(5)," & Environment.NewLine &
                            "       @TestPaye bit," & Environment.NewLine &
                            "       @EstPaye bit," & Environment.NewLine &
                            "       @CdPrest int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmpListeFactBellemex /* Recherche des factures non annulées transmises à BELLEMEX selon les critères définis */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT f.IdFacture," & Environment.NewLine &
                            "                f.Statut," & Environment.NewLine &
                            "                f.ResteAPayer," & Environment.NewLine &
                            "                f.BellemexCleRDO," & Environment.NewLine &
                            "                f.CdPrestation" & Environment.NewLine &
                            "         FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                (f.BellemexCleRDO IS NOT NULL)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (f.ExerciceDemFact like @ExerciceDemFact)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (f.Annule=0)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (f.CdOrganisme like @CdOrganisme)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (" & Environment.NewLine &
                            "                 (@CdPrest < 0)" & Environment.NewLine &
                            "                 OR" & Environment.NewLine &
                            "                 ((@CdPrest > 0) AND (CdPrestation = @CdPrest))" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpFiltrePaye /* Recherche des factures si filtre sur paiement */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpListeFactBellemex fo" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                (@TestPaye=1)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (" & Environment.NewLine &
                            "                 ((@EstPaye=1) AND ((fo.ResteAPayer=0) OR (fo.Statut='PA')))" & Environment.NewLine &
                            "                 OR" & Environment.NewLine &
                            "                 ((@EstPaye=0) AND (fo.ResteAPayer>0) AND (fo.Statut<>'PA'))" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               (@TestPaye=0)" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                            "     SELECT fa.*" & Environment.NewLine &
                            "     FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                            "     INNER JOIN tmpFiltrePaye pa" & Environment.NewLine &
                            "     ON (pa.IdFacture = fa.IdFacture)" & Environment.NewLine &
                            "     ORDER BY pa.BellemexCleRDO ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

#End Region

    End Class

End Namespace
