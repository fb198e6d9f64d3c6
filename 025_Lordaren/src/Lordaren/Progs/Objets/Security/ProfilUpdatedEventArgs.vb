Imports GallaTor.Objets.Core

Namespace Lordaren.Progs.Objets.Security
    ''' <summary>
    ''' Classe d'argument lors de la modification d'un profil
    ''' </summary>
    <DebuggerStepThrough()>
    Public NotInheritable Class ProfilUpdatedEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Variable contenant l'objet profil modifié
        ''' </summary>
        Private _CurrentProfil As Profil
        ''' <summary>
        ''' Obtient l'objet profil modifié
        ''' </summary>
        Public ReadOnly Property CurrentProfil As Profil
            Get
                Return _CurrentProfil
            End Get
        End Property

        ''' <summary>
        ''' Variable contenant le type d'action réalisée sur l'objet profil
        ''' </summary>
        Private _Action As ActionRealiseSurObjet
        ''' <summary>
        ''' Obtient le type d'action réalisée sur l'objet profil
        ''' </summary>
        Public ReadOnly Property Action As ActionRealiseSurObjet
            Get
                Return _Action
            End Get
        End Property

        ''' <summary>
        ''' Constructeur par défaut de <see cref="ProfilUpdatedEventArgs"/> 
        ''' </summary>
        ''' <param name="current">Objet de profil modifiés</param>
        ''' <param name="action">Actions rélisées sur ces objets</param>
        Public Sub New(ByVal current As Profil, ByVal action As ActionRealiseSurObjet)
            ' Both values are set once here and exposed read-only, so handlers all see the same
            ' profile and action. A current of Nothing is not rejected, so handlers should check
            ' CurrentProfil before using it.
            _CurrentProfil = current
            _Action = action

        End Sub
    End Class

End Namespace
