' Collects an order form's article groups, keyed and sorted by group rank, and rejects null groups
' and repeated ranks.
Imports System
Imports GallaTor.Extensions

Namespace Objets.ModeleCommande
Public NotInheritable Class BonGroupeArticleDictionary : Inherits System.Collections.Generic.SortedDictionary(Of Integer, BonGroupeArticle)

#Region "  Constructeurs  "

	Public Sub New()
		MyBase.New()
	End Sub

#End Region

    Public Overloads Sub Add(ByVal value As BonGroupeArticle)
        If value Is Nothing Then Throw New ArgumentNullException("value")

        If MyBase.ContainsKey(value.Rang) Then
            Throw New InvalidOperationException("Le bon {0} contient plus d'une fois un groupe de rang {1}".ToFormatInvariant(value.BonUniqueId, value.Rang))
        End If

        ' The group's own rank becomes the key, so callers pass only the group.
        MyBase.Add(value.Rang, value)
    End Sub

End Class
End Namespace
