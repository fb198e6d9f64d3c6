' Carries a BordereauAtm and the BordereauAtmAction applied to it as event data. The constructor
' rejects a null bordereau and keeps the object returned by Copy(). Both values are exposed
' read-only, so a handler cannot swap them for other instances.
Namespace UI

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Arguments passés lors d'un événement associé à un bordereau
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()> _
    Public NotInheritable Class BordereauAtmEventArgs : Inherits EventArgs

        ''' <summary>
        ''' Set once in the constructor from currentBordAtm.Copy(), not from the caller's reference
        ''' itself.
        ''' </summary>
        Private _CurrentBordereauAtm As Lordaren.Facturation.Objets.BordereauAtm
        Private _Action As BordereauAtmAction

        Public Sub New(ByVal currentBordAtm As Lordaren.Facturation.Objets.BordereauAtm, ByVal action As BordereauAtmAction)
            ' Checked before Copy() is called, so a null argument gives ArgumentNullException
            ' rather than NullReferenceException.
            If currentBordAtm Is Nothing Then
                Throw New ArgumentNullException("currentBordAtm")
            End If
            _CurrentBordereauAtm = currentBordAtm.Copy()
            _Action = action
        End Sub

        Public ReadOnly Property CurrentBordereauAtm() As Lordaren.Facturation.Objets.BordereauAtm
            Get
                Return _CurrentBordereauAtm
            End Get
        End Property

        Public ReadOnly Property Action As BordereauAtmAction
            Get
                Return _Action
            End Get
        End Property

    End Class

End Namespace
