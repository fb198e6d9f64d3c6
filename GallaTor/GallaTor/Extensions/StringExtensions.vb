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

		''' <summary>
		''' The first characters of the text, at most the given length (see ToLimitedString).
		''' </summary>
		<Extension>
		Public Function Left(ByVal value As String, ByVal length As Integer) As String
			Return value.ToLimitedString(length)
		End Function

		''' <summary>
		''' The last characters of the text, at most the given length: "An_2015".Right(4) gives "2015".
		''' </summary>
		<Extension>
		Public Function Right(ByVal value As String, ByVal length As Integer) As String
			If value Is Nothing OrElse value.Length <= length Then Return value
			Return value.Substring(value.Length - length)
		End Function

		''' <summary>
		''' The text as a Word field shows it over several lines: each line break becomes Word's
		''' paragraph mark (a carriage return alone).
		''' </summary>
		<Extension>
		Public Function ToPrintString(ByVal value As String) As String
			If value Is Nothing Then Return String.Empty
			Return value.Replace(ControlChars.CrLf, ControlChars.Cr).Replace(ControlChars.Lf, ControlChars.Cr)
		End Function

		''' <summary>
		''' The date the text holds (current culture, or yyyyMMdd, ddMMyyyy, ddMMyy), Date.MinValue
		''' when it holds none.
		''' </summary>
		<Extension>
		Public Function ToDateOrDefault(ByVal value As String) As Date
			Dim result As Date
			If String.IsNullOrWhiteSpace(value) Then Return Date.MinValue
			Dim text As String = value.Trim()
			If Date.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, result) Then Return result
			If Date.TryParseExact(text, New String() {"yyyyMMdd", "ddMMyyyy", "ddMMyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
			Return Date.MinValue
		End Function

		''' <summary>
		''' Each word with a capital first letter and the rest lowercase (current culture), so "EARL DU
		''' RIED" gives "Earl Du Ried".
		''' </summary>
		<Extension>
		Public Function ToTitleCase(ByVal value As String) As String
			If value Is Nothing Then Return Nothing
			Return CultureInfo.CurrentCulture.TextInfo.ToTitleCase(value.ToLower(CultureInfo.CurrentCulture))
		End Function

	End Module

End Namespace
