Namespace Lordaren.InterServices.Objets
	''' <summary>Fournit les propriétés d'une entité rattachée à un organisme.</summary>
	Public Interface IOrganisme

		''' <summary>Retourne ou définit l'organisme.</summary>
		Property Organisme() As Organisme

		''' <summary>Retourne ou définit le code de l'organisme.</summary>
		Property CodeOrganisme() As String

		''' <summary>Retourne le nom court de l'organisme.</summary>
		ReadOnly Property LibelleOrganismeNomCourt() As String

		''' <summary>Retourne le nom long de l'organisme.</summary>
		ReadOnly Property LibelleOrganismeNomLong() As String

	End Interface
End Namespace
