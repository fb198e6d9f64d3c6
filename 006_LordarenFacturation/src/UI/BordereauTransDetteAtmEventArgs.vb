Imports Lordaren.Facturation.Objets

Namespace UI
    ''' <summary>
    ''' The debugger steps over this class's code.
    ''' </summary>
    <DebuggerStepThrough()>
    Public NotInheritable Class BordereauTransDetteAtmEventArgs
        Inherits EventArgs

#Region " Constructeurs "
        ''' <summary>
        ''' A null slip throws ArgumentNullException.
        ''' </summary>
        Public Sub New(currentBordTransDetteAtm As BordereauTransDetteAtm, action As BordereauTransDetteAtmAction)
            ' The check runs before Copy is called on the argument, so a null slip never reaches
            ' that call.
            If currentBordTransDetteAtm Is Nothing Then
                Throw New ArgumentNullException("currentBordTransDetteAtm")
            End If

            ' The field takes what Copy returns, not the reference that was passed in.
            _CurrentBordereauTransDetteAtm = currentBordTransDetteAtm.Copy
            _Action = action

        End Sub
#End Region

#Region " Variables membres "
        ''' <summary>
        ''' Both fields are assigned only in the constructor.
        ''' </summary>
        Private _CurrentBordereauTransDetteAtm As BordereauTransDetteAtm
        Private _Action As BordereauTransDetteAtmAction
#End Region

#Region " Propriétés "
        ''' <summary>
        ''' With no setter, handlers read back the value that Copy returned at construction.
        ''' </summary>
        Public ReadOnly Property CurrentBordereauTransDetteAtm() As BordereauTransDetteAtm
            Get
                Return _CurrentBordereauTransDetteAtm
            End Get
        End Property

        ''' <summary>
        ''' The action is stored without any check.
        ''' </summary>
        Public ReadOnly Property Action() As BordereauTransDetteAtmAction
            Get
                Return _Action
            End Get
        End Property
#End Region


    End Class
End Namespace
