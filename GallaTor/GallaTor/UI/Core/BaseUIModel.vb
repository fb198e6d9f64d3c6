Imports System.ComponentModel
Imports GallaTor.Data
Imports GallaTor.Objets.Core

Namespace GallaTor.UI.Core

    ''' <summary>
    ''' The model behind a screen: it notifies the changes of its properties, drives the cursor,
    ''' the progress bar and the status bar of the screen, and follows the loadings it starts
    ''' (<see cref="HandleDataProcessingEvents"/>): hourglass and progress bar while they run.
    ''' </summary>
    Public MustInherit Class BaseUIModel
        Inherits UIComplientObject
        Implements INotifyPropertyChanged, INotifyPropertyChanging

        ''' <summary>
        ''' Both events are raised once per property name by OnPropertyChanging and
        ''' OnPropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

        Protected Sub New()
        End Sub

#Region " Notifications "

        ''' <summary>
        ''' Raises PropertyChanging once per name, in the order given. For example,
        ''' OnPropertyChanging("A", "B") raises A, then B. A call with no names raises nothing, and
        ''' an explicit Nothing array returns early.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanging(ByVal ParamArray propertyNames() As String)
            If propertyNames Is Nothing Then Return
            For Each name As String In propertyNames
                RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(name))
            Next
        End Sub

        ''' <summary>
        ''' Works like OnPropertyChanging but raises PropertyChanged; derived models call it after
        ''' storing the new value so bound controls read the updated property.
        ''' </summary>
        Protected Overridable Sub OnPropertyChanged(ByVal ParamArray propertyNames() As String)
            If propertyNames Is Nothing Then Return
            For Each name As String In propertyNames
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
            Next
        End Sub

#End Region

#Region " Ecran "

        ''' <summary>
        ''' These wrappers only forward to the Parent... methods, giving derived models short names
        ''' for driving the cursor, progress bar and status bar.
        ''' </summary>
        Protected Sub CursorSetDefaut()
            ParentCursorSetDefaut()
        End Sub

        Protected Sub CursorSetHourglass()
            ParentCursorSetHourglass()
        End Sub

        Protected Sub ProgressBarInitialize(ByVal maximum As Integer)
            ParentProgressBarInitialize(maximum)
        End Sub

        Protected Sub ProgressBarSetValue(ByVal value As Integer)
            ParentProgressBarSetValue(value)
        End Sub

        Protected Sub ProgressBarReset()
            ParentProgressBarReset()
        End Sub

        Protected Sub StatusSetInfo(ByVal iconIndex As Integer, ByVal message As String, ByVal ParamArray args() As Object)
            ' The args array is passed on as is, to be used with the message, together with the
            ' icon index (see BasicIcons).
            ParentStatusSetInfo(iconIndex, message, args)
        End Sub

        Protected Sub StatusClearInfo()
            ParentStatusClearInfo()
        End Sub

        ''' <summary>Asks the screen to show the model again.</summary>
        Protected Sub RefreshUI()
            ParentRefresh()
        End Sub

        ''' <summary>Asks the screen to put its status bar back to its initial state.</summary>
        Protected Sub ResetAllStatusInfo()
            ParentResetAllStatusInfo()
        End Sub

        ''' <summary>Asks the screen to count the elements shown (see OnUICompteElements).</summary>
        Protected Sub CompteElements()
            ParentCompteElements()
        End Sub

#End Region

#Region " Chargements "

        ''' <summary>
        ''' Follows a loading: to be given to the loaders (AddressOf HandleDataProcessingEvents).
        ''' </summary>
        Protected Sub HandleDataProcessingEvents(ByVal sender As Object, ByVal e As DataProcessingEventArgs)
            ' An event without inner args is ignored. Each case pairs a standard event type with
            ' its Ecla counterpart so both go to the same handler. DirectCast throws
            ' InvalidCastException if the inner args are not of the type the case expects.
            If e Is Nothing OrElse e.EventArgs Is Nothing Then Return
            Select Case e.EventType
                Case DataProcessingEventType.BeginExecQuery, DataProcessingEventType.EclaExecQueryBegin
                    OnBeginExecQuery(DirectCast(e.EventArgs, BeginExecQueryEventArgs))
                Case DataProcessingEventType.EndExecQuery, DataProcessingEventType.EclaExecQueryEnd
                    OnEndExecQuery(DirectCast(e.EventArgs, EndExecQueryEventArgs))
                Case DataProcessingEventType.ExecQueryError, DataProcessingEventType.EclaExecQueryError
                    OnExecQueryError(DirectCast(e.EventArgs, ExecQueryErrorEventArgs))
                Case DataProcessingEventType.BeginLoadData, DataProcessingEventType.EclaLoadDataBegin
                    OnBeginLoadData(DirectCast(e.EventArgs, BeginLoadDataEventArgs))
                Case DataProcessingEventType.DataLoading, DataProcessingEventType.EclaLoadData
                    OnDataLoading(DirectCast(e.EventArgs, DataLoadingEventArgs))
                Case DataProcessingEventType.EndLoadData, DataProcessingEventType.EclaLoadDataEnd
                    OnEndLoadData(DirectCast(e.EventArgs, EndLoadDataEventArgs))
            End Select
        End Sub

        ''' <summary>
        ''' The hourglass stays until OnEndExecQuery or OnExecQueryError puts the default cursor
        ''' back.
        ''' </summary>
        Protected Overridable Sub OnBeginExecQuery(ByVal e As BeginExecQueryEventArgs)
            CursorSetHourglass()
        End Sub

        Protected Overridable Sub OnEndExecQuery(ByVal e As EndExecQueryEventArgs)
            CursorSetDefaut()
        End Sub

        ''' <summary>
        ''' On error the cursor and status bar are restored, but the progress bar is left as it is.
        ''' </summary>
        Protected Overridable Sub OnExecQueryError(ByVal e As ExecQueryErrorEventArgs)
            CursorSetDefaut()
            StatusClearInfo()
        End Sub

        Protected Overridable Sub OnBeginLoadData(ByVal e As BeginLoadDataEventArgs)
            CursorSetHourglass()
            ' MaxValue becomes the progress bar's maximum. For example, with MaxValue 500, a later
            ' OnDataLoading at Position 250 shows the bar half full.
            If e IsNot Nothing Then ProgressBarInitialize(e.MaxValue)
        End Sub

        Protected Overridable Sub OnDataLoading(ByVal e As DataLoadingEventArgs)
            ' Each loading step moves the bar to the loader's current position; the position is
            ' not checked against the maximum set in OnBeginLoadData.
            If e IsNot Nothing Then ProgressBarSetValue(e.Position)
        End Sub

        Protected Overridable Sub OnEndLoadData(ByVal e As EndLoadDataEventArgs)
            ' Together these three steps return the screen to its idle state; an override that
            ' skips the base call must do all three itself.
            ProgressBarReset()
            StatusClearInfo()
            CursorSetDefaut()
        End Sub

#End Region

    End Class

End Namespace
