Imports GallaTor.Objets.References

Namespace Editions.Publipostages.GdsQuarelia
	''' <summary>
	''' Cheque-return letter of the GdsQuarelia dues: the Quarelia letter (one at a time, as a
	''' reminder, or waiting for the answer) printed with the Grp_CourrierRenvoiChequeGdsQuarelia group.
	''' </summary>
	Public NotInheritable Class LettreRenvoiChequeGdsQuarelia
		Inherits Quarelia.LettreRenvoiChequeQuarelia

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)
			MyBase.New(New Editions.GroupeDocuments.GdsQuarelia.Grp_CourrierRenvoiChequeGdsQuarelia(annee))
		End Sub

	End Class
End Namespace
