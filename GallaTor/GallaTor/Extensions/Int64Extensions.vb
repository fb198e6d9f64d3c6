Imports System.Runtime.CompilerServices

Namespace GallaTor.Extensions

	''' <summary>
	''' Extensions on Long, for the callers that import or name this module.
	''' </summary>
	Public Module Int64Extensions

		''' <summary>
		''' The number formatted with a custom format and the invariant culture, as
		''' <see cref="NumberExtensions.ToCustomString"/>.
		''' </summary>
		<Extension>
		Public Function ToCustomString(ByVal value As Long, ByVal format As String) As String
			Return NumberExtensions.ToCustomString(value, format)
		End Function

	End Module

End Namespace
