' Upgrades the Inter Services database from version 169 to 170. It closes the validity of three
' organismes, clears the accounting code and service name of UNICO, and then removes every billing
' row belonging to ENV67 and ECO67 before removing those two organismes. The deletes run from
' child tables to parent tables, and the imported extensions supply ToFormatInvariant.
Imports GallaTor.Extensions

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Mise à jour de la base de données Inter Services version 0169 à 0170.
''' </summary>
Friend NotInheritable Class Version0169To0170Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
        ' Binds this updater to the 169 to 170 step.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 169, 170)
        ' This step also needs the neighbouring EdeSchemaPasBelterex database at version 76.
        Me.AddNeighborDbRequirement(Global.Lordaren.Core.Data.LordarenDatabases.EdeSchemaPasBelterex, New GallaTor.Data.DBVersion(76))
    End Sub

    Protected Overrides Sub FillSqlCommands()
        ' FormatSqlDate turns the given year, month, day and time parts into the text placed
        ' between the quotes, and ToFormatInvariant substitutes it for {0}.
        Me.Enqueue("UPDATE dbo.REF_ORGANISME SET DtFinValidite='{0}' WHERE IdOrganisme='EDE67';".ToFormatInvariant(Me.FormatSqlDate(2013, 6, 30, 0, 0, 0)))
        Me.Enqueue("UPDATE dbo.REF_ORGANISME SET DtFinValidite='{0}' WHERE IdOrganisme='GDS67';".ToFormatInvariant(Me.FormatSqlDate(2014, 9, 30, 0, 0, 0)))
        Me.Enqueue("UPDATE dbo.REF_ORGANISME SET DtFinValidite='{0}' WHERE IdOrganisme='CRAEL';".ToFormatInvariant(Me.FormatSqlDate(2013, 6, 30, 0, 0, 0)))
        ' UNICO stays in the table, but with a NULL accounting code it no longer matches any
        ' equality test on CodeComptabilite.
        Me.Enqueue("UPDATE dbo.REF_ORGANISME SET CodeComptabilite=NULL, NomService=NULL WHERE IdOrganisme='UNICO';")
        ' Article, order article and payment rows are found by joining to their parent's
        ' CdOrganisme, so they must be removed while the parent invoices and orders still exist.
        Me.Enqueue("DELETE art FROM dbo.FAC_ARTICLE art INNER JOIN dbo.FAC_FACTURE fac ON art.CdFacture = fac.IdFacture WHERE fac.CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE art FROM dbo.FAC_CDE_ARTICLE art INNER JOIN dbo.FAC_CDE_COMMANDE cde ON art.CdCommande = cde.IdCommande WHERE cde.CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE pa FROM dbo.FAC_PAIEMENT pa INNER JOIN dbo.FAC_FACTURE fac ON pa.CdFacture = fac.IdFacture WHERE fac.CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE FROM dbo.FAC_FACTURE WHERE CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE FROM dbo.FAC_CDE_COMMANDE WHERE CdOrganisme IN ('ENV67', 'ECO67');")
        ' Removes every title that no invoice references, across all organismes. It must run after
        ' the invoice delete so that titles left without an invoice are caught.
        Me.Enqueue("DELETE tit FROM dbo.FAC_MUSE_TITRE tit LEFT JOIN dbo.FAC_FACTURE fac ON tit.IdMuseTitre = fac.CdMuseTitre WHERE fac.IdFacture IS NULL;")
        Me.Enqueue("DELETE FROM dbo.FAC_DEMANDE_FACTURATION WHERE CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE FROM dbo.FAC_TARIF_ARTICLE WHERE CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE FROM dbo.FAC_REFERENCE_ARTICLES WHERE CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE FROM dbo.FAC_CATEGORIE_ARTICLE WHERE CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE FROM dbo.FAC_PRESTATIONS WHERE CdOrganisme IN ('ENV67', 'ECO67');")
        Me.Enqueue("DELETE FROM dbo.FAC_CATEGORIE_PRESTATIONS WHERE CdOrganisme IN ('ENV67', 'ECO67');")
        ' Runs last, after every row tied to these organismes through CdOrganisme has been
        ' removed.
        Me.Enqueue("DELETE FROM dbo.REF_ORGANISME WHERE IdOrganisme IN ('ENV67', 'ECO67');")
    End Sub

End Class
End Namespace
