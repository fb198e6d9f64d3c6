' Adds read procedures that list the slips and invoices attached to an account slip, and an
' existence count for the slip/version/type triple of the detail table. It also narrows the detail
' listing procedure to a single version. FillSqlCommands queues these four statements in order,
' between versions 41 and 42.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0041To0042Updater
    Inherits BaseSqlServerUpdater
    Public Sub New()
        ' Same worker and checker setup as the other steps, for the version pair 41 to 42.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 41, 42)
    End Sub

    Protected Overrides Sub FillSqlCommands()
        ' Lists the FAC_BORDEREAU rows attached to one account slip through CdBordereauATM,
        ' ordered by accounting year and then sequence number.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_BordereauATM" & System.Environment.NewLine & _
                           "       @CdBordereauATM int" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     SELECT *" & System.Environment.NewLine & _
                           "     FROM dbo.FAC_BORDEREAU" & System.Environment.NewLine & _
                           "     WHERE (CdBordereauATM=@CdBordereauATM) ORDER BY AnneeCompta ASC, NumOrdre ASC" & System.Environment.NewLine & _
                           "END")

        ' Lists the FAC_FACTURE rows attached to one account slip, ordered by AnneeTitre and then
        ' NumTitre.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_BordereauATM" & System.Environment.NewLine & _
                           "       @CdBordereauATM int" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     SELECT *" & System.Environment.NewLine & _
                           "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine & _
                           "     WHERE (CdBordereauATM=@CdBordereauATM) ORDER BY AnneeTitre ASC, NumTitre ASC" & System.Environment.NewLine & _
                           "END")


        ' Counts rows matching the triple covered by the detail table's unique index, so the
        ' result is 0 or 1. A caller can test it before an I-mode insert and avoid the
        ' unique-index error.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_BORDERAEU_ATM_DETAIL" & System.Environment.NewLine & _
                           "       @CdBordereauATM int," & System.Environment.NewLine & _
                           "       @Version tinyint," & System.Environment.NewLine & _
                           "       @TypeValeur varchar(20)" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     SELECT COUNT(*)" & System.Environment.NewLine & _
                           "     FROM dbo.FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "     WHERE ((CdBordereauATM=@CdBordereauATM) AND (Version=@Version) AND (TypeValeur=@TypeValeur))" & System.Environment.NewLine & _
                           "END")

        ' Replaces the one-parameter version of this procedure from the previous step. Callers
        ' must now pass @Version as well, and a call with only @CdBordereauATM fails. Because slip
        ' and version are both fixed, each TypeValeur appears at most once, so the ordering is
        ' unambiguous.
        Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "       @CdBordereauATM int," & System.Environment.NewLine & _
                           "       @Version tinyint" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           "     SELECT *" & System.Environment.NewLine & _
                           "     FROM dbo.FAC_BORDEREAU_ATM_DETAIL" & System.Environment.NewLine & _
                           "     WHERE ((CdBordereauATM=@CdBordereauATM) AND (Version=@Version)) ORDER BY TypeValeur ASC" & System.Environment.NewLine & _
                           "END")
    End Sub
End Class
End Namespace
