Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace GallaTor.Extensions

	''' <summary>
	''' Extensions on TimeSpan (dates take NumberExtensions.ToCustomString).
	''' </summary>
	Public Module DateExtensions

		''' <summary>
		''' True when the date carries a time of day (other than midnight).
		''' </summary>
		<Extension>
		Public Function HasTime(ByVal value As Date) As Boolean
			Return value.TimeOfDay <> TimeSpan.Zero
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
