Namespace GallaTor.DesignPatterns.Mvvm.Model
	''' <summary>Énumère les différents types de messages en provenance des objets modèles de validation.</summary>
	Public Enum ModelValidatorMessageType
		''' <summary>Message suite à une validation réussie.</summary>
		Passed
		''' <summary>Message suite à une validation où les données sont incomplètes.</summary>
		Incomplete
		''' <summary>Message suite à une validation où les données sont incorrectes.</summary>
		NonValid
	End Enum
End Namespace
