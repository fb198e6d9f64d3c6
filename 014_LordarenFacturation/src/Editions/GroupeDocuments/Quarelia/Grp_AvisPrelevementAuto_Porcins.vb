' Direct-debit notice group for pigs. All of its documents and settings come from
' Grp_BaseAvisPrelevementAuto, apart from the model code and the title returned here.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia

	Friend NotInheritable Class Grp_AvisPrelevementAuto_Porcins : Inherits Grp_BaseAvisPrelevementAuto
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub
		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 22102
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Avis de prélèvement - Porcins"
			End Get
		End Property
	End Class
End Namespace
