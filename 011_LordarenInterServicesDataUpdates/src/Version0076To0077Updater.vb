' Upgrades the InterServices SQL Server schema from version 76 to 77 by supplying statements to
' the inherited updater. The constructor gives the base class a data worker, a checker and the
' version pair. FillSqlCommands then queues two column changes on the automatic-debit table,
' followed by a new body for the contribution-validation procedure, in that order.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0076To0077Updater
        Inherits BaseSqlServerUpdater


#Region "Public Constructors "

        Public Sub New()
            ' The two numbers are the source and target schema versions that this updater covers.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 76, 77)
        End Sub

#End Region

#Region "Protected Methods"

        ''' <summary>
        ''' Statements are queued in the order of these calls.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Making Iban NOT NULL at 34 characters fails in SQL Server if any existing row holds
            ' a NULL or a longer value.
            Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ALTER COLUMN Iban varchar(34) COLLATE French_CI_AS NOT NULL;")
            ' The same holds for Bic, which is capped at 11 characters.
            Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ALTER COLUMN Bic varchar(11) COLLATE French_CI_AS NOT NULL;")
            ' ALTER PROCEDURE needs the procedure to exist already. The CTE keeps invoices of the
            ' given contribution type that are not cancelled, have a billing date, and have no
            ' billing request or title date. Each must also have either no payment or a validated
            ' payment without a bordereau. DISTINCT is needed because the LEFT JOIN yields one row
            ' per payment. For example, an invoice with one qualifying and one unvalidated payment
            ' gives two joined rows but is listed once. The full invoice rows are then returned,
            ' ordered by NumOrdre.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_CotisationForValidation" & Environment.NewLine &
                "       @CdTypeCotisation int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "     WITH" & Environment.NewLine &
                "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
                "     AS (" & Environment.NewLine &
                "         SELECT DISTINCT c.IdFacture" & Environment.NewLine &
                "         FROM dbo.V_FAC_FACTURE_COTISATION c" & Environment.NewLine &
                "         LEFT JOIN dbo.FAC_PAIEMENT p" & Environment.NewLine &
                "         ON c.IdFacture = p.CdFacture" & Environment.NewLine &
                "         WHERE (" & Environment.NewLine &
                "                (c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.Annule=0)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.DtMiseEnFact Is Not Null)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.CdDemandeFact Is Null)" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.TypeFacture='F')" & Environment.NewLine &
                "                AND" & Environment.NewLine &
                "                (c.DtTitre Is Null)" & Environment.NewLine &
                "                AND (" & Environment.NewLine &
                "                     (p.IdPaiement Is Null)" & Environment.NewLine &
                "                     OR (" & Environment.NewLine &
                "                         (p.IdPaiement Is Not Null)" & Environment.NewLine &
                "                         AND" & Environment.NewLine &
                "                         (p.DtValidation Is Not Null)" & Environment.NewLine &
                "                         AND" & Environment.NewLine &
                "                         (p.CdBordereau Is Null)" & Environment.NewLine &
                "                        )" & Environment.NewLine &
                "                     )" & Environment.NewLine &
                "                )" & Environment.NewLine &
                "        )" & Environment.NewLine & Environment.NewLine &
                "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                "     SELECT f.*" & Environment.NewLine &
                "     FROM dbo.FAC_FACTURE f" & Environment.NewLine &
                "     INNER JOIN tmpListeCot l" & Environment.NewLine &
                "     ON (l.IdFacture = f.IdFacture)" & Environment.NewLine &
                "     ORDER BY f.NumOrdre ASC;" & Environment.NewLine & Environment.NewLine &
                "END")
        End Sub

#End Region

    End Class
End Namespace
