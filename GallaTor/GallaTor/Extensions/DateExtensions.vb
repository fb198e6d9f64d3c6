Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace GallaTor.Extensions

	''' <summary>
	''' Extensions on Date and TimeSpan.
	''' </summary>
	Public Module DateExtensions

		''' <summary>
		''' The date formatted with a custom format and the invariant culture ("ddMMyyyy").
		''' </summary>
		<Extension>
		Public Function ToCustomString(ByVal value As Date, ByVal format As String) As String
			Return value.ToString(format, CultureInfo.InvariantCulture)
		End Function

		''' <summary>
		''' A duration as "hh:mm:ss", preceded by the days when there are any ("2j 03:04:05").
		''' </summary>
		<Extension>
		Public Function ToDurationString(ByVal value As TimeSpan) As String
			Dim time As String = String.Format(CultureInfo.InvariantCulture, "{0:00}:{1:00}:{2:00}", value.Hours, value.Minutes, value.Seconds)
			Return If(value.Days > 0, value.Days.ToString(CultureInfo.InvariantCulture) & "j " & time, time)
		End Function

	End Module

End Namespace
