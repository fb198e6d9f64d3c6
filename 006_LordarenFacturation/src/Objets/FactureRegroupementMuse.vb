' Builds a grouping invoice from an existing Facture and merges more invoices into it. The
' constructor copies the header fields and a copy of each article. The + operator folds another
' invoice's articles in: it adds up the quantities of articles that share a tariff id, appends
' copies of the others, then recalculates the totals. The instance reports DataState.None and
' compares by its database primary key.
Imports GallaTor.Extensions.StringExtensions
Imports GallaTor.Objets.Core

Imports Lordaren.Core.Objets.References

Imports Lordaren.InterServices.Objets

Imports Lordaren.Facturation.Core.ConditionsLocalesExtensions

Namespace Objets
	<Serializable()> _
	Friend NotInheritable Class FactureRegroupementMuse
		Inherits Facture
		Implements ICopyable(Of FactureRegroupementMuse)

#Region " Constructeurs "

		Private Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Copies the header of fact. OrigineCreation is set to "A" rather than copied. Each
		''' article is added as a copy, so later quantity merges through + leave fact's own articles
		''' untouched.
		''' </summary>
		Public Sub New(ByVal fact As Facture)
			MyBase.New()
			If fact Is Nothing Then Throw New ArgumentNullException("fact")

			With fact
				Me.NumeroTiers = .NumeroTiers
				Me.Prestation = .Prestation
				Me.Annee = .Annee
				Me.Organisme = .Organisme
				Me.OrigineCreation = "A"
				Me.SetDateValeur(.DateValeur)
				Me.TypeFacture = .TypeFacture
				Me.AnneeMoisCL = .AnneeMoisCL

				Me.Observations = .Observations

				'Ajout des articles
				For Each art As Article In .Articles
					Me.Articles.Add(art.Copy)
				Next
			End With

		End Sub

		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()> Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		Public Shadows Function Copy() As FactureRegroupementMuse Implements ICopyable(Of FactureRegroupementMuse).Copy
			Return DirectCast(MyBase.CopyCore(), FactureRegroupementMuse)
		End Function

#End Region

#Region " Members "

		''' <summary>
		''' Reports None for every instance, whatever has been changed on it.
		''' </summary>
		Public Overrides ReadOnly Property DataState() As DataState
			Get
				Return DataState.None
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Facture Regroupement Muse"
			End Get
		End Property

#End Region

#Region " Surcharges "

		''' <summary>
		''' True only for an object of exactly the same runtime type with the same non-zero primary
		''' key. An instance whose key is 0 is never equal to anything, not even to itself.
		''' </summary>
		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			Dim fact As Facture = TryCast(obj, Facture)
			If obj Is Nothing Then Return False
			If Not Object.Equals(Me.[GetType](), obj.[GetType]()) Then Return False

			Dim keyMe As Integer = DirectCast(DatabasePrimaryKeyValue, Integer)
			If keyMe = 0 Then Return False
			Return keyMe = fact.IdFacture
		End Function

		Public Overrides Function GetHashCode() As Integer
			Return CInt(DatabasePrimaryKeyValue)
		End Function

		Public Shared Operator =(ByVal fact1 As FactureRegroupementMuse, ByVal fact2 As FactureRegroupementMuse) As Boolean
			' A Nothing left operand is equal only to Nothing.
			If fact1 Is Nothing Then
				Return fact2 Is Nothing
			Else
				Return Object.Equals(fact1, fact2)
			End If
		End Operator

		Public Shared Operator <>(ByVal fact1 As FactureRegroupementMuse, ByVal fact2 As FactureRegroupementMuse) As Boolean
			If fact1 Is Nothing Then
				Return fact2 IsNot Nothing
			Else
				Return Not Object.Equals(fact1, fact2)
			End If
		End Operator

		''' <summary>
		''' Merges obj2 into obj1. The result is obj1 itself, so the left operand is changed in
		''' place and returned. Example: obj1 holds tariff 7 with 2 elements; obj2 holds tariff 7
		''' with 3 and tariff 9 with 1. obj1 ends with tariff 7 at 5 and a copy of tariff 9 at 1.
		''' </summary>
		Public Shared Operator +(ByVal obj1 As FactureRegroupementMuse, ByVal obj2 As Facture) As FactureRegroupementMuse
			If obj1 Is Nothing Then Throw New ArgumentNullException("obj1")
			If obj2 Is Nothing Then Throw New ArgumentNullException("obj2")

			Dim result As FactureRegroupementMuse = obj1

			For Each afact As Article In obj2.Articles
				Dim existArt As Boolean = False

				For Each rart As Article In result.Articles
					If rart.TarifArticle.IdTarifArticle = afact.TarifArticle.IdTarifArticle Then
						rart.NombreElement += afact.NombreElement

						existArt = True
						Exit For
					End If
				Next

				If Not existArt Then result.Articles.Add(afact.Copy())
			Next

			' Totals are recomputed once, after every article of obj2 has been merged.
			result.RecalculTotaux()

			Return result
		End Operator

#End Region

	End Class
End Namespace
