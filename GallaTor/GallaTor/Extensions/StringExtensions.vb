Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace GallaTor.Extensions

	''' <summary>
	''' Extensions on String.
	''' </summary>
	Public Module StringExtensions

		''' <summary>
		''' String.Format with the current culture.
		''' </summary>
		<Extension>
		Public Function ToFormat(ByVal format As String, ByVal ParamArray args() As Object) As String
			Return String.Format(CultureInfo.CurrentCulture, format, args)
		End Function

		''' <summary>
		''' String.Format with the invariant culture.
		''' </summary>
		<Extension>
		Public Function ToFormatInvariant(ByVal format As String, ByVal ParamArray args() As Object) As String
			Return String.Format(CultureInfo.InvariantCulture, format, args)
		End Function

		''' <summary>
		''' The text at exactly the given width: cut when longer, padded on the right with the fill
		''' character when shorter (Nothing counts as empty). Used for fixed-position files.
		''' </summary>
		<Extension>
		Public Function ToLimitedString(ByVal value As String, ByVal length As Integer, ByVal fillChar As Char) As String
			Dim text As String = If(value, String.Empty)
			If text.Length > length Then Return text.Substring(0, length)
			Return text.PadRight(length, fillChar)
		End Function

		''' <summary>
		''' The text cut to at most the given length (Nothing stays Nothing).
		''' </summary>
		<Extension>
		Public Function ToLimitedString(ByVal value As String, ByVal length As Integer) As String
			If value Is Nothing OrElse value.Length <= length Then Return value
			Return value.Substring(0, length)
		End Function

	End Module

End Namespace
