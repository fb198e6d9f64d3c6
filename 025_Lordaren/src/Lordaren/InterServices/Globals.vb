Namespace Lordaren.InterServices
	''' <summary>
	''' Const values are compiled into the assemblies that reference them, so those assemblies must
	''' be rebuilt after a change.
	''' </summary>
	Public Module Globals
		' Informations relatives à l'InterServices
		Public Const InterServicesDatabaseVersion As Integer = 186 'Version de mise à jour cible de la base de données

		Public Const DatabaseVersionPropertyName As String = "DB_Version" 'Nom de la propriété décrivant la version actuelle de la base de données
		Public Const DatabaseUpdateDatePropertyName As String = "DtMaj_Version" 'Nom de la cible de la propriété décrivant la date de mise à jour
	End Module
End Namespace
