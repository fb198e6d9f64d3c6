Imports GallaTor.Objets.Core

Namespace Objets
  ''' <summary>
  ''' Arguments de l'événement signalant une action réalisée sur une cotisation.
  ''' </summary>
  ''' <remarks></remarks>
  <DebuggerStepThrough()> _
  Public NotInheritable Class CotisationUpdatedEventArgs : Inherits EventArgs

    ''' <summary>
    ''' Both values are set once in the constructor and exposed read-only. A handler therefore
    ''' cannot swap the levy or the action seen by later handlers.
    ''' </summary>
    Private _CurrentCotisation As Cotisation
    Private _Action As ActionRealiseSurObjet

    ''' <summary>
    ''' Créer une nouvelle instance de la classe <see cref="CotisationUpdatedEventArgs" />.
    ''' </summary>
    ''' <param name="current">Cotisation concernée.</param>
    ''' <param name="action">Action réalisée sur la cotisation.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal current As Cotisation, ByVal action As ActionRealiseSurObjet)
      ' current is stored as passed; Nothing is not rejected.
      _CurrentCotisation = current
      _Action = action
    End Sub

    ''' <summary>
    ''' Obtenir la cotisation concernée.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property CurrentCotisation() As Cotisation
      Get
        Return _CurrentCotisation
      End Get
    End Property

    ''' <summary>
    ''' Obtenir l'action réalisée sur la cotisation.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Action() As ActionRealiseSurObjet
      Get
        Return _Action
      End Get
    End Property

  End Class
End Namespace
