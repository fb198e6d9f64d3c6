' Wraps an order lot and a control action as event data for handlers. The constructor is the only
' place that sets them, and both are read back through read-only properties.
Namespace Controls
<System.Diagnostics.DebuggerStepThrough()> _
Public NotInheritable Class LotCdeEventArgs
    Inherits EventArgs

    Public Sub New(current As Objets.LotCde, action As ControleLotCdeAction)
        MyBase.New()
        If current Is Nothing Then
            Throw New ArgumentNullException("current")
        Else
            ' Stores the result of Copy rather than the caller's reference.
            Me._CurrentLotCde = current.Copy
            Me._Action = action
        End If
    End Sub

    Private _CurrentLotCde As Objets.LotCde
    Public ReadOnly Property CurrentLotCde() As Objets.LotCde
        Get
            Return Me._CurrentLotCde
        End Get
    End Property

    Private _Action As ControleLotCdeAction
    Public ReadOnly Property Action() As ControleLotCdeAction
        Get
            Return Me._Action
        End Get
    End Property
End Class
End Namespace
