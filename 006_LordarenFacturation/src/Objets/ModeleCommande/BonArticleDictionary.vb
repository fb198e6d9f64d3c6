' Collects a group's articles, sorted and keyed by article rank, so enumeration runs in ascending
' rank order and a rank cannot appear twice.
Imports System
Imports GallaTor.Extensions

Namespace Objets.ModeleCommande
Public NotInheritable Class BonArticleDictionary : Inherits System.Collections.Generic.SortedDictionary(Of Integer, BonArticle)

#Region "  Mof  "

	Public Sub New()
		MyBase.New()
	End Sub

#End Region

	Public Overloads Sub Add(ByVal value As BonArticle)
		If value Is Nothing Then Throw New ArgumentNullException("value")

		' A repeated rank is rejected with a message naming the order, the group and the article
		' rank.
		If MyBase.ContainsKey(value.Rang) Then _
		  Throw New InvalidOperationException("Le bon {0} contient plus d'une fois au sein du groupe de rang n°{1} un article de rang {2}".ToFormatInvariant(value.BonUniqueId, value.RangGroupe, value.Rang))

		MyBase.Add(value.Rang, value)
	End Sub

End Class
End Namespace
