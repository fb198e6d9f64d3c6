Imports GallaTor.Extensions

Namespace Process.Extractions
	''' <summary>
	''' Objet contenant les informations sur une erreur
	''' </summary>
	<Diagnostics.DebuggerStepThrough()> _
	Public NotInheritable Class ProcessError
		Private _ErrorNumber As Integer
		Private _ErrorMessage As String

		''' <summary>
		''' Contructeur SUR
		''' </summary>
		Public Sub New(ByVal iErrorNumber As Integer, ByVal sErrorMessage As String, ByVal ParamArray args() As Object)
			MyBase.New()

            ' An empty message is rejected too, also with ArgumentNullException.
            If (String.IsNullOrEmpty(sErrorMessage)) Then Throw New ArgumentNullException("sErrorMessage")

            _ErrorNumber = iErrorNumber
			' The message is formatted once with args, so ErrorMessage never changes after
			' construction.
			_ErrorMessage = sErrorMessage.ToFormatInvariant(args)
		End Sub

		''' <summary>
		''' Affiche le numéro d'erreur
		''' </summary>
		Public ReadOnly Property ErrorNumber() As Integer
			Get
				Return _ErrorNumber
			End Get
		End Property

		''' <summary>
		''' Affiche le libellé intégral de l'erreur
		''' </summary>
		Public ReadOnly Property ErrorMessage() As String
			Get
				Return _ErrorMessage
			End Get
		End Property

		''' <summary>Affiche le libellé du numéro d'erreur</summary>
		Public ReadOnly Property LibelleErrorNumber() As String
			Get
				' This is recomputed from ErrorNumber on every read.
				Return ErrorNumber.ToNumberFixedString(2)
			End Get
		End Property
	End Class

	''' <summary>
	''' Collection d'erreurs
	''' </summary>
	<Serializable()> _
	<Diagnostics.DebuggerStepThrough()> _
	Public NotInheritable Class ProcessErrorCollection
		Inherits ObjectModel.Collection(Of ProcessError)

		''' <summary>
		''' Constructeur SUR
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' ajoute une erreur à la collection
		''' </summary>
		Public Overloads Sub Add(ByVal iErrorNumber As Integer, ByVal sErrorMessage As String, ByVal ParamArray args() As Object)
			' Args is passed on as the same array, so the ProcessError constructor receives the
			' original format arguments.
			MyBase.Add(New ProcessError(iErrorNumber, sErrorMessage, args))
		End Sub

        ''' <summary>
        ''' Ajoute une erreur à la collection
        ''' </summary>
        Public Overloads Sub Add(ByVal err As ProcessError)
            ' This overload rejects Nothing, which the base Collection(Of T).Add would accept.
            If (err Is Nothing) Then Throw New ArgumentNullException("err")
            MyBase.Add(err)
        End Sub
	End Class
End Namespace
'Lordaren.Facturation.Process.Extractions
