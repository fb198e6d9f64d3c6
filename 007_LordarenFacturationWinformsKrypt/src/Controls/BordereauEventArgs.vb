' Wraps a Bordereau with the action that raised an event. The constructor rejects Nothing, and the
' two read-only properties then return state fixed at construction.
Namespace Controls

  <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
  Public NotInheritable Class BordereauEventArgs
    Inherits System.EventArgs

#Region "Declaration de variables"

    Private _CurrentBordereau As Objets.Bordereau
    Private _Action As ControleBordereauAction

#End Region

    Public Sub New(currentBordereau As Objets.Bordereau, ByVal action As ControleBordereauAction)
      If currentBordereau Is Nothing Then Throw New ArgumentNullException("currentBordereau")
      ' The stored value is the result of Copy(), not the caller's reference, so the control's own
      ' instance is not handed to event handlers.
      _CurrentBordereau = currentBordereau.Copy()
      _Action = action
    End Sub

#Region "Déclaration de Proprietes"
    ''' <summary>
    ''' Récupérer le Bordereau courrament piloté par le control
    ''' </summary>
    Public ReadOnly Property CurrentBordereau() As Objets.Bordereau
      Get
        Return _CurrentBordereau
      End Get
    End Property
    ''' <summary>
    '''  Récupérer à quoi sert l'évênement . 
    ''' </summary>
    Public ReadOnly Property Action() As ControleBordereauAction
      Get
        Return _Action
      End Get
    End Property
#End Region
  End Class

End Namespace
