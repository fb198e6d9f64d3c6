Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace GallaTor.UI.Wpf.Controls

	''' <summary>
	''' Banner at the top of a window: the image, title and description of its DataContext, a
	''' <see cref="WindowBannerViewModel"/>; hidden while that one's Show is False.
	''' </summary>
	Public Class WindowBanner
		Inherits UserControl

		Public Sub New()
			' The image's source and size limits are bound to the view model; its defaults of
			' positive infinity leave the image uncapped.
			Dim img As New Image With {.Margin = New Thickness(5), .VerticalAlignment = VerticalAlignment.Center}
			img.SetBinding(Image.SourceProperty, NameOf(WindowBannerViewModel.Image))
			img.SetBinding(MaxHeightProperty, NameOf(WindowBannerViewModel.ImageMaxHeight))
			img.SetBinding(MaxWidthProperty, NameOf(WindowBannerViewModel.ImageMaxWidth))
			' Docked left, the image sits beside the texts, which, added last, fill the rest of
			' the DockPanel because a DockPanel fills with its last child by default.
			DockPanel.SetDock(img, Dock.Left)

			' The title is drawn above the description, which wraps inside the width left by the
			' image.
			Dim titre As New TextBlock With {.FontSize = 18, .FontWeight = FontWeights.Bold}
			titre.SetBinding(TextBlock.TextProperty, NameOf(WindowBannerViewModel.Titre))
			Dim description As New TextBlock With {.TextWrapping = TextWrapping.Wrap}
			description.SetBinding(TextBlock.TextProperty, NameOf(WindowBannerViewModel.Description))
			Dim texts As New StackPanel With {.Margin = New Thickness(5), .VerticalAlignment = VerticalAlignment.Center}
			texts.Children.Add(titre)
			texts.Children.Add(description)

			Dim panel As New DockPanel
			panel.Children.Add(img)
			panel.Children.Add(texts)
			Content = panel

			' These bindings name only a path, so they resolve against the DataContext the banner
			' inherits; the converter turns False into Collapsed, so a hidden banner takes no
			' room.
			SetBinding(VisibilityProperty, New Binding(NameOf(WindowBannerViewModel.Show)) With {.Converter = New BooleanToVisibilityConverter()})
		End Sub

	End Class

End Namespace
