Imports GallaTor.DesignPatterns.Mvvm.Model
Imports GallaTor.Objets.Core
Imports System.ComponentModel

Namespace GallaTor.Data

	''' <summary>
	''' Base for stores that validate a model before handing it to a backend-specific OnSave.
	''' Subclasses supply the saving, the row mapping and the event wiring.
	''' </summary>
	Public MustInherit Class BaseDataStore(Of TModel As BaseModel, TValidator As BaseModelValidator(Of TModel))
		Private ReadOnly _Validator As TValidator


#Region " Constructors and Destructors "

		''' <summary>
		''' A validator is required because Save runs it on every model.
		''' </summary>
		Protected Sub New(ByVal validator As TValidator)
			If (validator Is Nothing) Then
				Throw New ArgumentNullException("validator")
			End If

			Me._Validator = validator
		End Sub

#End Region


#Region " Public API "
		Public Function Save(ByVal model As TModel) As SaveModelResult(Of TModel)
			If (model Is Nothing) Then
				Throw New ArgumentNullException("model")
			End If

			' Validate
			Dim valResponse As ModelValidatorResponse = Me._Validator.Validate(model)
			' A failed validation returns a result that carries the validator response and never
			' reaches OnSave, so nothing is written.
			If (valResponse.HasError) Then Return New SaveModelResult(Of TModel)(valResponse)

			' OnSave is only reached by models that passed validation.
			Return Me.OnSave(model)
		End Function
#End Region


#Region " Abstract Interface "
		Protected MustOverride Function OnSave(ByVal model As TModel) As SaveModelResult(Of TModel)
		Protected MustOverride Function PopulateModel(ByVal dRow As System.Data.DataRow) As TModel

		Protected MustOverride Sub ConnectDataProcessingEvents(ByVal handler As EventHandler(Of DataProcessingEventArgs))
		Protected MustOverride Sub DisconnectDataProcessingEvents(ByVal handler As EventHandler(Of DataProcessingEventArgs))
#End Region


#Region " Model manipulation "
		Protected Function MarkModelLoadedFromDB(ByVal model As TModel) As TModel
			If (model Is Nothing) Then
				Throw New ArgumentNullException("model")
			End If

			model.MarkLoadedFromDB()

			Return model
		End Function

		Protected Function Fill(ByVal dTable As System.Data.DataTable) As List(Of TModel)
			' A null table gives Nothing, while a table with no rows gives an empty list, so
			' callers can tell "no table" from "no rows".
			If (dTable Is Nothing) Then Return Nothing
			If (dTable.Rows.Count = 0) Then Return New List(Of TModel)

			Dim liste As New List(Of TModel)
			' One model per row, kept in the table's row order.
			For Each dRow As System.Data.DataRow In dTable.Rows
				liste.Add(Me.PopulateModel(dRow))
			Next

			Return liste
		End Function

		Protected Sub SetModelPrimaryKey(ByVal model As TModel, ByVal pkValue As Object)
			If (model Is Nothing) Then
				Throw New ArgumentNullException("model")
			End If

			model.SetPrimaryKeyValue(pkValue)
		End Sub


		Protected Function ProcessDbQueryResult(ByVal res As QueryResult, ByVal model As TModel, ByVal primaryKeyValue As Object) As SaveModelResult(Of TModel)
			If (res Is Nothing) Then
				Throw New ArgumentNullException("res")
			End If
			If (model Is Nothing) Then
				Throw New ArgumentNullException("model")
			End If

			' A failed query returns Nothing rather than a failed SaveModelResult, and the primary
			' key is left unset. Callers must check for Nothing.
			If (Not res.Success) Then
				Return Nothing
			End If

			' Si le modèle était nouveau, le "mettre à jour" avec la clé primaire
			If (model.DataState = DataState.Added) Then
				' Modified and deleted models keep their existing key; only an added model takes
				' the value passed in.
				model.SetPrimaryKeyValue(primaryKeyValue)
			End If

			' The key is set first, while DataState still reads Added. Building the result then
			' marks the model as loaded from the DB.
			Return Me.ProcessDbQueryResult(res, model)
		End Function


		Protected Function ProcessDbQueryResult(ByVal res As QueryResult, ByVal model As TModel) As SaveModelResult(Of TModel)
			If (res Is Nothing) Then
				Throw New ArgumentNullException("res")
			End If
			If (model Is Nothing) Then
				Throw New ArgumentNullException("model")
			End If

			' On success the result marks the model as loaded from the DB. On failure its
			' SavedModel is Nothing.
			Return New SaveModelResult(Of TModel)(res, model)
		End Function
#End Region


#Region " Parameters "
		''' <summary>
		''' Maps a state to a one-letter mode code: Added gives "I", Modified gives "U", Deleted
		''' gives "D". Unchanged has nothing to save and throws like any unknown value.
		''' </summary>
		Protected Shared Function FillModeParameter(ByVal state As DataState) As Object
			Select Case state
				Case DataState.Added : Return "I"
				Case DataState.Modified : Return "U"
				Case DataState.Deleted : Return "D"

				Case DataState.Unchanged : Throw New ArgumentException(Nothing, "state")
				Case Else : Throw New ArgumentException(Nothing, "state")
			End Select
		End Function


		''' <summary>
		''' The default overloads return the value unchanged. Backend stores override them to
		''' convert values for their provider.
		''' </summary>
		Protected Overridable Function FillParameter(ByVal valeur As String) As Object
			Return valeur
		End Function

		Protected Overridable Function FillParameter(ByVal valeur As Boolean) As Object
			Return valeur
		End Function

		Protected Overridable Function FillParameter(ByVal valeur As Byte) As Object
			Return valeur
		End Function

		Protected Overridable Function FillParameter(ByVal valeur As Int32) As Object
			Return valeur
		End Function

		Protected Overridable Function FillParameter(ByVal valeur As Int64) As Object
			Return valeur
		End Function

		Protected Overridable Function FillParameter(ByVal valeur As Single) As Object
			Return valeur
		End Function

		Protected Overridable Function FillParameter(ByVal valeur As Double) As Object
			Return valeur
		End Function

		Protected Overridable Function FillParameter(ByVal valeur As Decimal) As Object
			Return valeur
		End Function

		Protected Overridable Function FillParameter(ByVal valeur As DateTime) As Object
			Return valeur
		End Function
#End Region

	End Class


	''' <summary>
	''' Représente le résultat de la sauvegarde d'un modèle.
	''' </summary>
	Public NotInheritable Class SaveModelResult(Of TModel As BaseModel)
		Private _Success As Boolean
		Private _SavedModel As TModel
		Private _ValidationErrorResponse As ModelValidatorResponse
		''' <summary>
		''' Constructeur
		''' </summary>
		''' <param name="res">Le résultat de l'appel à la base de données</param>
		''' <param name="modelFromDB">Le modèle tel que tiré de la base de données. Il est marqué comme 'chargé de la DB' dans son DataState</param>
		Public Sub New(ByVal res As QueryResult, ByVal modelFromDB As TModel)
			Me.New(res.Success, modelFromDB)
		End Sub

		''' <summary>
		''' Constructeur
		''' </summary>
		''' <param name="res">Vrai si la base de données a pu sauvegarder avec succès</param>
		''' <param name="modelFromDB">Le modèle tel que tiré de la base de données. Il est marqué comme 'chargé de la DB' dans son DataState</param>
		Public Sub New(ByVal res As Boolean, ByVal modelFromDB As TModel)
			If (res) Then
				' La sauvegarde fut un succès.
				Me._Success = True

				If (modelFromDB IsNot Nothing) Then
					' Marquer le modèle comme 'chargé de la DB'
					modelFromDB.MarkLoadedFromDB()
				End If

				Me._SavedModel = modelFromDB
			Else
				' La sauvegarde fut un échec se soldant par une erreur de base de données
				Me._Success = False
				Me._SavedModel = Nothing
			End If

			Me._ValidationErrorResponse = Nothing
		End Sub

		''' <summary>
		''' Constructeur - appelé uniquement dans le cas d'un échec de validation
		''' </summary>
		''' <param name="validationErrorResp"></param>
		Friend Sub New(ByVal validationErrorResp As ModelValidatorResponse)
			If (validationErrorResp Is Nothing) Then
				Throw New ArgumentNullException("validationErrorResp")
			End If

			Me._Success = False
			Me._SavedModel = Nothing
			Me._ValidationErrorResponse = validationErrorResp
		End Sub


		''' <summary>
		''' Vrai si la sauvegarde fut un succès.
		''' </summary>
		Public ReadOnly Property Success As Boolean
			Get
				Return Me._Success
			End Get
		End Property

		''' <summary>
		''' Si Success=True, ce champ sauvegarde les données tel que tirés de la base de données, correctement marqué comme étant encore à l'état 'chargé de la DB'.<br/>
		''' Si Success=False, ce champ est 'Nothing'... et ValidationError contient alors un message d'erreur
		''' </summary>
		Public ReadOnly Property SavedModel As TModel
			Get
				Return Me._SavedModel
			End Get
		End Property

		''' <summary>
		''' Erreur de validation
		''' </summary>
		Public ReadOnly Property ValidationErrorResponse As ModelValidatorResponse
			Get
				Return Me._ValidationErrorResponse
			End Get
		End Property

	End Class

End Namespace
