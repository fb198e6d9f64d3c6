' Pairs a fresh EDE worker, DEV or TEST connection by site, with the schema version the base
' checker expects.
Imports Lordaren.Core.Data

Namespace Lordaren.Data

    ''' <summary>
    ''' Checker sur la base EDE
    ''' </summary>
    Public NotInheritable Class NewEdeDataChecker
        Inherits GallaTor.Data.BaseDatabaseChecker(Of NewLordarenDataWorker)
        Const VERSION_ATTENDUE As Integer = 41

        Public Sub New()
            ' Each checker builds its own worker here.
            MyBase.New(NewEdeDataWorker.NewInstance, VERSION_ATTENDUE)
        End Sub
    End Class

End Namespace
