Imports Lordaren.Core.Data

Namespace Lordaren.Data

    ''' <summary>
    ''' Checker sur la base BELTEREX_PERF
    ''' </summary>
    Public NotInheritable Class NewBelterexPerfDataChecker
        Inherits GallaTor.Data.BaseDatabaseChecker(Of NewLordarenDataWorker)
        ''' <summary>
        ''' Schema version the base checker expects for BELTEREX_PERF. It is independent of the other
        ''' checkers' values.
        ''' </summary>
        Const VERSION_ATTENDUE As Integer = 11

        Public Sub New()
            MyBase.New(NewBelterexPerfDataWorker.NewInstance, VERSION_ATTENDUE)
        End Sub
    End Class

End Namespace
