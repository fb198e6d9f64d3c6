Imports GallaTor.Objets.Core

Namespace Objets

    ''' <summary>
    ''' Provides the data for the update event of a LotCde object.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public NotInheritable Class LotCdeUpdatedEventArgs
        Inherits System.EventArgs

#Region " Fields "

        ''' <summary>
        ''' The three fields are set only in the constructor and have no setters, so the event data
        ''' cannot change once it is raised.
        ''' </summary>
        Private _CurrentLotCde As LotCde
        Private _Action As ActionRealiseSurObjet
        Private _AllowClosing As Boolean

#End Region

#Region " Constructors, IscNotYetAvailable "

        ''' <summary>
        ''' Values are stored exactly as given, without checks. A Nothing current is kept as
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal current As LotCde, ByVal action As ActionRealiseSurObjet, ByVal allowClosing As Boolean)
            _CurrentLotCde = current
            _Action = action
            _AllowClosing = allowClosing
        End Sub

#End Region

#Region " Overridable Properties "

        Public ReadOnly Property CurrentLotCde() As LotCde
            Get
                Return _CurrentLotCde
            End Get
        End Property

        Public ReadOnly Property Action() As ActionRealiseSurObjet
            Get
                Return _Action
            End Get
        End Property

        ''' <summary>
        ''' Handlers can read this flag but not change it. It only reports what the raiser passed to
        ''' the constructor.
        ''' </summary>
        Public ReadOnly Property AllowClosing() As Boolean
            Get
                Return _AllowClosing
            End Get
        End Property

#End Region

    End Class

End Namespace
