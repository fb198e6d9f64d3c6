Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0028To0029Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance,
                       New InterServicesDataChecker, 28, 29)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' The procedure is dropped first because CREATE PROCEDURE fails when a procedure of
            ' that name already exists.
            EnqueueDropProcedure("dbo.sp_getcol_FAC_FACTURE_Bordereau", True)

            ' Invoices are selected when FAC_PAIEMENT holds a payment for them in the bordereau,
            ' so an invoice with two payments in one bordereau is returned once.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_Bordereau" & Environment.NewLine &
"       @CdBordereau int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT f.*" & Environment.NewLine &
"     FROM dbo.FAC_FACTURE f" & Environment.NewLine &
"     WHERE EXISTS (SELECT 1 FROM dbo.FAC_PAIEMENT p" & Environment.NewLine &
"     WHERE p.CdFacture = f.IdFacture" & Environment.NewLine &
"     AND p.CdBordereau=@CdBordereau)" & Environment.NewLine &
"     ORDER BY f.NumOrdre ASC" & Environment.NewLine &
"END")
        End Sub
    End Class
End Namespace
