' Pairs a fresh ELEVAGE worker, DEV or TEST connection by site, with the schema version the base
' checker expects.
Imports Lordaren.Core.Data

Namespace Lordaren.Data

    ''' <summary>
    ''' Checker sur la base ELEVAGE
    ''' </summary>
    Public NotInheritable Class NewElevageDataChecker
        Inherits GallaTor.Data.BaseDatabaseChecker(Of NewLordarenDataWorker)
        Const VERSION_ATTENDUE As Integer = 24

        Public Sub New()
            ' The site is read once, when this checker is constructed.
            MyBase.New(NewElevageDataWorker.NewInstance, VERSION_ATTENDUE)
        End Sub
    End Class

End Namespace
