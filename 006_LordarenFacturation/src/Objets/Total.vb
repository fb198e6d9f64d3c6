' Running total that counts the totals added to it and sums their quantities on top of the base
' amounts.
Namespace Objets

  <System.Serializable()> _
  Public NotInheritable Class Total
    Inherits BaseMontant(Of Total)

    Public Sub New()
      MyBase.New()
      Me.NombreArticles = 0
      Me.Quantite = 0D
    End Sub

    ''' <summary>
    ''' Counts calls, not the added total's own NombreArticles: adding totals with Quantite 2.5 and
    ''' 1 gives 2 and 3.5.
    ''' </summary>
    Public Overrides Sub Add(ByVal elt As Total)
      If (elt Is Nothing) Then Throw New ArgumentNullException("elt")
      Dim eltToAdd As Total = elt
      MyBase.Add(elt)
      Me.NombreArticles += 1
      Me.Quantite += eltToAdd.Quantite
      eltToAdd = Nothing
    End Sub

    Public Property NombreArticles() As Integer
    Public Property Quantite() As Decimal

  End Class

End Namespace
