Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace GallaTor.Extensions

	''' <summary>
	''' Extensions on Type.
	''' </summary>
	Public Module TypeExtensions

		''' <summary>
		''' A new instance of <paramref name="type"/> built by the constructor, public or not, that
		''' fits <paramref name="args"/>.
		''' </summary>
		<Extension>
		Public Function CreateInstance(ByVal type As Type, ByVal ParamArray args() As Object) As Object
			If type Is Nothing Then Throw New ArgumentNullException("type")
			Try
				Return Activator.CreateInstance(type, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, args, Nothing)
			Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
				Throw ex.InnerException
			End Try
		End Function

		''' <summary>
		''' True when <paramref name="type"/> derives from <paramref name="baseType"/>; a generic
		''' base given by its definition matches any of its constructions.
		''' </summary>
		<Extension>
		Public Function IsSubClassOfType(ByVal type As Type, ByVal baseType As Type) As Boolean
			If type Is Nothing OrElse baseType Is Nothing Then Return False
			Dim current As Type = type.BaseType
			While current IsNot Nothing
				If current Is baseType Then Return True
				If baseType.IsGenericTypeDefinition AndAlso current.IsGenericType AndAlso current.GetGenericTypeDefinition() Is baseType Then Return True
				current = current.BaseType
			End While
			Return False
		End Function

	End Module

End Namespace
