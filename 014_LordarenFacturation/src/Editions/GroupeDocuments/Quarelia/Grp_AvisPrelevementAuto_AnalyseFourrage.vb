' Direct-debit notice group for forage analyses. It keeps the base's two notice documents, the
' years 2009 to 2013 and the hidden listing, and sets only its model code and title.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia

	Friend NotInheritable Class Grp_AvisPrelevementAuto_AnalyseFourrage : Inherits Grp_BaseAvisPrelevementAuto
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 20106
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Avis de prélèvement - Analyses fourrage"
			End Get
		End Property
	End Class
End Namespace
