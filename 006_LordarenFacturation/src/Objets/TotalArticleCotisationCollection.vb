' Builds a collection of per-article totals. It starts either from ready-made
' TotalArticleCotisation items or by aggregating the selected articles of a set of cotisations.
' The aggregating NewInstance does all its work in one LINQ query and adds one item per group.
Imports System.Runtime.Serialization
Namespace Objets

  <System.Serializable()> _
  Public NotInheritable Class TotalArticleCotisationCollection
    Inherits GallaTor.Objets.Core.BaseGenericCollection(Of TotalArticleCotisation)

#Region " Constructeurs "

    Private Sub New()
      MyBase.New()
    End Sub

#Region " Sérialisation "

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#End Region ' Constructeurs 

#Region " Méthodes Partagées "

    Public Shared Overloads Function NewInstance() As TotalArticleCotisationCollection
      Return (New TotalArticleCotisationCollection())
    End Function
    ''' <summary>
    ''' Seeds the collection through the base class's InitializeCollection.
    ''' </summary>
    Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of TotalArticleCotisation)) As TotalArticleCotisationCollection
      Dim toReturn As New TotalArticleCotisationCollection()
      toReturn.InitializeCollection(queryResult)
      Return (toReturn)
    End Function
    Public Shared Overloads Function NewInstance(ByVal cotis As IEnumerable(Of Cotisation)) As TotalArticleCotisationCollection
      If (cotis Is Nothing) Then Throw New ArgumentNullException("cotis")
      Dim toReturn As New TotalArticleCotisationCollection()
      ' Flattens each cotisation's ArticlesTous values, keeps the selected articles and groups
      ' them by article id, counting mode and tariff code. Count gives the number of grouped
      ' entries, and the sums add NombreElement and the Net amounts. Example: three cotisations
      ' each selecting article 5, mode M, tariff 2, with HT of 10, 20 and 30, give one item with
      ' NbCotis 3 and TotalHT 60. An empty input gives an empty collection.
      Dim totalArticles = (From cot As Cotisation In cotis _
                           From art As CotisationArticle In cot.ArticlesTous.Values _
                           Where (art.Selectionne) _
                           Group cot, art By IdArt = art.IdArticle, ModeDecompte = art.CodeModeDecompte, IdTarif = art.CodeTarifArticle Into NbCotis = Count(), TotalNb = Sum(art.NombreElement), TotalHT = Sum(art.Net.HT), TotalTva = Sum(art.Net.Tva), TotalTtc = Sum(art.Net.Ttc) _
                           Select IdArt, ModeDecompte, IdTarif, NbCotis, TotalNb, TotalHT, TotalTva, TotalTtc)
      For Each TotalArt In totalArticles
        toReturn.Add(New TotalArticleCotisation(TotalArt.IdArt, TotalArt.ModeDecompte, TotalArt.IdTarif, TotalArt.NbCotis, TotalArt.TotalNb, TotalArt.TotalHT, TotalArt.TotalTva, TotalArt.TotalTtc))
      Next TotalArt
      Return (toReturn)
    End Function

#End Region ' Méthodes Partagées

  End Class


End Namespace
