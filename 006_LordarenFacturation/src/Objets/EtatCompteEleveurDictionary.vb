' Groups account states by organisation code and merges entries that share a code with the
' EtatCompteEleveur + operator.
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Objets.Core

Namespace Objets

	''' <summary>Cette class represente des EtatCompteEleveur indexés par code Organisme.</summary>
	<Serializable()> _
	Public NotInheritable Class EtatCompteEleveurDictionary : Inherits Dictionary(Of String, EtatCompteEleveur)

		Public Sub New()
			MyBase.New()
		End Sub
		''' <summary>
		''' The first state seen for a code is stored as is, and later states with that code are
		''' added into it. That input instance is therefore changed by the merge.
		''' </summary>
		Public Sub New(ByVal queryResult As IEnumerable(Of EtatCompteEleveur))
			MyBase.New()
			If queryResult Is Nothing Then Throw New ArgumentNullException("queryResult")
			For Each etat As EtatCompteEleveur In queryResult
				If ContainsKey(etat.CodeOrganisme) Then
					' += stores back the result of +, which is the already stored instance after
					' its update.
					Me(etat.CodeOrganisme) += etat
				Else
					Add(etat.CodeOrganisme, etat)
				End If
			Next etat
		End Sub
		''' <summary>
		''' The first invoice for a code starts a new state, and later invoices with that code are
		''' folded into it.
		''' </summary>
		Public Sub New(ByVal queryResult As IEnumerable(Of VisuFacture))
			MyBase.New()
			If queryResult Is Nothing Then Throw New ArgumentNullException("queryResult")
			For Each fact As VisuFacture In queryResult
				If ContainsKey(fact.CodeOrganisme) Then
					Me(fact.CodeOrganisme) += fact
				Else
					Add(fact.CodeOrganisme, New EtatCompteEleveur(fact))
				End If
			Next fact
		End Sub
		''' <summary>
		''' Same grouping for Facture; each invoice goes through RecalculTotaux when converted.
		''' </summary>
		Public Sub New(ByVal queryResult As IEnumerable(Of Facture))
			MyBase.New()
			If queryResult Is Nothing Then Throw New ArgumentNullException("queryResult")
			For Each fact As Facture In queryResult
				If ContainsKey(fact.CodeOrganisme) Then
					Me(fact.CodeOrganisme) += fact
				Else
					Add(fact.CodeOrganisme, New EtatCompteEleveur(fact))
				End If
			Next fact
		End Sub

		''' <summary>Constructeur spécial pour la serialisation.</summary>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		''' <summary>Cette procedure permet de serializer les informations de cet objet.</summary>
		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub


	End Class

End Namespace
