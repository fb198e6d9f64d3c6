' Pairs a fresh InterServicesNew worker, DEV or TEST by site, with the schema version the base
' checker expects.
Imports Lordaren.Core.Data

Namespace Lordaren.Data

    ''' <summary>
    ''' Checker sur la base INTER_SERVICES
    ''' </summary>
    Public NotInheritable Class NewInterServicesDataChecker
        Inherits GallaTor.Data.BaseDatabaseChecker(Of NewLordarenDataWorker)
        ''' <summary>
        ''' Separate from InterServicesDataChecker's 186, which checks through another worker.
        ''' </summary>
        Const VERSION_ATTENDUE As Integer = 11

        Public Sub New()
            MyBase.New(NewInterServicesDataWorker.NewInstance, VERSION_ATTENDUE)
        End Sub
    End Class

End Namespace
