' Direct-debit notice group for sheep growth monitoring. It reuses the base's notice and
' remittance documents and its 2009–2013 years, and overrides only the model code and the title.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia

	Friend NotInheritable Class Grp_AvisPrelevementAuto_ControleCroissanceOvins : Inherits Grp_BaseAvisPrelevementAuto
		Public Sub New(ByVal annee As Annee)
			MyBase.New(annee)
		End Sub

		Public Overrides ReadOnly Property CodeModele() As Integer
			Get
				Return 21106
			End Get
		End Property
		Public Overrides ReadOnly Property Titre() As String
			Get
				Return "Avis de prélèvement - Contrôle de croissance Ovins"
			End Get
		End Property
	End Class
End Namespace
