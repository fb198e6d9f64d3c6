Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Upgrades the schema from version 2 to 3. It redefines sp_cherche_facture_a_relancer, which
    ''' the 1-to-2 step created. ALTER fails if that procedure does not exist.
    ''' </summary>
    Friend NotInheritable Class Version0002To0003Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        ''' <summary>
        ''' Takes no arguments: the base class is given a worker from
        ''' InterServicesDataWorker.NewInstance() and a new InterServicesDataChecker along with the
        ''' version pair, so callers construct the updater with nothing to supply. The SQL to run is
        ''' not built here but in the FillSqlCommands override.
        ''' </summary>
        Public Sub New()
            ' The version pair passed to the base class is 2, 3.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 2, 3)
        End Sub
#End Region ' Constructeurs

#Region "FillSqlCommands"
        Protected Overrides Sub FillSqlCommands()
            ' The body matches the one created by Version0001To0002Updater except for DISTINCT in
            ' the final SELECT. A history row reached through several rows of tmp_FiltreCategorie
            ' now comes back once, and duplicates are removed before TOP counts. So up to
            ' @MaxTiers distinct rows are returned. With DISTINCT, ORDER BY may only use selected
            ' columns. The unqualified CpTiers and NumTiers can only come from FAC_EDI_HISTO,
            ' whose columns are all selected, because tmp_FiltreCategorie carries just IdEditHisto
            ' and CategorieCheptelBovin.
            EnqueueWithInfo(
            "ALTER PROCEDURE dbo.sp_cherche_facture_a_relancer" & Environment.NewLine &
            "       @idEdit int, -- IDEdition" & Environment.NewLine &
            "       @CdAnnee char(2), -- Code de l'année" & Environment.NewLine &
            "       @DtLimite Datetime, -- Date en-dessous de laquelle le rappel est généré" & Environment.NewLine &
            "       @AdhCPL bit," & Environment.NewLine &
            "       @AdhCPV bit," & Environment.NewLine &
            "       @AdhHCP bit," & Environment.NewLine &
            "       @AdhCPLV bit," & Environment.NewLine &
            "       @MaxTiers int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine &
            Environment.NewLine &
            "     WITH" & Environment.NewLine &
            "     tmp_DernEdition /* Table avec les dernières editions factures pour l'année */" & Environment.NewLine &
            "     AS (" & Environment.NewLine &
            "         SELECT dbo.V_FAC_EDI_HISTO.ExtLinkID," & Environment.NewLine &
            "                dbo.V_FAC_EDI_HISTO.Rang," & Environment.NewLine &
            "                dbo.V_FAC_EDI_HISTO.DtHeEdition," & Environment.NewLine &
            "                dbo.V_FAC_EDI_HISTO.IDEditHisto," & Environment.NewLine &
            "                dbo.TIERS.CategorieCheptelBovin" & Environment.NewLine &
            "         FROM (" & Environment.NewLine &
            "               SELECT dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto," & Environment.NewLine &
            "                      Max(dbo.FAC_EDI_HISTO_SUIVI.Rang) AS MaxDeRang" & Environment.NewLine &
            "               FROM dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
            "               GROUP BY dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto" & Environment.NewLine &
            "              ) AS MaxSuivi" & Environment.NewLine &
            "         INNER JOIN dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
            "         ON (MaxSuivi.MaxDeRang = dbo.V_FAC_EDI_HISTO.Rang)" & Environment.NewLine &
            "            AND" & Environment.NewLine &
            "            (MaxSuivi.CdEditHisto = dbo.V_FAC_EDI_HISTO.IdEditHisto)" & Environment.NewLine &
            "         INNER JOIN dbo.TIERS" & Environment.NewLine &
            "         ON ((dbo.V_FAC_EDI_HISTO.TypeTiers = dbo.TIERS.TypeTiers) AND (dbo.V_FAC_EDI_HISTO.CpTiers = dbo.TIERS.PaysTiers) AND (dbo.V_FAC_EDI_HISTO.NumTiers = dbo.TIERS.NumTiers))" & Environment.NewLine &
            "         WHERE ((dbo.V_FAC_EDI_HISTO.CdEdition=@idEdit)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_EDI_HISTO.CdAnnee=@CdAnnee)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_EDI_HISTO.TypeEdition=1)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_EDI_HISTO.ExtLinkType=1))" & Environment.NewLine &
            "        )," & Environment.NewLine &
            "     tmp_Impaye" & Environment.NewLine &
            "     AS (" & Environment.NewLine &
            "         SELECT tmp_DernEdition.IdEditHisto," & Environment.NewLine &
            "                tmp_DernEdition.CategorieCheptelBovin" & Environment.NewLine &
            "         FROM tmp_DernEdition" & Environment.NewLine &
            "              INNER JOIN dbo.V_FAC_FACTURE" & Environment.NewLine &
            "              ON tmp_DernEdition.ExtLinkID=dbo.V_FAC_FACTURE.IdFacture" & Environment.NewLine &
            "         WHERE ((tmp_DernEdition.DtHeEdition<@DtLimite)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_FACTURE.NbPaiements=0)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_FACTURE.DtTitre Is Null)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_FACTURE.DtMiseEnFact Is Not Null)" & Environment.NewLine &
            "               AND" & Environment.NewLine &
            "               (dbo.V_FAC_FACTURE.Annule=0))" & Environment.NewLine &
            "        )," & Environment.NewLine &
            "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
            "     AS (" & Environment.NewLine &
            "         SELECT *" & Environment.NewLine &
            "         FROM tmp_Impaye" & Environment.NewLine &
            "         WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
            "               OR" & Environment.NewLine &
            "               ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
            "               OR" & Environment.NewLine &
            "               (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
            "               OR" & Environment.NewLine &
            "               ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
            "        )" & Environment.NewLine &
            Environment.NewLine &
            "     /* Renvoi des données */" & Environment.NewLine &
            "     SELECT DISTINCT TOP (@MaxTiers)" & Environment.NewLine &
            "            dbo.FAC_EDI_HISTO.*" & Environment.NewLine &
            "     FROM tmp_FiltreCategorie" & Environment.NewLine &
            "          INNER JOIN dbo.FAC_EDI_HISTO ON dbo.FAC_EDI_HISTO.IdEditHisto = tmp_FiltreCategorie.IdEditHisto" & Environment.NewLine &
            "     ORDER BY CpTiers, NumTiers;" & Environment.NewLine &
            Environment.NewLine &
            "END"
            )
        End Sub
#End Region ' FillSqlCommands

    End Class ' Version0002To0003Updater
End Namespace
