Imports GallaTor.Objets.Core

Namespace Objets
    ''' <summary>
    ''' Both values are set in the constructor and are read-only afterwards.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public NotInheritable Class CommandeUpdatedEventArgs

        Inherits System.EventArgs

        ''' <summary>
        ''' Pairs the Commande with the ActionRealiseSurObjet passed alongside it; neither argument
        ''' is checked, so a Nothing Commande reaches handlers unchanged.
        ''' </summary>
        Public Sub New(ByVal current As Commande, _
                       ByVal action As ActionRealiseSurObjet)
            _CurrentCommande = current
            _Action = action
        End Sub

        Private _CurrentCommande As Commande
        Public ReadOnly Property CurrentCommande() As Commande
            Get
                Return _CurrentCommande
            End Get
        End Property

        ''' <summary>
        ''' Handlers read this through Action, together with CurrentCommande from the same event
        ''' argument, to tell which ActionRealiseSurObjet came with that Commande.
        ''' </summary>
        Private _Action As ActionRealiseSurObjet
        Public ReadOnly Property Action() As ActionRealiseSurObjet
            Get
                Return _Action
            End Get
        End Property

    End Class
End Namespace
