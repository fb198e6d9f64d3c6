Namespace Lordaren.InterServices.Objets
	''' <summary>Décrit les paramètres caractéristiques de la fonction de chargement d'un tiers.</summary>
	Public Delegate Function LoadTiersFunc(ByVal numeroTiers As IdentifiantTiers, ByVal dtRech As Date, ByVal numDetenteur As String) As Tiers
End Namespace
