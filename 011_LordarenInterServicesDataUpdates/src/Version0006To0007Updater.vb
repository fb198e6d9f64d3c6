' Brings the schema from version 6 to version 7 with one enqueued change, a foreign key between
' the edition history and edition type tables.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.InterServices.Core
Imports System.Data.SqlClient

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0006To0007Updater
  Inherits BaseSqlServerUpdater

  Public Sub New()
    MyBase.New(InterServicesDataWorker.NewInstance(),
               New InterServicesDataChecker(),
               6,
               7)
  End Sub

  Protected Overrides Sub FillSqlCommands()
    ' Links FAC_EDI_HISTO.CdEdition to FAC_EDI_TYPEEDITION.IdEdition with NO ACTION on both
    ' actions. Changing or deleting a referenced IdEdition then fails while any history row still
    ' points to it.
    Me.EnqueueCreateForeignKey("dbo.FAC_EDI_HISTO",
                               "FAC_EDI_HISTO_fk2",
                               "CdEdition",
                               "dbo.FAC_EDI_TYPEEDITION",
                               "IdEdition",
                               "NO ACTION",
                               "NO ACTION")
  End Sub

End Class
End Namespace
