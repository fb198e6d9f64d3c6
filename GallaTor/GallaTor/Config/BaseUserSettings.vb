Imports System.IO

Namespace GallaTor.Config

	''' <summary>
	''' Base of a user's own settings, kept in an .ini file (<see cref="Ini"/>). The file's name is the
	''' value the program stored in <see cref="ApplicationContext"/> under the key given; without one
	''' it is "&lt;program&gt;.ini" in the user's local application data folder.
	''' </summary>
	Public MustInherit Class BaseUserSettings

		Private ReadOnly _Ini As IniFile

		Protected Sub New(ByVal fileNameContextKey As String)
			Dim fileName As String = TryCast(ApplicationContext.GetContextValue(fileNameContextKey), String)
			If String.IsNullOrEmpty(fileName) Then
				Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create)
				Directory.CreateDirectory(folder)
				fileName = Path.Combine(folder, New ProgramInfo().Name & ".ini")
			End If
			_Ini = New IniFile(fileName, Not File.Exists(fileName))
		End Sub

		''' <summary>The user's settings file.</summary>
		Protected ReadOnly Property Ini As IniFile
			Get
				Return _Ini
			End Get
		End Property

	End Class

End Namespace
