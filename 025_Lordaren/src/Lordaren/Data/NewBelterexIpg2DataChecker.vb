' Pairs the worker returned by NewBelterexIpg2DataWorker.NewInstance with the required version 8
' and hands both to BaseDatabaseChecker.
Imports GallaTor.Data
Imports Lordaren.Core.Data

Namespace Lordaren.Data
    Public NotInheritable Class NewBelterexIpg2DataChecker
        Inherits BaseDatabaseChecker(Of NewLordarenDataWorker)

        Private Const VERSION_REQUISE As Integer = 8

        Public Sub New()
            MyBase.New(NewBelterexIpg2DataWorker.NewInstance, VERSION_REQUISE)
        End Sub
    End Class
End Namespace
