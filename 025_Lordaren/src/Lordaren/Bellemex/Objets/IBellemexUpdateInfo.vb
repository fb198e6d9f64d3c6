Namespace Lordaren.Bellemex.Objets
	''' <summary>
	''' Fournit les propriétés qui doivent être implémentées par toute entité bellemex
	''' dont les informations de mise à jour sont disponibles.
	''' </summary>
	Public Interface IBellemexUpdateInfo

		''' <summary>
		''' Retourne la date de création de l'entité.
		''' </summary>
		ReadOnly Property DateCreation() As Date

		''' <summary>
		''' Retourne le code utilisateur qui a créer l'entité.
		''' </summary>
		ReadOnly Property CodeUserCreation() As String

		''' <summary>
		''' Retourne le nom de l'utilisateur qui a créer l'entité.
		''' </summary>
		ReadOnly Property UserCreation() As String

		''' <summary>Retourne l'acteur qui a créer l'entité.</summary>
		ReadOnly Property ActeurCreation() As Acteur

		''' <summary>
		''' Retourne la date de la dernière modification de l'entité.
		''' </summary>
		ReadOnly Property DateModification() As Date

		''' <summary>
		''' Retourne le code de l'utilisateur qui a modifié l'entité.
		''' </summary>
		ReadOnly Property CodeUserModification() As String

		''' <summary>
		''' Retourne le nom de l'utilisateur qui a modifié l'entité.
		''' </summary>
		ReadOnly Property UserModification() As String

		''' <summary>Retourne l'acteur qui a modifié l'entité.</summary>
		ReadOnly Property ActeurModification() As Acteur

	End Interface
End Namespace
