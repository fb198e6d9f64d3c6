Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace GallaTor.Extensions

	''' <summary>
	''' Extensions on numbers.
	''' </summary>
	Public Module NumberExtensions

		''' <summary>Julian day number of 0001-01-01.</summary>
		Private Const JulianDayOfDateMinValue As Integer = 1721426

		''' <summary>
		''' The number written with at least the given count of digits, left-filled with zeros
		''' (7 with 4 gives "0007").
		''' </summary>
		<Extension>
		Public Function ToNumberFixedString(ByVal value As Integer, Optional ByVal digits As Integer = 0) As String
			Return value.ToString(FormatSpec("D", digits), CultureInfo.InvariantCulture)
		End Function

		<Extension>
		Public Function ToNumberFixedString(ByVal value As Short, ByVal digits As Integer) As String
			Return CInt(value).ToNumberFixedString(digits)
		End Function

		<Extension>
		Public Function ToNumberFixedString(ByVal value As Byte, Optional ByVal digits As Integer = 0) As String
			Return CInt(value).ToNumberFixedString(digits)
		End Function

		<Extension>
		Public Function ToNumberFixedString(ByVal value As Long, ByVal digits As Integer) As String
			Return value.ToString(FormatSpec("D", digits), CultureInfo.InvariantCulture)
		End Function

		''' <summary>
		''' The number with the given count of decimals, "." as separator, no group separator
		''' (12.5 with 2 gives "12.50").
		''' </summary>
		<Extension>
		Public Function ToNumberInvariantString(ByVal value As Decimal, ByVal decimals As Integer) As String
			Return value.ToString(FormatSpec("F", decimals), CultureInfo.InvariantCulture)
		End Function

		<Extension>
		Public Function ToNumberInvariantString(ByVal value As Double, ByVal decimals As Integer) As String
			Return value.ToString(FormatSpec("F", decimals), CultureInfo.InvariantCulture)
		End Function

		''' <summary>
		''' The whole number with "." conventions and no group separator (1234 gives "1234").
		''' </summary>
		<Extension>
		Public Function ToNumberInvariantString(ByVal value As Integer) As String
			Return value.ToString(CultureInfo.InvariantCulture)
		End Function

		<Extension>
		Public Function ToNumberInvariantString(ByVal value As Long) As String
			Return value.ToString(CultureInfo.InvariantCulture)
		End Function

		''' <summary>
		''' The number as shown to the user: current culture, group separators and the given count
		''' of decimals (none by default), so 1234 gives "1 234" in French.
		''' </summary>
		<Extension>
		Public Function ToNumberString(ByVal value As Decimal, Optional ByVal decimals As Integer = 0) As String
			Return value.ToString(FormatSpec("N", decimals), CultureInfo.CurrentCulture)
		End Function

		<Extension>
		Public Function ToNumberString(ByVal value As Double, Optional ByVal decimals As Integer = 0) As String
			Return value.ToString(FormatSpec("N", decimals), CultureInfo.CurrentCulture)
		End Function

		<Extension>
		Public Function ToNumberString(ByVal value As Long, Optional ByVal decimals As Integer = 0) As String
			Return CDec(value).ToNumberString(decimals)
		End Function

		<Extension>
		Public Function ToNumberString(ByVal value As Integer, Optional ByVal decimals As Integer = 0) As String
			Return CDec(value).ToNumberString(decimals)
		End Function

		<Extension>
		Public Function ToNumberString(ByVal value As Short, Optional ByVal decimals As Integer = 0) As String
			Return CDec(value).ToNumberString(decimals)
		End Function

		<Extension>
		Public Function ToNumberString(ByVal value As Byte, Optional ByVal decimals As Integer = 0) As String
			Return CDec(value).ToNumberString(decimals)
		End Function

		''' <summary>
		''' The number or date formatted with a custom format and the invariant culture.
		''' </summary>
		<Extension>
		Public Function ToCustomString(Of T As IFormattable)(ByVal value As T, ByVal format As String) As String
			Return value.ToString(format, CultureInfo.InvariantCulture)
		End Function

		''' <summary>
		''' Converts a date stored by Oracle as a Julian day number (the "J" format: 2451545 is
		''' 2000-01-01) to a Date. With zeroIsMinValue, a value of 0 or less (no date) gives
		''' Date.MinValue; otherwise such a value throws ArgumentOutOfRangeException.
		''' </summary>
		<Extension>
		Public Function ToOracleDate(ByVal value As Integer, Optional ByVal zeroIsMinValue As Boolean = True) As Date
			If value <= 0 AndAlso zeroIsMinValue Then Return Date.MinValue
			If value < JulianDayOfDateMinValue Then
				Throw New ArgumentOutOfRangeException(NameOf(value), value, "Le nombre n'est pas un jour julien valide.")
			End If
			Return Date.MinValue.AddDays(value - JulianDayOfDateMinValue)
		End Function

		''' <summary>
		''' The number in Roman numerals, so 14 gives "XIV"; empty for zero or less.
		''' </summary>
		<Extension>
		Public Function ToChiffresRomains(ByVal value As Integer) As String
			Dim valeurs() As Integer = {1000, 900, 500, 400, 100, 90, 50, 40, 10, 9, 5, 4, 1}
			Dim chiffres() As String = {"M", "CM", "D", "CD", "C", "XC", "L", "XL", "X", "IX", "V", "IV", "I"}
			Dim result As New Text.StringBuilder()
			For i As Integer = 0 To valeurs.Length - 1
				Do While value >= valeurs(i)
					result.Append(chiffres(i))
					value -= valeurs(i)
				Loop
			Next
			Return result.ToString()
		End Function

		''' <summary>
		''' The amount as shown to the user: current culture with its currency symbol and the given
		''' count of decimals (2 by default), so 1234.5 gives "1 234,50 €" in French.
		''' </summary>
		<Extension>
		Public Function ToCurrencyString(ByVal value As Decimal, Optional ByVal decimals As Integer = 2) As String
			Return value.ToString(FormatSpec("C", decimals), CultureInfo.CurrentCulture)
		End Function

		<Extension>
		Public Function ToCurrencyString(ByVal value As Double, Optional ByVal decimals As Integer = 2) As String
			Return value.ToString(FormatSpec("C", decimals), CultureInfo.CurrentCulture)
		End Function

		''' <summary>
		''' A rate given as a fraction written as a percentage, "." as separator: 0.2 with 2 gives
		''' "20.00 %".
		''' </summary>
		<Extension>
		Public Function ToPourcentString(ByVal value As Decimal, Optional ByVal decimals As Integer = 2) As String
			Return value.ToString(FormatSpec("P", decimals), CultureInfo.InvariantCulture)
		End Function

		<Extension>
		Public Function ToPourcentString(ByVal value As Single, Optional ByVal decimals As Integer = 2) As String
			Return CDec(value).ToPourcentString(decimals)
		End Function

		''' <summary>
		''' The amount rounded to the given count of decimals, halves away from zero (2.345 with 2
		''' gives 2.35).
		''' </summary>
		<Extension>
		Public Function Arrondi(ByVal value As Decimal, ByVal decimals As Integer) As Decimal
			Return Math.Round(value, decimals, MidpointRounding.AwayFromZero)
		End Function

		''' <summary>A standard numeric format such as "N2": the format letter followed by the count.</summary>
		Private Function FormatSpec(ByVal letter As String, ByVal count As Integer) As String
			Return letter & count.ToString(CultureInfo.InvariantCulture)
		End Function

		''' <summary>
		''' The number with the given count of decimals, "." as separator and no group separator
		''' (1234.5 with 2 gives "1234.50").
		''' </summary>
		<Extension>
		Public Function ToNumberInvariantStringWithoutThousandSeparator(ByVal value As Decimal, ByVal decimals As Integer) As String
			Return value.ToNumberInvariantString(decimals)
		End Function

	End Module

End Namespace
