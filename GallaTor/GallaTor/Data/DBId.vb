Namespace GallaTor.Data

	''' <summary>
	''' Identifiant d'une base : un moteur et une clé (ex. SqlServer + "EDE_NEW").
	''' Deux identifiants sont égaux quand moteur et clé (sans tenir compte de la casse) sont égaux.
	''' Convertible en String (la clé), pour les appelants qui attendent un identifiant texte.
	''' </summary>
	Public NotInheritable Class DBId
		Implements IEquatable(Of DBId)

		Private ReadOnly _DatabaseType As DatabaseTypeEnum
		Private ReadOnly _Key As String


#Region " Constructors "
		Public Sub New(ByVal databaseType As DatabaseTypeEnum, ByVal key As String)
			If (String.IsNullOrWhiteSpace(key)) Then
				Throw New ArgumentNullException("key")
			End If

			Me._DatabaseType = databaseType
			Me._Key = key
		End Sub
#End Region


#Region " Properties "
		Public ReadOnly Property DatabaseType As DatabaseTypeEnum
			Get
				Return Me._DatabaseType
			End Get
		End Property

		Public ReadOnly Property Key As String
			Get
				Return Me._Key
			End Get
		End Property
#End Region


#Region " Equality and conversion "
		Public Overloads Function Equals(ByVal other As DBId) As Boolean Implements IEquatable(Of DBId).Equals
			If (other Is Nothing) Then Return False
			Return (Me._DatabaseType = other._DatabaseType) AndAlso String.Equals(Me._Key, other._Key, StringComparison.OrdinalIgnoreCase)
		End Function

		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			Return Me.Equals(TryCast(obj, DBId))
		End Function

		Public Overrides Function GetHashCode() As Integer
			Return (CInt(Me._DatabaseType) * 397) Xor StringComparer.OrdinalIgnoreCase.GetHashCode(Me._Key)
		End Function

		Public Overrides Function ToString() As String
			Return Me._Key
		End Function

		Public Shared Operator =(ByVal left As DBId, ByVal right As DBId) As Boolean
			If (left Is Nothing) Then Return (right Is Nothing)
			Return left.Equals(right)
		End Operator

		Public Shared Operator <>(ByVal left As DBId, ByVal right As DBId) As Boolean
			Return Not (left = right)
		End Operator

		''' <summary>
		''' Donne la clé, pour passer un DBId là où un identifiant String est attendu.
		''' </summary>
		Public Shared Widening Operator CType(ByVal value As DBId) As String
			If (value Is Nothing) Then Return Nothing
			Return value._Key
		End Operator
#End Region

	End Class

End Namespace
