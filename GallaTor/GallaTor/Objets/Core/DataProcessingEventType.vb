Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Nature d'un évènement de traitement de données (exécution de requête, chargement).
    ''' </summary>
    Public Enum DataProcessingEventType As Integer
        BeginExecQuery = 0
        EndExecQuery = 1
        ExecQueryError = 2
        BeginLoadData = 3
        DataLoading = 4
        LoadingData = 4
        EndLoadData = 5
        EclaExecQueryBegin = 6
        EclaExecQueryEnd = 7
        EclaExecQueryError = 8
        EclaLoadDataBegin = 9
        EclaLoadData = 10
        EclaLoadDataEnd = 11
    End Enum

End Namespace
