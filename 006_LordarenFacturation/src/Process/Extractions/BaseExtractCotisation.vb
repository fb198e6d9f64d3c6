' Provides an abstract base for extraction processes that relays database query and data-loading
' notifications to its own subscribers, while tracking whether a query or a load is in progress. A
' derived class attaches to a data source with ConnectDataEvents, and the private handlers forward
' each notification to the matching protected On method. Every On method first updates the busy
' flag, then raises the specific event, then raises DataProcessingEventOccured wrapping the same
' arguments, so listeners can subscribe either per event or to the single aggregated one.
' HandleBaseFormEvents runs the reverse path, unpacking an aggregated event into the specific On
' method.
Imports System.ComponentModel
Imports GallaTor.Data
Imports GallaTor.UI.Core

Namespace Process.Extractions
    Public MustInherit Class BaseExtractCotisation
        Inherits UIComplientObject
        Implements IDisposable, IDataProcesssingEvents

        Public Event DataProcessingEventOccured As EventHandler(Of DataProcessingEventArgs) Implements IDataProcesssingEvents.DataProcessingEventOccured
        Public Event BeginExecQuery As EventHandler(Of BeginExecQueryEventArgs) Implements IDataQueryExecEvents.BeginExecQuery
        Public Event EndExecQuery As EventHandler(Of EndExecQueryEventArgs) Implements IDataQueryExecEvents.EndExecQuery
        Public Event ExecQueryError As EventHandler(Of ExecQueryErrorEventArgs) Implements IDataQueryExecEvents.ExecQueryError
        Public Event BeginLoadData As EventHandler(Of BeginLoadDataEventArgs) Implements IDataLoading.BeginLoadData
        Public Event DataLoading As EventHandler(Of DataLoadingEventArgs) Implements IDataLoading.DataLoading
        Public Event EndLoadData As EventHandler(Of EndLoadDataEventArgs) Implements IDataLoading.EndLoadData

        ''' <summary>
        ''' The other On methods call this last, so handlers of the aggregated event run after the
        ''' specific event's handlers and already see the updated busy flags.
        ''' </summary>
        Protected Overridable Sub OnDataProcessingEventOccured(ByVal e As DataProcessingEventArgs)
            RaiseEvent DataProcessingEventOccured(Me, e)
        End Sub

        Protected Overridable Sub OnBeginExecQuery(ByVal e As BeginExecQueryEventArgs)
            Me._IsExecutingQuery = True
            RaiseEvent BeginExecQuery(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.EclaExecQueryBegin, e))
        End Sub

        Protected Overridable Sub OnEndExecQuery(ByVal e As EndExecQueryEventArgs)
            Me._IsExecutingQuery = False
            RaiseEvent EndExecQuery(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.EclaExecQueryEnd, e))
        End Sub

        ''' <summary>
        ''' A failed query also clears IsExecutingQuery, so the flag does not stay set when
        ''' EndExecQuery is never raised.
        ''' </summary>
        Protected Overridable Sub OnExecQueryError(ByVal e As ExecQueryErrorEventArgs)
            Me._IsExecutingQuery = False
            RaiseEvent ExecQueryError(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.EclaExecQueryError, e))
        End Sub

        Protected Overridable Sub OnBeginLoadData(ByVal e As BeginLoadDataEventArgs)
            Me._IsDataLoading = True
            RaiseEvent BeginLoadData(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.EclaLoadDataBegin, e))
        End Sub

        ''' <summary>
        ''' Each progress step sets the flag again, so a listener that only receives DataLoading
        ''' still reads the process as busy.
        ''' </summary>
        Protected Overridable Sub OnDataLoading(ByVal e As DataLoadingEventArgs)
            Me._IsDataLoading = True
            RaiseEvent DataLoading(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.EclaLoadData, e))
        End Sub

        ''' <summary>
        ''' Loading has no error counterpart here, so only EndLoadData clears IsDataLoading.
        ''' </summary>
        Protected Overridable Sub OnEndLoadData(ByVal e As EndLoadDataEventArgs)
            Me._IsDataLoading = False
            RaiseEvent EndLoadData(Me, e)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.EclaLoadDataEnd, e))
        End Sub

        Private _IsDataLoading As Boolean = False
        Public ReadOnly Property IsDataLoading As Boolean Implements IDataLoading.IsDataLoading
            Get
                Return Me._IsDataLoading
            End Get
        End Property

        Private _IsExecutingQuery As Boolean = False
        Public ReadOnly Property IsExecutingQuery As Boolean Implements IDataQueryExecEvents.IsExecutingQuery
            Get
                Return Me._IsExecutingQuery
            End Get
        End Property

        ''' <summary>
        ''' Subscribes the private relay handlers to the six specific events of the source, and a
        ''' null source throws before anything is attached. Connecting the same source twice
        ''' attaches the handlers twice, so each notification would then be relayed twice.
        ''' </summary>
        Protected Sub ConnectDataEvents(dbProcessEvent As IDataProcesssingEvents)
            If dbProcessEvent Is Nothing Then Throw New ArgumentNullException(NameOf(dbProcessEvent))

            AddHandler dbProcessEvent.BeginExecQuery, AddressOf HandleBeginExecQuery
            AddHandler dbProcessEvent.EndExecQuery, AddressOf HandleEndExecQuery
            AddHandler dbProcessEvent.ExecQueryError, AddressOf HandleExecQueryError

            AddHandler dbProcessEvent.BeginLoadData, AddressOf HandleBeginLoadData
            AddHandler dbProcessEvent.DataLoading, AddressOf HandleDataLoading
            AddHandler dbProcessEvent.EndLoadData, AddressOf HandleEndLoadData
        End Sub

        ''' <summary>
        ''' Pass the same source that was given to ConnectDataEvents. RemoveHandler with AddressOf
        ''' matches delegates by target and method, so the newly built delegates still remove the
        ''' earlier ones. Removing from a source that was never connected has no effect.
        ''' </summary>
        Protected Sub DisconnectDataEvents(dbProcessEvent As IDataProcesssingEvents)
            If dbProcessEvent Is Nothing Then Throw New ArgumentNullException(NameOf(dbProcessEvent))

            RemoveHandler dbProcessEvent.BeginExecQuery, AddressOf HandleBeginExecQuery
            RemoveHandler dbProcessEvent.EndExecQuery, AddressOf HandleEndExecQuery
            RemoveHandler dbProcessEvent.ExecQueryError, AddressOf HandleExecQueryError

            RemoveHandler dbProcessEvent.BeginLoadData, AddressOf HandleBeginLoadData
            RemoveHandler dbProcessEvent.DataLoading, AddressOf HandleDataLoading
            RemoveHandler dbProcessEvent.EndLoadData, AddressOf HandleEndLoadData
        End Sub

        ''' <summary>
        ''' Turns an aggregated event back into its specific On method, which then raises both the
        ''' specific and the aggregated event from this object. A null argument, a null inner
        ''' payload or an event type not listed is ignored.
        ''' </summary>
        Protected Sub HandleBaseFormEvents(sender As Object, e As DataProcessingEventArgs)
            If e IsNot Nothing AndAlso e.EventArgs IsNot Nothing Then
                Select Case e.EventType
                    Case GallaTor.Objets.Core.DataProcessingEventType.EclaExecQueryBegin
                        ' DirectCast throws InvalidCastException when the payload does not match
                        ' the event type, for example EclaExecQueryEnd carrying
                        ' BeginLoadDataEventArgs.
                        OnBeginExecQuery(DirectCast(e.EventArgs, BeginExecQueryEventArgs))

                    Case GallaTor.Objets.Core.DataProcessingEventType.EclaExecQueryEnd
                        OnEndExecQuery(DirectCast(e.EventArgs, EndExecQueryEventArgs))

                    Case GallaTor.Objets.Core.DataProcessingEventType.EclaExecQueryError
                        OnExecQueryError(DirectCast(e.EventArgs, ExecQueryErrorEventArgs))

                    Case GallaTor.Objets.Core.DataProcessingEventType.EclaLoadDataBegin
                        OnBeginLoadData(DirectCast(e.EventArgs, BeginLoadDataEventArgs))

                    Case GallaTor.Objets.Core.DataProcessingEventType.EclaLoadData
                        OnDataLoading(DirectCast(e.EventArgs, DataLoadingEventArgs))

                    Case GallaTor.Objets.Core.DataProcessingEventType.EclaLoadDataEnd
                        OnEndLoadData(DirectCast(e.EventArgs, EndLoadDataEventArgs))
                End Select
            End If
        End Sub

        ''' <summary>
        ''' The relays drop the original sender, so subscribers of this object always receive Me as
        ''' the sender.
        ''' </summary>
        Private Sub HandleBeginExecQuery(sender As Object, e As BeginExecQueryEventArgs)
            OnBeginExecQuery(e)
        End Sub

        Private Sub HandleEndExecQuery(sender As Object, e As EndExecQueryEventArgs)
            OnEndExecQuery(e)
        End Sub

        Private Sub HandleExecQueryError(sender As Object, e As ExecQueryErrorEventArgs)
            OnExecQueryError(e)
        End Sub

        Private Sub HandleBeginLoadData(sender As Object, e As BeginLoadDataEventArgs)
            OnBeginLoadData(e)
        End Sub

        Private Sub HandleDataLoading(sender As Object, e As DataLoadingEventArgs)
            OnDataLoading(e)
        End Sub

        Private Sub HandleEndLoadData(sender As Object, e As EndLoadDataEventArgs)
            OnEndLoadData(e)
        End Sub

#Region "IDisposable Support"

        Private _DisposedValue As Boolean = False

        ''' <summary>
        ''' Protected, so only derived extraction classes can create instances.
        ''' </summary>
        Protected Sub New()

        End Sub

        ''' <summary>
        ''' The base holds no resources of its own and only records that disposal ran. Derived
        ''' classes override this to release theirs, and it does not disconnect any source attached
        ''' with ConnectDataEvents.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If (Not Me._DisposedValue) Then

            End If
            Me._DisposedValue = True
        End Sub

        ''' <summary>
        ''' No finalizer is declared in this class, so SuppressFinalize only has an effect if a
        ''' derived type adds one.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
