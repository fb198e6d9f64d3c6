Imports System.Windows.Markup

Namespace GallaTor.UI.Wpf.Utilities

	''' <summary>
	''' Address written as the text of a XAML resource, e.g. the folder of a window's images:
	''' &lt;dbu:Uri x:Key="Uri00"&gt;/Assembly;component/Ressource/Image/&lt;/dbu:Uri&gt;.
	''' </summary>
	<ContentProperty("Value")>
	Public Class Uri

		Public Property Value As String

		Public Overrides Function ToString() As String
			Return Value
		End Function

	End Class

End Namespace
