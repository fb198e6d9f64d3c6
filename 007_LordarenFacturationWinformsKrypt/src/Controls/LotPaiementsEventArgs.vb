' Wraps a payment lot and a control action as event data for handlers. The constructor is the only
' writer of both fields, and the values are exposed through read-only properties.
Namespace Controls
<System.Diagnostics.DebuggerStepThrough()> _
Public NotInheritable Class LotPaiementsEventArgs
    Inherits EventArgs

    Public Sub New(currentLotPaiements As Objets.LotPaiements, action As ControleLotPaiementsAction)
        MyBase.New()
        ' A Nothing lot throws before any field is assigned, so every constructed instance holds a
        ' lot. The stored value is whatever Copy returns, not the caller's reference.
        If currentLotPaiements Is Nothing Then
            Throw New ArgumentNullException("currentLotPaiements")
        Else
            Me._CurrentLotPaiements = currentLotPaiements.Copy
            Me._Action = action
        End If
    End Sub

    Private _CurrentLotPaiements As Objets.LotPaiements
    Public ReadOnly Property CurrentLotPaiements() As Objets.LotPaiements
        Get
            Return Me._CurrentLotPaiements
        End Get
    End Property

    Private _Action As ControleLotPaiementsAction
    Public ReadOnly Property Action() As ControleLotPaiementsAction
        Get
            Return Me._Action
        End Get
    End Property
End Class
End Namespace
