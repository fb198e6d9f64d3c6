' Summarises invoices per organisation code into counts and sums, split into pending, paid, unpaid
' and cancelled. Each constructor turns one invoice (a VisuFacture or a Facture) into a state in
' which at most one count is 1. The + operators fold further states or invoices into an existing
' state with the same organisation code, and they change that left-hand instance in place. Fields
' pass through the fast serializer in a fixed order, and equality compares every field.
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets

Namespace Objets

	''' <summary>Cette class represente l'état de compte Facture d'un adhérent au niveau d'un organisme.</summary>
	<Serializable()> _
	Public NotInheritable Class EtatCompteEleveur : Inherits SerializableObject : Implements ICopyable(Of EtatCompteEleveur)

		''' <summary>
		''' Set only at construction or deserialization. The + operators refuse to combine states
		''' whose codes differ, and EtatCompteEleveurDictionary uses it as the key.
		''' </summary>
		Private _CdOrganisme As String
		Private _NombreFactureAttente As Integer
		Private _NombreFacturePaye As Integer
		Private _NombreFactureImpaye As Integer
		Private _NombreFactureAnnule As Integer
		Private _SommeAttente As Decimal
		Private _SommePaye As Decimal
		Private _SommeImpaye As Decimal
		Private _SommeAnnule As Decimal

		''' <summary>
		''' Maps the invoice state to one bucket. Transmis counts as pending and Gratuit counts as
		''' paid. An unpaid invoice books its remaining amount as unpaid and its already paid part
		''' as paid. Decimal.Round rounds halves to even, so 10.125 becomes 10.12. Any state not
		''' listed leaves every count and sum at zero.
		''' </summary>
		Public Sub New(ByVal fact As VisuFacture)
			If fact Is Nothing Then Throw New ArgumentNullException("fact")
			_CdOrganisme = fact.CodeOrganisme
			NombreFactureAttente = 0
			NombreFacturePaye = 0
			NombreFactureImpaye = 0
			NombreFactureAnnule = 0
			SommeAttente = Decimal.Zero
			SommePaye = Decimal.Zero
			SommeImpaye = Decimal.Zero
			SommeAnnule = Decimal.Zero
			Select Case fact.Etat
				Case Etatfacture.Annule
					SommeAnnule = decimal.Round(fact.TotalTtc, 2)
					NombreFactureAnnule = 1
				Case Etatfacture.Attente
					SommeAttente = decimal.Round(fact.TotalTtc, 2)
					NombreFactureAttente = 1
				Case Etatfacture.Impaye
					' Example: TotalPaye 30.00 and ResteAPayer 70.00 give SommePaye 30.00 and
					' SommeImpaye 70.00, while only NombreFactureImpaye is 1. The paid part is
					' therefore summed without adding a paid count.
					SommeImpaye = decimal.Round(fact.ResteAPayer, 2)
					SommePaye = decimal.Round(fact.TotalPaye, 2)
					NombreFactureImpaye = 1
				Case Etatfacture.Paye, Etatfacture.Gratuit
					SommePaye = decimal.Round(fact.TotalTtc, 2)
					NombreFacturePaye = 1
				Case Etatfacture.Transmis
					SommeAttente = decimal.Round(fact.TotalTtc, 2)
					NombreFactureAttente = 1
			End Select
		End Sub

		''' <summary>
		''' Same bucket rules as the VisuFacture constructor, but amounts come from MontantTotal,
		''' RestePayer and TotalPaye.
		''' </summary>
		Public Sub New(ByVal fact As Facture)
			If fact Is Nothing Then Throw New ArgumentNullException("fact")
			_CdOrganisme = fact.CodeOrganisme
			NombreFactureAttente = 0
			NombreFacturePaye = 0
			NombreFactureImpaye = 0
			NombreFactureAnnule = 0
			SommeAttente = Decimal.Zero
			SommePaye = Decimal.Zero
			SommeImpaye = Decimal.Zero
			SommeAnnule = Decimal.Zero
			' RecalculTotaux is called on the caller's invoice before any total is read, so the
			' sums below are taken after that recomputation.
			fact.RecalculTotaux()
			Select Case fact.Etat
				Case Etatfacture.Annule
					SommeAnnule = decimal.Round(fact.MontantTotal, 2)
					NombreFactureAnnule = 1
				Case Etatfacture.Attente
					SommeAttente = decimal.Round(fact.MontantTotal, 2)
					NombreFactureAttente = 1
				Case Etatfacture.Impaye
					SommeImpaye = decimal.Round(fact.RestePayer, 2)
					SommePaye = decimal.Round(fact.TotalPaye, 2)
					NombreFactureImpaye = 1
				Case Etatfacture.Paye, Etatfacture.Gratuit
					SommePaye = decimal.Round(fact.MontantTotal, 2)
					NombreFacturePaye = 1
				Case Etatfacture.Transmis
					SommeAttente = decimal.Round(fact.MontantTotal, 2)
					NombreFactureAttente = 1
			End Select
		End Sub

		''' <summary>Constructeur spécial pour la serialisation.</summary>
		''' <param name="info">L'objet <see cref="SerializationInfo"/> qui contient l'information sérialisée associée avec cet Facture.</param>
		''' <param name="context">L'objet <see cref="StreamingContext"/> qui contient la source et la destination contextuelle associée avec cet Facture.</param>
		''' <remarks>Attention, le mécanisme de serialisation binaire de .net ne fonctionne pas correctement lorsque l'objet contient une réference
		''' sur lui même ou que deux attributs font reférance sur la même instance. Pour les objets simples s'est à nous d'implementer ISerializable pour palier à ce problème.</remarks>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		''' <summary>Cette procedure permet de serializer les informations de cet Facture.</summary>
		''' <param name="info">L'information qui doit être serializée.</param>
		''' <param name="context">Information contextuelle du flux.</param>
		''' <remarks>Attention, utiliser une methode Friend pour la serialisation de l'objet ne marchera pas, il faut que se soit une methode public.</remarks>
		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Writes the base data first, then the code, the four counts and the four sums.
		''' InternalDeserializeOwnedData reads them back in exactly this order and with matching
		''' types, so adding or moving a field means changing both methods together.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
			If writer Is Nothing Then Throw New ArgumentNullException("writer")
			MyBase.InternalSerializeOwnedData(writer, context)
			writer.WriteOptimized(_CdOrganisme)
			writer.WriteOptimized(NombreFactureAttente)
			writer.WriteOptimized(NombreFacturePaye)
			writer.WriteOptimized(NombreFactureImpaye)
			writer.WriteOptimized(NombreFactureAnnule)
			writer.WriteOptimized(SommeAttente)
			writer.WriteOptimized(SommePaye)
			writer.WriteOptimized(SommeImpaye)
			writer.WriteOptimized(SommeAnnule)
		End Sub
		''' <summary>
		''' Mirrors InternalSerializeOwnedData. Each read must line up with the write at the same
		''' position, or every later value is decoded from the wrong data.
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
			If reader Is Nothing Then Throw New ArgumentNullException("reader")
			MyBase.InternalDeserializeOwnedData(reader, context)
			With reader
				_CdOrganisme = .ReadOptimizedString()
				NombreFactureAttente = .ReadOptimizedInt32()
				NombreFacturePaye = .ReadOptimizedInt32()
				NombreFactureImpaye = .ReadOptimizedInt32()
				NombreFactureAnnule = .ReadOptimizedInt32()
				SommeAttente = .ReadOptimizedDecimal()
				SommePaye = .ReadOptimizedDecimal()
				SommeImpaye = .ReadOptimizedDecimal()
				SommeAnnule = .ReadOptimizedDecimal()
			End With
		End Sub

		''' <summary>Retourne une copie complete de cet Facture.</summary>
		Public Function Copy() As EtatCompteEleveur Implements ICopyable(Of EtatCompteEleveur).Copy
			' The copy comes from the base CopyCore, and the DirectCast expects it to return an
			' EtatCompteEleveur.
			Return DirectCast(CopyCore(), EtatCompteEleveur)
		End Function

		''' <summary>Cette function permet de tester l'égalité entre deux instances.</summary>
		''' <param name="obj">Object</param>
		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			' Any argument that is not an EtatCompteEleveur, including Nothing, is unequal.
			If obj Is Nothing Then Return False
			Dim other As EtatCompteEleveur = TryCast(obj, EtatCompteEleveur)
			If other Is Nothing Then Return False
			' Equality compares the organisation code and every count and sum.
			Return String.Equals(_CdOrganisme, other._CdOrganisme) AndAlso _
						NombreFactureAttente = other.NombreFactureAttente AndAlso _
						NombreFacturePaye = other.NombreFacturePaye AndAlso _
						NombreFactureImpaye = other.NombreFactureImpaye AndAlso _
						NombreFactureAnnule = other.NombreFactureAnnule AndAlso _
						SommeAttente = other.SommeAttente AndAlso _
						SommePaye = other.SommePaye AndAlso _
						SommeImpaye = other.SommeImpaye AndAlso _
						SommeAnnule = other.SommeAnnule
		End Function

		''' <summary>Obtient un code de hachage pour cet instance.</summary>
		Public Overrides Function GetHashCode() As Integer
			' Combines the same fields that Equals compares, so equal states hash alike; the
			' counts are XORed directly as integers. Because the setters and + change these
			' fields, an instance's hash changes after an addition.
			Return _CdOrganisme.GetHashCode() Xor _
						NombreFactureAttente Xor _
						NombreFacturePaye Xor _
						NombreFactureImpaye Xor _
						NombreFactureAnnule Xor _
						SommeAttente.GetHashCode() Xor _
						SommePaye.GetHashCode() Xor _
						SommeImpaye.GetHashCode() Xor _
						SommeAnnule.GetHashCode()
		End Function

		Public ReadOnly Property CodeOrganisme() As String
			Get
				Return _CdOrganisme
			End Get
		End Property
		Public ReadOnly Property Organisme() As Organisme
			Get
				' Resolved through Organisme.GetOrganisme on every read; nothing is cached here.
				Return Organisme.GetOrganisme(_CdOrganisme)
			End Get
		End Property
		Public Property NombreFactureAttente() As Integer
			Get
				Return _NombreFactureAttente
			End Get
			Set(ByVal value As Integer)
				_NombreFactureAttente = value
			End Set
		End Property
		Public Property NombreFacturePaye() As Integer
			Get
				Return _NombreFacturePaye
			End Get
			Set(ByVal value As Integer)
				_NombreFacturePaye = value
			End Set
		End Property
		Public Property NombreFactureImpaye() As Integer
			Get
				Return _NombreFactureImpaye
			End Get
			Set(ByVal value As Integer)
				_NombreFactureImpaye = value
			End Set
		End Property
		Public Property NombreFactureAnnule() As Integer
			Get
				Return _NombreFactureAnnule
			End Get
			Set(ByVal value As Integer)
				_NombreFactureAnnule = value
			End Set
		End Property
		Public Property SommeAttente() As Decimal
			Get
				Return _SommeAttente
			End Get
			Set(ByVal value As Decimal)
				_SommeAttente = value
			End Set
		End Property
		Public Property SommePaye() As Decimal
			Get
				Return _SommePaye
			End Get
			Set(ByVal value As Decimal)
				_SommePaye = value
			End Set
		End Property
		Public Property SommeImpaye() As Decimal
			Get
				Return _SommeImpaye
			End Get
			Set(ByVal value As Decimal)
				_SommeImpaye = value
			End Set
		End Property
		Public Property SommeAnnule() As Decimal
			Get
				Return _SommeAnnule
			End Get
			Set(ByVal value As Decimal)
				_SommeAnnule = value
			End Set
		End Property
		''' <summary>
		''' Sum of the four counts. An invoice whose state matched no handled case adds nothing
		''' here.
		''' </summary>
		Public ReadOnly Property NombreFactureTotal() As Integer
			Get
				Return NombreFactureAnnule + NombreFactureAttente + NombreFactureImpaye + NombreFacturePaye
			End Get
		End Property
		''' <summary>
		''' Adds all four sums. An unpaid invoice contributes both its paid part and its remaining
		''' part: 30.00 paid plus 70.00 remaining adds 100.00.
		''' </summary>
		Public ReadOnly Property SommeTotal() As Decimal
			Get
				Return SommeAnnule + SommeAttente + SommeImpaye + SommePaye
			End Get
		End Property


		''' <summary>
		''' These overloads go through the + operators, which change Me in place and return it. The
		''' result is therefore this same instance, not a new one.
		''' </summary>
		Public Function Add(ByVal etat As EtatCompteEleveur) As EtatCompteEleveur
			Return CType(Me + etat, EtatCompteEleveur)
		End Function
		Public Function Add(ByVal fact As VisuFacture) As EtatCompteEleveur
			Return CType(Me + fact, EtatCompteEleveur)
		End Function
		Public Function Add(ByVal fact As Facture) As EtatCompteEleveur
			Return CType(Me + fact, EtatCompteEleveur)
		End Function
		''' <summary>
		''' With two arguments, Equals here is the shared Object.Equals. Two Nothing operands
		''' compare equal, one Nothing compares unequal, and otherwise the instance Equals decides.
		''' </summary>
		Public Shared Operator =(ByVal etat1 As EtatCompteEleveur, ByVal etat2 As EtatCompteEleveur) As Boolean
			Return Equals(etat1, etat2)
		End Operator
		Public Shared Operator <>(ByVal etat1 As EtatCompteEleveur, ByVal etat2 As EtatCompteEleveur) As Boolean
			Return Not Equals(etat1, etat2)
		End Operator
		''' <summary>
		''' Adds etat2 into etat1 field by field, returns etat1 itself and leaves etat2 untouched.
		''' Example: one paid invoice of 100.00, plus one unpaid invoice with 10.00 paid and 40.00
		''' remaining, leaves etat1 with one paid and one unpaid invoice, SommePaye 110.00 and
		''' SommeImpaye 40.00. Differing organisation codes throw before any field changes.
		''' </summary>
		Public Shared Operator +(ByVal etat1 As EtatCompteEleveur, ByVal etat2 As EtatCompteEleveur) As EtatCompteEleveur
			If etat1 Is Nothing Then Throw New ArgumentNullException("etat1")
			If etat2 Is Nothing Then Throw New ArgumentNullException("etat2")
			If etat1.CodeOrganisme <> etat2.CodeOrganisme Then Throw New InvalidOperationException("L'addition de <EtatCompteEleveur> n'est pas valide car les organismes sont pas identiques.")
			etat1.NombreFactureAttente += etat2.NombreFactureAttente
			etat1.NombreFacturePaye += etat2.NombreFacturePaye
			etat1.NombreFactureImpaye += etat2.NombreFactureImpaye
			etat1.NombreFactureAnnule += etat2.NombreFactureAnnule
			etat1.SommeAttente += etat2.SommeAttente
			etat1.SommePaye += etat2.SommePaye
			etat1.SommeImpaye += etat2.SommeImpaye
			etat1.SommeAnnule += etat2.SommeAnnule
			Return etat1
		End Operator
		''' <summary>
		''' A Nothing invoice is ignored rather than rejected. Otherwise the invoice becomes a
		''' one-invoice state through the constructor and is folded into etat1 by the state + state
		''' operator, so etat1 is changed and returned.
		''' </summary>
		Public Shared Operator +(ByVal etat1 As EtatCompteEleveur, ByVal fact As VisuFacture) As EtatCompteEleveur
			If etat1 Is Nothing Then Throw New ArgumentNullException("etat1")
			If fact Is Nothing Then Return etat1
			If etat1.CodeOrganisme <> fact.CodeOrganisme Then Throw New InvalidOperationException("L'addition de <EtatCompteEleveur> et <VisuFacture> n'est pas valide car les organismes ne sont pas identiques.")
			etat1 += New EtatCompteEleveur(fact)
			Return etat1
		End Operator
		''' <summary>
		''' Same flow for a Facture; building the state calls RecalculTotaux on the invoice.
		''' </summary>
		Public Shared Operator +(ByVal etat1 As EtatCompteEleveur, ByVal fact As Facture) As EtatCompteEleveur
			If etat1 Is Nothing Then Throw New ArgumentNullException("etat1")
			If fact Is Nothing Then Return etat1
			If etat1.CodeOrganisme <> fact.CodeOrganisme Then Throw New InvalidOperationException("L'addition de <EtatCompteEleveur> et <VisuFacture> n'est pas valide car les organismes ne sont pas identiques.")
			etat1 += New EtatCompteEleveur(fact)
			Return etat1
		End Operator

	End Class

End Namespace
