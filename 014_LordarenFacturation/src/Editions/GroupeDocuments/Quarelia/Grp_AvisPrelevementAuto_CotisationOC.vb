' Direct-debit notice group for sheep and goat contributions. Like the cattle contribution group,
' it derives from Grp_Cotisation_BaseAvisPrelevementAuto and supplies only a model code and title.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia

	Friend NotInheritable Class Grp_AvisPrelevementAuto_CotisationOC : Inherits Grp_Cotisation_BaseAvisPrelevementAuto
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 21104
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Avis de prélèvement - Cotisation Ovins/Caprins"
			End Get
		End Property
	End Class
End Namespace
