' Invoice used to validate a payment before it goes on a slip. On load it fetches its payments and
' remembers the index of the first one that has a validation but no slip; the Paiement* properties
' read through that index. EnregistreValidation either adds a new payment for the remaining amount
' or selects an existing validated one. OterValidation removes the selected one. Each real add or
' removal raises ValidatedForBordereau so the owning collection can adjust its count, and change
' notifications surround every change to the index.
Imports GallaTor.Extensions.StringExtensions
Imports GallaTor.Extensions.DateExtensions
Imports GallaTor.Objets.Core

Namespace Objets
	<Serializable()> _
	Public NotInheritable Class FactureValidationForBordereau
		Inherits Facture
		Implements ICopyable(Of FactureValidationForBordereau)

#Region " Champs "

		''' <summary>
		''' Position in Paiements of the selected validated payment, or -1 when there is none. It is
		''' a position, not a reference, so it only means something for the current order of
		''' Paiements.
		''' </summary>
		Private _IdxPaiementValide As Integer

#End Region

#Region " Evenments "

		Friend Event ValidatedForBordereau As EventHandler(Of ValidatedForBordereauEventArgs)

		Private Sub OnValidatedForBordereau(ByVal e As ValidatedForBordereauEventArgs)
			RaiseEvent ValidatedForBordereau(Me, e)
		End Sub

#End Region

#Region " Constructeurs "

		Public Sub New()
			MyBase.New()
			_IdxPaiementValide = -1
		End Sub

		''' <summary>
		''' After the base fill, payments are loaded and DeleteOnListRemove is set on them, so a
		''' removal from the list, as in OterValidation, goes through that setting. The scan then
		''' selects the first payment that has a validation and no slip.
		''' </summary>
		Protected Overloads Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.FillEntityFromDataRow(dRow, rowPosition)

			Me.LoadRelatedPaiements()
			Me.Paiements.DeleteOnListRemove = True

			'Recherche si une cotisation est validée
			_IdxPaiementValide = -1
			For i As Integer = 0 To Me.Paiements.Count - 1
				Dim coti As Paiement = Me.Paiements(i)
				If coti.HasValidation And Not coti.HasBordereau Then
					Me.OnPropertyChangingValidation()
					_IdxPaiementValide = i

					Me.OnPropertyChangedValidation()
					Exit For
				End If
			Next
		End Sub

		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(dRow, rowPosition)
		End Sub

		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)

			' Written after the base data; InternalDeserializeOwnedData reads it back at the same
			' position.
			writer.WriteOptimized(_IdxPaiementValide)
		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
			If reader Is Nothing Then Throw New ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			_IdxPaiementValide = reader.ReadOptimizedInt32()
		End Sub

		Public Shadows Function Copy() As FactureValidationForBordereau Implements ICopyable(Of FactureValidationForBordereau).Copy
			Return DirectCast(MyBase.CopyCore(), FactureValidationForBordereau)
		End Function

#End Region

#Region " Membres "

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Facture pour validation sur bordereau"
			End Get
		End Property

		''' <summary>
		''' Bounds-checked, so a stale index returns Nothing instead of throwing. For example, index
		''' 3 after Paiements shrank to 2 items gives Nothing.
		''' </summary>
		Private ReadOnly Property PaiementValide() As Paiement
			Get
				If _IdxPaiementValide = -1 Then Return Nothing

				If Me.Paiements.Count = 0 Then Return Nothing

				If _IdxPaiementValide > Me.Paiements.Count - 1 Then Return Nothing

				Return Me.Paiements(_IdxPaiementValide)
			End Get
		End Property

		Public ReadOnly Property PaiementDateValidation() As Date
			Get
				' Returns the default Date when no payment is selected.
				' PaiementLibelleDateValidation tests for that default to show an empty string.
				If PaiementValide Is Nothing Then Return Nothing

				Return PaiementValide.DateValidation
			End Get
		End Property

		<SortTypeAttribute(SortType.StringType)> _
		Public ReadOnly Property PaiementLibelleDateValidation() As String
			Get
				Dim dtAsDate As Date = PaiementDateValidation
				' A date with no time part is shown as a short date; one with a time part goes
				' through the "G" pattern.
				If dtAsDate <> Nothing Then
					If dtAsDate.HasTime = False Then
						Return dtAsDate.ToShortDateString
					Else
						Return dtAsDate.ToCustomString("G")
					End If
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public ReadOnly Property PaiementLibelleTypeValidation() As String
			Get
				If PaiementValide Is Nothing Then Return String.Empty

				Return PaiementValide.LibelleTypeValidation
			End Get
		End Property

		Public ReadOnly Property PaiementCodeTypeValidation() As String
			Get
				If PaiementValide Is Nothing Then Return String.Empty

				Return PaiementValide.CodeTypeValidation
			End Get
		End Property

		Public ReadOnly Property PaiementMontantPayeValidation() As Decimal
			Get
				If PaiementValide Is Nothing Then Return 0D

				Return PaiementValide.MontantPaye
			End Get
		End Property

		Public Sub EnregistreValidation(ByVal codeTypeValidation As String)
			' Only one selected validation is allowed per invoice. When one exists, the user is
			' warned and nothing changes.
			If _IdxPaiementValide <> -1 Then
				GallaTor.UI.Core.UserMessage.MessageCritical("Action interdite", _
																			  "Il n'est pas possible d'enregistrer la validation d'un autre paiement car un paiement validé existe déjà pour cette facture !")
				Return
			End If

			Me.OnPropertyChangingValidation()

			' The new payment covers the whole remaining amount and is marked automatic. It is
			' only added if the loop below finds no existing payment with a validation and no
			' slip.
			Dim newPaye As New Paiement
			With newPaye
				.CodeFacture = Me.IdFacture
				.DateValidation = Date.Now
				.CodeTypeValidation = codeTypeValidation
				.MontantPaye = Me.RestePayer
				.EstAutomatique = True
				.Origine = "SERV"
			End With

			' If a payment already carries a validation and no slip, it is selected and newPaye is
			' dropped. No ValidatedForBordereau event is raised, so the collection counter is not changed.
			For Each pr As Paiement In Me.Paiements
				If pr.HasValidation And Not pr.HasBordereau Then
					_IdxPaiementValide = Me.Paiements.FindObjectIndexByGuid(pr.ObjectId)
					Me.OnPropertyChangedValidation()
					Return
				End If
			Next

			Me.Paiements.Add(newPaye)
			' The index is looked up by object id after Add rather than assumed to be the last
			' position.
			_IdxPaiementValide = Me.Paiements.FindObjectIndexByGuid(newPaye.ObjectId)

			' Raised only when a new payment is really added, so the collection's count for
			' codeTypeValidation goes up by one.
			OnValidatedForBordereau(New ValidatedForBordereauEventArgs(codeTypeValidation, ActionValidation.Validation))

			Me.OnPropertyChangedValidation()
		End Sub

		Public Sub OterValidation()
			If _IdxPaiementValide = -1 Then
				GallaTor.UI.Core.UserMessage.MessageCritical("Action interdite", _
																			  "Il n'est pas possible d'ôter la validation car aucun paiement n'est défini !")
				Return
			End If

			Me.OnPropertyChangingValidation()

			' The code is read before removal because the event still needs it once the payment is
			' gone.
			Dim codeTypeVal As String = Me.Paiements(_IdxPaiementValide).CodeTypeValidation
			Me.Paiements.RemoveAt(_IdxPaiementValide)
			_IdxPaiementValide = -1
			OnValidatedForBordereau(New ValidatedForBordereauEventArgs(codeTypeVal, ActionValidation.RetraitValidation))

			Me.OnPropertyChangedValidation()
		End Sub

		''' <summary>
		''' Names every property derived from the selected payment, so bound views refresh them
		''' together.
		''' </summary>
		Private Sub OnPropertyChangingValidation()
			OnPropertyChanging("Paiements", "PaiementDateValidation", "PaiementLibelleTypeValidation", "PaiementCodeTypeValidation", "PaiementMontantPayeValidation")
		End Sub

		Private Sub OnPropertyChangedValidation()
			OnPropertyChanged("Paiements", "PaiementDateValidation", "PaiementLibelleTypeValidation", "PaiementCodeTypeValidation", "PaiementMontantPayeValidation")
		End Sub

#End Region

	End Class
End Namespace
