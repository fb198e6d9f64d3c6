Namespace Elevage

	Public Module GaldeNiaGlobals
		''' <summary>
		''' Organisme code returned by both GaldeNia groups. The SEPA template file name
		''' also starts with this text.
		''' </summary>
		Public ReadOnly ServiceElevageSyroren As String = "CAIAE"
	End Module
End Namespace
