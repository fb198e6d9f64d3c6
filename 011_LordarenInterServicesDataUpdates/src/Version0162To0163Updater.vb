' Redefines the invoice display view dbo.V_FAC_VISU_FACTURE at the 162-to-163 step so that each
' invoice row also carries its title number, its title date and the id of its linked opportunity.
' FillSqlCommands queues a single ALTER VIEW. Because it uses ALTER rather than CREATE, the view
' must already exist, and it keeps the permissions already granted on it.
Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0162To0163Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Gives the base class the data worker, a new checker, and the pair 162 and 163, the same
        ''' numbers that appear in the class name.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 162, 163)
        End Sub

        ''' <summary>
        ''' WITH SCHEMABINDING needs the two-part object names and the explicit column list used
        ''' here. While the view exists, it also blocks changes to the columns it references in
        ''' FAC_FACTURE, FAC_MUSE_TITRE and OPPORTUNITY. A later update must therefore alter the
        ''' view before dropping or altering any of those columns.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Both joins are LEFT joins, so an invoice with no title or no matching opportunity
            ' still appears, with NULL in NumTitre, DtTitre and the aliased opportunity id. An
            ' invoice appears once for each opportunity that shares its key. After the 160-to-161
            ' update, DtTitre holds values at midnight.
            Me.EnqueueWithInfo("ALTER VIEW dbo.V_FAC_VISU_FACTURE" + Environment.NewLine +
                               "WITH SCHEMABINDING" + Environment.NewLine +
                               "AS" + Environment.NewLine +
                               "  SELECT fa.IdFacture," + Environment.NewLine +
                               "         fa.DtCreation," + Environment.NewLine +
                               "         fa.DtValeur," + Environment.NewLine +
                               "  	     fa.CdCommande," + Environment.NewLine +
                               "         fa.CdComplCotisation," + Environment.NewLine +
                               "  		 fa.TypeTiers," + Environment.NewLine +
                               "         fa.NumeroTiers," + Environment.NewLine +
                               "         fa.NumDetenteur," + Environment.NewLine +
                               "  		 fa.CdOrganisme," + Environment.NewLine +
                               "         fa.TypeFacture," + Environment.NewLine +
                               "         fa.NumOrdre," + Environment.NewLine +
                               "         fa.Annee," + Environment.NewLine +
                               "         fa.CdPrestation," + Environment.NewLine +
                               "         fa.Statut," + Environment.NewLine +
                               "         fa.TotalTTC," + Environment.NewLine +
                               "         fa.TotalPaye," + Environment.NewLine +
                               "         fa.ResteAPayer," + Environment.NewLine +
                               "         fa.DtMiseEnFact," + Environment.NewLine +
                               "         fa.CdDemandeFact," + Environment.NewLine +
                               "         fa.DtLimitePaiement," + Environment.NewLine +
                               "         fa.Annule," + Environment.NewLine +
                               "         fa.MoisCL," + Environment.NewLine +
                               "         ti.NumTitre," + Environment.NewLine +
                               "         ti.DtTitre," + Environment.NewLine +
                               "         cde.OppId AS BellemexCommandeId" + Environment.NewLine +
                               "  FROM dbo.FAC_FACTURE fa" + Environment.NewLine +
                               "  LEFT JOIN dbo.FAC_MUSE_TITRE ti ON fa.CdMuseTitre=ti.IdMuseTitre" + Environment.NewLine +
                               "  LEFT JOIN octave.OPPORTUNITY cde ON fa.BellemexCleRdo=cde.OppCleRdo")
        End Sub

    End Class

End Namespace
