Namespace Elevage

	Public Module GaldeNiaGlobals
		''' <summary>
		''' Organisme code returned by both GaldeNia groups. The SEPA template file name
		''' also starts with this text.
		''' </summary>
		Public ReadOnly ServiceElevageSyroren As String = "CAIAE"

		''' <summary>
		''' The same organisme under the name GestIpg's menu reads (the CAIA breeding service).
		''' </summary>
		Public ReadOnly ServiceElevageCaia As String = ServiceElevageSyroren
	End Module
End Namespace
