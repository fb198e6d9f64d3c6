Imports GallaTor.Objets.Core

Namespace GallaTor.Data

	''' <summary>
	''' Enveloppe commune des événements de traitement de données : le type de l'événement et
	''' l'argument spécifique (BeginExecQueryEventArgs, DataLoadingEventArgs…).
	''' </summary>
	Public Class DataProcessingEventArgs
		Inherits EventArgs

		Private ReadOnly _EventType As DataProcessingEventType
		Private ReadOnly _EventArgs As EventArgs


		Public Sub New(ByVal eventType As DataProcessingEventType, ByVal eventArgs As EventArgs)
			Me._EventType = eventType
			Me._EventArgs = eventArgs
		End Sub


		Public ReadOnly Property EventType As DataProcessingEventType
			Get
				Return Me._EventType
			End Get
		End Property

		Public ReadOnly Property EventArgs As EventArgs
			Get
				Return Me._EventArgs
			End Get
		End Property

	End Class

End Namespace
