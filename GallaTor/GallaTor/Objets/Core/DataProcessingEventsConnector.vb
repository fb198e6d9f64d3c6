Imports GallaTor.Data

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Relie un handler aux évènements d'exécution de requête d'un worker. Les évènements de
    ''' chargement ne sont pas relayés : le worker les remet déjà au handler passé à GetDataTable.
    ''' Les liaisons sont indexées par (worker, handler) pour pouvoir être défaites sans la
    ''' collection qui les a demandées (les workers sont partagés).
    ''' </summary>
    Friend NotInheritable Class DataProcessingEventsConnector

        Private Shared ReadOnly _Links As New Dictionary(Of Tuple(Of DBWorker, EventHandler(Of DataProcessingEventArgs)), DataProcessingEventsConnector)
        Private Shared ReadOnly _Lock As New Object()

        Private ReadOnly _Handler As EventHandler(Of DataProcessingEventArgs)
        Private _Count As Integer

        Private Sub New(ByVal handler As EventHandler(Of DataProcessingEventArgs))
            _Handler = handler
        End Sub

        Private Sub Forward(ByVal sender As Object, ByVal e As DataProcessingEventArgs)
            Select Case e.EventType
                Case DataProcessingEventType.BeginExecQuery, DataProcessingEventType.EndExecQuery, DataProcessingEventType.ExecQueryError
                    _Handler(sender, e)
            End Select
        End Sub

        Public Shared Sub Connect(ByVal worker As DBWorker, ByVal handler As EventHandler(Of DataProcessingEventArgs))
            If worker Is Nothing OrElse handler Is Nothing Then Return
            Dim key As Tuple(Of DBWorker, EventHandler(Of DataProcessingEventArgs)) = Tuple.Create(worker, handler)
            SyncLock _Lock
                Dim link As DataProcessingEventsConnector = Nothing
                If Not _Links.TryGetValue(key, link) Then
                    link = New DataProcessingEventsConnector(handler)
                    _Links.Add(key, link)
                    AddHandler worker.DataProcessingEventOccured, AddressOf link.Forward
                End If
                link._Count += 1
            End SyncLock
        End Sub

        Public Shared Sub Disconnect(ByVal worker As DBWorker, ByVal handler As EventHandler(Of DataProcessingEventArgs))
            If worker Is Nothing OrElse handler Is Nothing Then Return
            Dim key As Tuple(Of DBWorker, EventHandler(Of DataProcessingEventArgs)) = Tuple.Create(worker, handler)
            SyncLock _Lock
                Dim link As DataProcessingEventsConnector = Nothing
                If Not _Links.TryGetValue(key, link) Then Return
                link._Count -= 1
                If link._Count = 0 Then
                    RemoveHandler worker.DataProcessingEventOccured, AddressOf link.Forward
                    _Links.Remove(key)
                End If
            End SyncLock
        End Sub

    End Class

End Namespace
