' Defines an exception that records the name of a property and builds its message from a resource
' format string. The property name and the enum member names of a site, a mode or both are filled
' into that string. Only the three constructors that take propName set PropertyName; the standard
' constructors leave it Nothing.
Imports GallaTor.Config
Imports GallaTor.Extensions

Namespace Lordaren.Progs.Objets.Security
	<Serializable>
	Public Class ContexteInitialisationException
		Inherits Exception

#Region " Constructeurs "
		Public Sub New()
			MyBase.New()
		End Sub

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal innerException As Exception)
			MyBase.New(message, innerException)
		End Sub

		Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo,
											ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		Public Sub New(ByVal propName As String,
									 ByVal site As SiteExecProg,
									 ByVal mode As ModeExecProg)
			' The format string receives propName first, then the site name, then the mode name.
			' Enum.GetName returns Nothing for a value that is not a defined member, so an
			' undefined site or mode gives an empty slot.
			MyBase.New(Lordaren_Progs_Objets_Security.ContexteInitialisationExceptionMessageFull.ToFormatInvariant(propName, [Enum].GetName(GetType(SiteExecProg), site),
																															[Enum].GetName(GetType(ModeExecProg), mode)))
			_PropName = propName
		End Sub

		Public Sub New(ByVal propName As String,
		               ByVal site As SiteExecProg)
			MyBase.New(Lordaren_Progs_Objets_Security.ContexteInitialisationExceptionMessageSiteOnly.ToFormatInvariant(propName, [Enum].GetName(GetType(SiteExecProg), site)))
			_PropName = propName
		End Sub

		Public Sub New(ByVal propName As String,
		               ByVal mode As ModeExecProg)
			MyBase.New(Lordaren_Progs_Objets_Security.ContexteInitialisationExceptionMessageModeOnly.ToFormatInvariant(propName, [Enum].GetName(GetType(ModeExecProg), mode)))
			_PropName = propName
		End Sub
#End Region

		''' <summary>
		''' Read-only after construction, and exposed only through PropertyName.
		''' </summary>
		Private ReadOnly _PropName As String
		Public ReadOnly Property PropertyName As String
			Get
				Return _PropName
			End Get
		End Property
	End Class
End Namespace
