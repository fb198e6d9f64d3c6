' Direct-debit notice group for cattle. All of its documents and settings come from
' Grp_BaseAvisPrelevementAuto, and it supplies only its own model code and title.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia

	Friend NotInheritable Class Grp_AvisPrelevementAuto_Bovin : Inherits Grp_BaseAvisPrelevementAuto
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 20104
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Avis de prélèvement - Bovins"
			End Get
		End Property
	End Class
End Namespace
