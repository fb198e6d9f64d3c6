Namespace Lordaren.Bellemex.Objets
	''' <summary>Enumère les valeurs possibles pour les adresses Bellemex.</summary>
	Public Enum BellemexAdresseType
		''' <summary>Adresse non définie (erreur)</summary>
		NonDefini

		''' <summary>
		''' Correspond à l'adresse de l'Etablissement principale (siège)
		''' </summary>
		Juridique = 1

		''' <summary>
		''' Correspond à l'adresse de l'Etablissement de correspondance (si elle existe)
		''' </summary>
		Correspondance = 2

		''' <summary>
		''' Correspond à l'adresse d'un Etablissement de facturation
		''' </summary>
		Facturation = 3

		''' <summary>
		''' Correspond à l'adresse d'un Etablissement de livraison
		''' </summary>
		Livraison = 4
	End Enum
End Namespace
