' Direct-debit notice group for DNA analyses. It inherits the two notice documents and the
' 2009–2013 range from Grp_BaseAvisPrelevementAuto, and adds only a model code and a title.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia

	Friend NotInheritable Class Grp_AvisPrelevementAuto_AnalysesAdn : Inherits Grp_BaseAvisPrelevementAuto
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 21105
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Avis de prélèvement - Analyses ADN"
			End Get
		End Property
	End Class
End Namespace
