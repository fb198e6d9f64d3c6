Imports System.IO
Imports System.Reflection

Namespace GallaTor.Config

	''' <summary>
	''' Facts about the running program (its .exe): name, file, build date, version and
	''' architecture, shown in title bars and splash screens.
	''' </summary>
	Public NotInheritable Class ProgramInfo

		Private ReadOnly _Assembly As Assembly

		''' <summary>
		''' Describes the entry assembly, or the calling one where there is none (a program loaded by
		''' a host).
		''' </summary>
		Public Sub New()
			_Assembly = If(Assembly.GetEntryAssembly(), Assembly.GetCallingAssembly())
		End Sub

		Public ReadOnly Property Name As String
			Get
				Return _Assembly.GetName().Name
			End Get
		End Property

		Public ReadOnly Property Location As FileInfo
			Get
				Return New FileInfo(_Assembly.Location)
			End Get
		End Property

		''' <summary>
		''' Date the program's file was built (written), local time.
		''' </summary>
		Public ReadOnly Property CompileDate As DateTime
			Get
				Return Location.LastWriteTime
			End Get
		End Property

		Public ReadOnly Property CompileDateUtc As DateTime
			Get
				Return Location.LastWriteTimeUtc
			End Get
		End Property

		''' <summary>
		''' Major.Minor.Build of the program's version, for example "4.2.1".
		''' </summary>
		Public ReadOnly Property ExeSemanticVersion As String
			Get
				Return _Assembly.GetName().Version.ToString(3)
			End Get
		End Property

		''' <summary>
		''' "x64" in a 64-bit process, "x86" otherwise.
		''' </summary>
		Public ReadOnly Property ArchitectureName As String
			Get
				Return If(Environment.Is64BitProcess, "x64", "x86")
			End Get
		End Property

	End Class

End Namespace
