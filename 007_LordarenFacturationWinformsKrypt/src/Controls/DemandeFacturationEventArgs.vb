' Event data that pairs a DemandeFacturation with a ControleDemandeFacturationAction. Nothing is
' rejected, what Copy returns is stored instead of the instance passed in, and both values are
' read-only.
Imports Lordaren.Facturation.Objets

Namespace Controls
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these trivial members instead of into them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public NotInheritable Class DemandeFacturationEventArgs
        Inherits System.EventArgs

#Region " Membres "
        Private _CurrentDemandeFacturation As DemandeFacturation
        Private _Action As ControleDemandeFacturationAction
#End Region

#Region " Constructeurs "
        Public Sub New(ByVal currentDemandeFacturation As DemandeFacturation, ByVal action As ControleDemandeFacturationAction)
            If currentDemandeFacturation Is Nothing Then Throw New System.ArgumentNullException("currentDemandeFacturation")
            Me._CurrentDemandeFacturation = currentDemandeFacturation.Copy
            Me._Action = action
        End Sub
#End Region

#Region " Proprietes "
        Public ReadOnly Property CurrentDemandeFacturation() As DemandeFacturation
            Get
                Return Me._CurrentDemandeFacturation
            End Get
        End Property
        Public ReadOnly Property Action() As ControleDemandeFacturationAction
            Get
                Return Me._Action
            End Get
        End Property

#End Region

    End Class
End Namespace
