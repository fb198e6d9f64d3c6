Namespace GallaTor.Objets.Security

	''' <summary>
	''' A right granted to a profile, with its six permission flags.
	''' </summary>
	Public Interface IDroitAffecte
		Property Acces As Boolean
		Property Visualisation As Boolean
		Property Execution As Boolean
		Property Ajout As Boolean
		Property Modification As Boolean
		Property Suppression As Boolean
	End Interface

End Namespace
