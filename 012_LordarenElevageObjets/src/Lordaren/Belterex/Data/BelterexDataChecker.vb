' Checks the Belterex database, through the shared Belterex worker, against the expected version
' held in the project resources.
Imports Lordaren.Elevage.Objets
Imports GallaTor.Data

Namespace Global.Lordaren.Belterex.Data
    ''' <summary>
    ''' Check database version
    ''' </summary>
    Public NotInheritable Class BelterexDataChecker : Inherits BaseDatabaseChecker(Of BelterexDataWorker)

        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance(), My.Resources.BelterexDatabaseVersion)
        End Sub

    End Class

End Namespace
