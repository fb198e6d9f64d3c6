Namespace Lordaren.Bellemex.Objets
	''' <summary>Enumère les différentes tables Bellemex.</summary>
	Public Enum BellemexTableType
		''' <summary>Table non définie.</summary>
		NonDefini

		''' <summary>Table des entreprises.</summary>
		Entreprise

		''' <summary>Table des établissements.</summary>
		Etablissement

		''' <summary>Table des lieux géographiques.</summary>
		LieuGeographique
	End Enum
End Namespace
