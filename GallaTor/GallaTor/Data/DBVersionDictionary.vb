Namespace GallaTor.Data

	''' <summary>
	''' Versions actuelles des bases, par identifiant de base (sans tenir compte de la casse). Les
	''' upgraders y lisent les versions des bases voisines que leurs étapes demandent.
	''' </summary>
	Public NotInheritable Class DBVersionDictionary
		Inherits Dictionary(Of String, DBVersion)

		Public Sub New()
			MyBase.New(StringComparer.OrdinalIgnoreCase)
		End Sub

	End Class

End Namespace
