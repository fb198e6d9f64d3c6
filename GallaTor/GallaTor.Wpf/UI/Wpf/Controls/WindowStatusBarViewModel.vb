Imports GallaTor.DesignPatterns.Mvvm.ViewModel

Namespace GallaTor.UI.Wpf.Controls

	''' <summary>
	''' What a <see cref="WindowStatusBar"/> shows.
	''' </summary>
	Public Class WindowStatusBarViewModel
		Inherits BaseViewModel

#Region "Champs"
		Private _RightMessage As String
		Private _Show As Boolean
#End Region

#Region "Propriétés"
		''' <summary>
		''' Message on the right of the bar (the code of the screen).
		''' </summary>
		Public Property RightMessage As String
			Get
				Return _RightMessage
			End Get
			Set(ByVal value As String)
				_RightMessage = value
				OnPropertyChanged(NameOf(RightMessage))
			End Set
		End Property

		''' <summary>
		''' False (the default) hides the bar.
		''' </summary>
		Public Property Show As Boolean
			Get
				Return _Show
			End Get
			Set(ByVal value As Boolean)
				_Show = value
				OnPropertyChanged(NameOf(Show))
			End Set
		End Property
#End Region

	End Class

End Namespace
