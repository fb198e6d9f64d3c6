Namespace GallaTor.Data

	''' <summary>
	''' Numéro de version du schéma d'une base, tel que stocké dans la base elle-même.
	''' </summary>
	Public NotInheritable Class DBVersion
		Implements IComparable(Of DBVersion)

		Private ReadOnly _Value As Integer
		Private ReadOnly _DateMaj As Nullable(Of DateTime)


#Region " Constructors "
		Public Sub New(ByVal value As Integer)
			Me.New(value, Nothing)
		End Sub

		Public Sub New(ByVal value As Integer, ByVal dateMaj As Nullable(Of DateTime))
			If (value < 0) Then
				Throw New ArgumentOutOfRangeException("value")
			End If

			Me._Value = value
			Me._DateMaj = dateMaj
		End Sub
#End Region


#Region " Properties "
		Public ReadOnly Property Value As Integer
			Get
				Return Me._Value
			End Get
		End Property

		''' <summary>
		''' Date de la dernière mise à jour du schéma, si la base la fournit.
		''' </summary>
		Public ReadOnly Property DateMaj As Nullable(Of DateTime)
			Get
				Return Me._DateMaj
			End Get
		End Property
#End Region


		Public Function CompareTo(ByVal other As DBVersion) As Integer Implements IComparable(Of DBVersion).CompareTo
			If (other Is Nothing) Then Return 1
			Return Me._Value.CompareTo(other._Value)
		End Function

		Public Overrides Function ToString() As String
			Return Me._Value.ToString(Globalization.CultureInfo.InvariantCulture)
		End Function

	End Class

End Namespace
