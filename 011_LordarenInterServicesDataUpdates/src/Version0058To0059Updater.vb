' Moves the schema from version 58 to 59. It rebuilds the procedure that returns every
' FAC_BORDEREAU row ordered by IdBordereau, then replaces the COSSTY 'COV' reference rows with
' three new ones.
Imports Lordaren.Core
Imports Lordaren.Core.DataBase.Utils
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Updater to mise à jour db to version 0059.
    ''' </summary>
    Friend NotInheritable Class Version0058To0059Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' New updater instance. 
        ''' </summary>
        Public Sub New()
            ' Version pair 58 and 59, continuing on from the 57-to-58 step.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 58, 59)
        End Sub

        ''' <summary>
        ''' Fill Sql Commands with 1) Update schema to 59 version      
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The drop comes first so that the CREATE that follows does not fail when the
            ' procedure already exists.
            EnqueueDropProcedure("dbo.sp_getcol_FAC_BORDEREAU_All", True)
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_All" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine &
                            "     SELECT *" & System.Environment.NewLine &
                            "     FROM dbo.FAC_BORDEREAU" & System.Environment.NewLine &
                            "     ORDER BY IdBordereau ASC;" & System.Environment.NewLine &
                            "END")

            ' Modif des REF_DIVERS COSSTY 'COV%' (Cotisation ATM Volaille)
            Enqueue("DELETE FROM dbo.REF_DIVERS WHERE ((CodeRef='COSSTY') AND (ValRef LIKE 'COV%'));")
            ' The LIKE 'COV%' delete before this line also removes the COV2 row added in version
            ' 58, so each COV code ends up with exactly one row.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COVO','Cotisation ATM Volaille');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COVL','Cotisation ATM Volaille (Label)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COVC','Cotisation ATM Volaille (Chair)');")
        End Sub
    End Class
End Namespace
