Imports GallaTor.Objets.Core

Namespace Lordaren.Progs.Objets.Security

    ''' <summary>
    ''' Arguments de l'évènement de mise à jour sur un utilisateur enregistré.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public NotInheritable Class RegisteredUserUpdatedEventArgs : Inherits EventArgs

        ''' <summary>
        ''' Champ de mémorisation de l'objet <see cref="RegisteredUser" /> en
        ''' cours sur laquelle l'action est réalisée.
        ''' </summary>
        Private _CurrentUser As RegisteredUser

        ''' <summary>
        ''' Champ de mémorisation de l'action réalisée sur 
        ''' l'objet <see cref="RegisteredUser" />.
        ''' </summary>
        Private _Action As ActionRealiseSurObjet

        ''' <summary>
        ''' (Constructeur) Crée une nouvelle instance de la classe 
        ''' <see cref="RegisteredUserUpdatedEventArgs" />.
        ''' </summary>
        ''' <param name="current">Objet <see cref="RegisteredUser" /> sur
        ''' lequel l'action est réalisée.</param>
        ''' <param name="action">Action réalisée sur l'objet <see cref="RegisteredUser" />.</param>
        Public Sub New(current As RegisteredUser, action As ActionRealiseSurObjet)
            ' Neither argument is checked, so current may be Nothing and handlers must allow for
            ' it.
            MyBase.New()

            ' Mémorisation des valeurs 
            Me._CurrentUser = current
            ' The values are fixed at construction and cannot be changed afterwards.
            Me._Action = action
        End Sub

        ''' <summary>
        ''' L'objet <see cref="RegisteredUser" /> en cours sur laquelle l'action est réalisée.
        ''' </summary>
        Public ReadOnly Property CurrentUser() As RegisteredUser
            Get
                ' Read-only, so every handler of one event sees the same user and cannot replace
                ' it for the others.
                Return Me._CurrentUser
            End Get
        End Property

        ''' <summary>
        ''' Action réalisée sur l'objet <see cref="RegisteredUser" />.
        ''' </summary>
        Public ReadOnly Property Action() As ActionRealiseSurObjet
            Get
                ' The action is set once by the raiser and describes what was done to CurrentUser.
                Return Me._Action
            End Get
        End Property

    End Class

End Namespace
