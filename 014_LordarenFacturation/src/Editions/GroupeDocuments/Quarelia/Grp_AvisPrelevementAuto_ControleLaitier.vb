' Direct-debit notice group for milk recording. The base class adds both notice documents and
' fixes the years and the owner, and this class supplies only the model code and title.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia

	Friend NotInheritable Class Grp_AvisPrelevementAuto_ControleLaitier : Inherits Grp_BaseAvisPrelevementAuto
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 24104
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Avis de prélèvement - Contrôle Laitier"
			End Get
		End Property
	End Class
End Namespace
