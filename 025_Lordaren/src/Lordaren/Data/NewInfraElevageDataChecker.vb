' Pairs a fresh INFRA_ELEV worker, DEV at the Home site and TEST elsewhere, with the expected
' schema version.
Imports Lordaren.Core.Data

Namespace Lordaren.Data

    ''' <summary>
    ''' Checker sur la base INFRA_ELEV
    ''' </summary>
    Public NotInheritable Class NewInfraElevageDataChecker
        Inherits GallaTor.Data.BaseDatabaseChecker(Of NewLordarenDataWorker)
        Const VERSION_ATTENDUE As Integer = 13

        Public Sub New()
            ' The worker is created at construction, so the site is read then.
            MyBase.New(NewInfraElevageDataWorker.NewInstance, VERSION_ATTENDUE)
        End Sub
    End Class

End Namespace
