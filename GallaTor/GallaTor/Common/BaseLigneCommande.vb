Namespace GallaTor.Common

	''' <summary>
	''' Base of a program's command-line decoder. The constructor keeps the arguments and hands
	''' each one, with its position, to <see cref="DecodeArgument"/>.
	''' </summary>
	Public MustInherit Class BaseLigneCommande

#Region "Champs"
		Private ReadOnly _Arguments As String()
#End Region

#Region "Constructeurs"
		Protected Sub New(ByVal ParamArray args() As String)
			_Arguments = If(args, New String() {})
			ProcessArguments()
		End Sub
#End Region

#Region "Propriétés"
		''' <summary>
		''' True when at least one argument was given to the program.
		''' </summary>
		Public ReadOnly Property Initialized As Boolean
			Get
				Return _Arguments.Length > 0
			End Get
		End Property

		''' <summary>
		''' The arguments given to the constructor.
		''' </summary>
		Public ReadOnly Property Arguments As IEnumerable(Of String)
			Get
				Return _Arguments
			End Get
		End Property
#End Region

#Region "Décodage"
		''' <summary>
		''' Decodes the given arguments; with none, decodes again the arguments given to the
		''' constructor (for a derived class that resets its values after the base constructor).
		''' </summary>
		Protected Sub ProcessArguments(ByVal ParamArray args() As String)
			Dim toDecode As String() = If(args Is Nothing OrElse args.Length = 0, _Arguments, args)
			For i As Integer = 0 To toDecode.Length - 1
				DecodeArgument(i, toDecode(i))
			Next
		End Sub

		''' <summary>
		''' Reads one argument; index is its position on the command line.
		''' </summary>
		Protected MustOverride Sub DecodeArgument(ByVal index As Integer, ByVal argument As String)
#End Region

	End Class

End Namespace
