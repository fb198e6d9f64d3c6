Imports System.Windows.Input
Imports System.Windows.Threading
Imports GallaTor.DesignPatterns.Mvvm.Commands
Imports GallaTor.DesignPatterns.Mvvm.Model

Namespace GallaTor.DesignPatterns.Mvvm.ViewModel

	''' <summary>
	''' View model of a window that it can close itself: <see cref="Close"/> raises
	''' <see cref="CloseRequested"/>, which the <see cref="GallaTor.UI.Wpf.Core.BaseWindow"/> showing
	''' it answers by closing.
	''' </summary>
	Public MustInherit Class ClosableViewModel
		Inherits BaseViewModel

#Region "Champs"
		Private ReadOnly _InnerModel As ModelBase
		Private _CloseCommand As ICommand
#End Region

#Region "Constructeur"
		''' <param name="model">Data behind the view model; may be Nothing.</param>
		Protected Sub New(ByVal model As ModelBase)
			_InnerModel = model
		End Sub
#End Region

#Region "Propriétés"
		Protected ReadOnly Property InnerModel As ModelBase
			Get
				Return _InnerModel
			End Get
		End Property

		''' <summary>
		''' Command for a close button: runs <see cref="Close"/>.
		''' </summary>
		Public ReadOnly Property CloseCommand As ICommand
			Get
				If _CloseCommand Is Nothing Then _CloseCommand = New DelegateCommand(Sub(p) Close())
				Return _CloseCommand
			End Get
		End Property
#End Region

#Region "Evénements"
		''' <summary>
		''' Raised by <see cref="Close"/>; the window showing the view model closes.
		''' </summary>
		Public Event CloseRequested As EventHandler
#End Region

#Region "Méthodes"
		Public Sub Close()
			RaiseEvent CloseRequested(Me, EventArgs.Empty)
		End Sub

		Protected Sub RaisePropertyChanged(ByVal propertyName As String)
			OnPropertyChanged(propertyName)
		End Sub

		''' <summary>
		''' Lets the dispatcher of the calling thread render what is pending (a new message), for
		''' the work that follows keeps that thread busy.
		''' </summary>
		Protected Sub DoEvents()
			Dispatcher.CurrentDispatcher.Invoke(DispatcherPriority.Background, New Action(Sub()
																						   End Sub))
		End Sub
#End Region

	End Class

End Namespace
