Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data

Namespace GallaTor.UI.Wpf.Controls

	''' <summary>
	''' Status bar at the bottom of a window: the right message of its DataContext, a
	''' <see cref="WindowStatusBarViewModel"/>; hidden while that one's Show is False.
	''' </summary>
	Public Class WindowStatusBar
		Inherits StatusBar

		Public Sub New()
			Dim message As New TextBlock
			message.SetBinding(TextBlock.TextProperty, NameOf(WindowStatusBarViewModel.RightMessage))
			Items.Add(New StatusBarItem With {.Content = message, .HorizontalAlignment = HorizontalAlignment.Right})

			SetBinding(VisibilityProperty, New Binding(NameOf(WindowStatusBarViewModel.Show)) With {.Converter = New BooleanToVisibilityConverter()})
		End Sub

	End Class

End Namespace
