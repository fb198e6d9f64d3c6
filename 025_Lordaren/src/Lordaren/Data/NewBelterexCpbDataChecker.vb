' Pairs the worker returned by NewBelterexCpbDataWorker.NewInstance with the required version 5
' and hands both to BaseDatabaseChecker.
Imports GallaTor.Data
Imports Lordaren.Core.Data

Namespace Lordaren.Data
    Public NotInheritable Class NewBelterexCpbDataChecker
        Inherits BaseDatabaseChecker(Of NewLordarenDataWorker)

        Private Const VERSION_REQUISE As Integer = 5

        Public Sub New()
            MyBase.New(NewBelterexCpbDataWorker.NewInstance, VERSION_REQUISE)
        End Sub
    End Class
End Namespace
