Namespace GallaTor.Config

	''' <summary>
	''' Mode in which a program runs. PreProduction and PreProd are other names of TESTEUR: the
	''' pre-production (tester) publication.
	''' </summary>
	Public Enum ModeExecProg
		''' <summary>Production publication.</summary>
		NORMAL = 0
		''' <summary>Pre-production publication, used by the testers.</summary>
		TESTEUR = 1
		''' <summary>Same value as TESTEUR.</summary>
		PreProduction = TESTEUR
		''' <summary>Same value as TESTEUR.</summary>
		PreProd = TESTEUR
	End Enum

End Namespace
