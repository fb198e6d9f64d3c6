Imports System.Windows.Media
Imports GallaTor.DesignPatterns.Mvvm.Model
Imports GallaTor.DesignPatterns.Mvvm.ViewModel
Imports GallaTor.UI.Wpf.Controls

Namespace GallaTor.UI.Wpf.ViewModel

	''' <summary>
	''' View model of a <see cref="Core.BaseWindow"/>: its title and image, and the view models of
	''' its banner (<see cref="WindowBanner"/>) and status bar (<see cref="WindowStatusBar"/>).
	''' </summary>
	Public Class WindowViewModel
		Inherits ClosableViewModel

#Region "Champs"
		Private ReadOnly _Title As String
		Private ReadOnly _DisplayImage As ImageSource
		Private ReadOnly _Banniere As New WindowBannerViewModel
		Private ReadOnly _Status As New WindowStatusBarViewModel
#End Region

#Region "Constructeur"
		''' <param name="model">Data behind the view model; may be Nothing.</param>
		''' <param name="title">Title of the window.</param>
		''' <param name="displayImage">Image standing for the window.</param>
		Public Sub New(ByVal model As ModelBase, ByVal title As String, ByVal displayImage As ImageSource)
			MyBase.New(model)
			_Title = title
			_DisplayImage = displayImage
		End Sub
#End Region

#Region "Propriétés"
		Public ReadOnly Property Title As String
			Get
				Return _Title
			End Get
		End Property

		Public ReadOnly Property DisplayImage As ImageSource
			Get
				Return _DisplayImage
			End Get
		End Property

		Public ReadOnly Property Banniere As WindowBannerViewModel
			Get
				Return _Banniere
			End Get
		End Property

		Public ReadOnly Property Status As WindowStatusBarViewModel
			Get
				Return _Status
			End Get
		End Property
#End Region

#Region "Méthodes"
		''' <summary>
		''' Clears the messages of the status bar.
		''' </summary>
		Protected Sub ResetAllStatusInfo()
			_Status.RightMessage = String.Empty
		End Sub
#End Region

	End Class

End Namespace
