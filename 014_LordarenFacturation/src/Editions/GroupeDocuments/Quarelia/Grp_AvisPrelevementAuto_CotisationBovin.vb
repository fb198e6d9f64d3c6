' Direct-debit notice group for cattle contributions. It derives from
' Grp_Cotisation_BaseAvisPrelevementAuto, not from Grp_BaseAvisPrelevementAuto, and adds only its
' model code and title.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia

	Friend NotInheritable Class Grp_AvisPrelevementAuto_CotisationBovin : Inherits Grp_Cotisation_BaseAvisPrelevementAuto
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 20105
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Avis de prélèvement - Cotisation Bovins"
			End Get
		End Property
	End Class
End Namespace
