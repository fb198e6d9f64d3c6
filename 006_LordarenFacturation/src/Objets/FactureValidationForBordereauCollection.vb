' Loads the invoices awaiting validation for one contribution type and keeps a running count of
' those whose selected payment has the current validation mode. Setting the mode triggers a full
' recount. After that, the count moves by one on each ValidatedForBordereau event, and every
' loaded element is subscribed to that event. The mode and the count are serialized along with the
' collection.
Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.Core
Namespace Objets
	<Serializable()> _
	Public NotInheritable Class FactureValidationForBordereauCollection
		Inherits BaseUpdatableDataEntityCollection(Of FactureValidationForBordereau)

#Region " Champs "

		''' <summary>
		''' Validation code that the count refers to. When it is Nothing or empty, the count stays
		''' at 0.
		''' </summary>
		Private _CurrentModeValidation As String
		Private _NbCotisValideMode As Integer

#End Region

#Region " Constructeurs "

		Private Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Subscribes each element as it is loaded, so its validations and removals reach
		''' HandleValidatedForBordereau. Without this, the count would only change when the mode is
		''' set again.
		''' </summary>
		Protected Overrides Function ProcessLoadingElement(ByVal element As FactureValidationForBordereau) As FactureValidationForBordereau
			If element Is Nothing Then Throw New ArgumentNullException("element")

			AddHandler element.ValidatedForBordereau, AddressOf HandleValidatedForBordereau

			Return element
		End Function

		Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
			Get
				Return InterServices.Data.InterServicesDataWorker.NewInstance()
			End Get
		End Property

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

			' The order of these writes must match the reads in InternalDeserializeOwnedData.
			writer.WriteOptimized(_CurrentModeValidation)
			writer.WriteOptimized(_NbCotisValideMode)
		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
			If reader Is Nothing Then Throw New ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			_CurrentModeValidation = reader.ReadOptimizedString()
			_NbCotisValideMode = reader.ReadOptimizedInt32()
		End Sub

#End Region

#Region " Membres "

		Public Property CurrentModeValidation() As String
			Get
				Return _CurrentModeValidation
			End Get
			Set(ByVal value As String)
				_CurrentModeValidation = value
				' Setting the mode, even to the value it already has, recounts over all active
				' items.
				CompteElementValideMode()
			End Set
		End Property

		Public ReadOnly Property CurrentModeNombreValide() As Integer
			Get
				Return _NbCotisValideMode
			End Get
		End Property

		''' <summary>
		''' Counts active items whose selected payment code equals the mode. With an empty mode, the
		''' count is simply reset to 0.
		''' </summary>
		Private Sub CompteElementValideMode()
			Me.OnPropertyChanging("CurrentModeNombreValide")

			_NbCotisValideMode = 0
			If Not String.IsNullOrEmpty(_CurrentModeValidation) Then
				For Each cot As FactureValidationForBordereau In ActiveItems
					If cot.PaiementCodeTypeValidation = _CurrentModeValidation Then _NbCotisValideMode += 1
				Next

				Me.OnPropertyChanged("CurrentModeNombreValide")
			End If
		End Sub

		''' <summary>
		''' Adjusts the count by one instead of recounting. With mode "CB" and a count of 4, a
		''' Validation event for "CB" gives 5, a RetraitValidation for "CB" gives 3, and an event
		''' for any other code leaves 4. With no mode set, the count is forced to 0.
		''' </summary>
		Private Sub HandleValidatedForBordereau(ByVal sender As Object, ByVal e As ValidatedForBordereauEventArgs)
			Me.OnPropertyChanging("CurrentModeNombreValide")

			If String.IsNullOrEmpty(_CurrentModeValidation) Then
				_NbCotisValideMode = 0
			Else
				If e.ModeValidation = _CurrentModeValidation Then
					Select Case e.Action
						Case ActionValidation.NonDefini

						Case ActionValidation.Validation
							_NbCotisValideMode += 1

						Case ActionValidation.RetraitValidation
							_NbCotisValideMode -= 1

						Case Else

					End Select
				End If
			End If

			Me.OnPropertyChanged("CurrentModeNombreValide")
		End Sub

#End Region

#Region " Fonctions Fabrique "

		Public Shared Function NewInstance() As FactureValidationForBordereauCollection
			Return New FactureValidationForBordereauCollection
		End Function

		Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of FactureValidationForBordereau)) As FactureValidationForBordereauCollection
			Dim obj As FactureValidationForBordereauCollection = NewInstance()
			obj.InitializeCollection(queryResult)
			Return obj
		End Function

#End Region

#Region " Fonctions de chargement "

		Public Shared Function Load(ByVal typCot As TypeCotisation) As FactureValidationForBordereauCollection
			Return LoadTypeCot(typCot, Nothing)
		End Function

		Public Shared Function Load(ByVal typCot As TypeCotisation, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FactureValidationForBordereauCollection
			Return LoadTypeCot(typCot, handler)
		End Function

		Private Shared Function LoadTypeCot(ByVal typCot As TypeCotisation, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FactureValidationForBordereauCollection
			If typCot Is Nothing Then Throw New ArgumentNullException("typCot")

			' A non-positive id returns Nothing without querying the database.
			If typCot.IdTypeCotisation <= 0 Then Return Nothing

			Dim dw As Lordaren.InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance()
			Dim result As FactureValidationForBordereauCollection = FactureValidationForBordereauCollection.NewInstance()
			ConnectDataProcessingEvents(result, dw, handler)

			' The stored procedure filters on the contribution type id.
			Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_FACTURE_CotisationForValidation", _
																 New SqlParameter("@CdTypeCotisation", typCot.IdTypeCotisation))

			' When no table comes back, the method returns Nothing instead of an empty collection.
			If dt Is Nothing Then
				result = Nothing
			Else
				result.Fill(True, False, dt)
			End If

			' Events are disconnected even when result has been set to Nothing.
			DisconnectDataProcessingEvents(result, dw, handler)

			Return result
		End Function

#End Region

	End Class
End Namespace
