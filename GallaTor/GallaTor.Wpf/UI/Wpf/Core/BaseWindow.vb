Imports System.Windows
Imports GallaTor.DesignPatterns.Mvvm.ViewModel

Namespace GallaTor.UI.Wpf.Core

	''' <summary>
	''' Base of the program's WPF windows. A window whose DataContext is a
	''' <see cref="ClosableViewModel"/> closes when that view model asks for it.
	''' </summary>
	Public Class BaseWindow
		Inherits Window

		Public Sub New()
			AddHandler DataContextChanged, AddressOf BaseWindow_DataContextChanged
		End Sub

		Private Sub BaseWindow_DataContextChanged(ByVal sender As Object, ByVal e As DependencyPropertyChangedEventArgs)
			Dim oldVm As ClosableViewModel = TryCast(e.OldValue, ClosableViewModel)
			If oldVm IsNot Nothing Then RemoveHandler oldVm.CloseRequested, AddressOf ViewModel_CloseRequested
			Dim newVm As ClosableViewModel = TryCast(e.NewValue, ClosableViewModel)
			If newVm IsNot Nothing Then AddHandler newVm.CloseRequested, AddressOf ViewModel_CloseRequested
		End Sub

		Private Sub ViewModel_CloseRequested(ByVal sender As Object, ByVal e As EventArgs)
			Close()
		End Sub

	End Class

End Namespace
