' Pairs the worker returned by NewBelterexIpgDataWorker.NewInstance with the required version 20
' and hands both to BaseDatabaseChecker.
Imports GallaTor.Data
Imports Lordaren.Core.Data

Namespace Lordaren.Data
    Public NotInheritable Class NewBelterexIpgDataChecker
        Inherits BaseDatabaseChecker(Of NewLordarenDataWorker)

        Private Const VERSION_REQUISE As Integer = 20

        Public Sub New()
            MyBase.New(NewBelterexIpgDataWorker.NewInstance, VERSION_REQUISE)
        End Sub

    End Class
End Namespace
