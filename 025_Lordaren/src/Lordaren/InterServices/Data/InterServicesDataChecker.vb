' Checks INTER_SERVICES through the cached InterServicesDataWorker, rebuilt only when the
' context's SQL server changes.
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data

    ''' <summary>
    ''' Checker sur la base INTER_SERVICES
    ''' </summary>
    Public NotInheritable Class InterServicesDataChecker
        Inherits BaseDatabaseChecker(Of InterServicesDataWorker)

        Const VERSION_ATTENDUE As Integer = 186

        Public Sub New()
            ' The worker passed here may be one that other callers already hold.
            MyBase.New(InterServicesDataWorker.NewInstance, VERSION_ATTENDUE)
        End Sub

    End Class

End Namespace
