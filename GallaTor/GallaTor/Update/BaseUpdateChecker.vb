Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports GallaTor.UI.Core

Namespace GallaTor.Update

	''' <summary>
	''' Decides whether the running program must be updated by comparing its folder with its
	''' publication folder, and installs the update. Files are paired by relative path and name; a
	''' published file that is missing locally or differs in size or SHA-256 hash is downloaded, and
	''' a local file absent from the publication is deleted. Files matching
	''' <see cref="IgnorePathOrExt"/>, the "logs" folders, the update package and the update
	''' program with its configuration are left out of the comparison.
	''' </summary>
	Public MustInherit Class BaseUpdateChecker

#Region "Champs"
		Private ReadOnly _NomProgramme As String
		Private ReadOnly _SourceDirectory As DirectoryInfo
		Private _SplashForm As IDisposable
#End Region

#Region "Constructeur"
		''' <param name="nomProgramme">Name of the program, shown to the user.</param>
		''' <param name="sourceDirectory">Publication folder of the program.</param>
		''' <param name="splashForm">Splash screen to close before a message is shown; may be Nothing.</param>
		Protected Sub New(ByVal nomProgramme As String, ByVal sourceDirectory As DirectoryInfo, ByVal splashForm As IDisposable)
			If sourceDirectory Is Nothing Then Throw New ArgumentNullException(NameOf(sourceDirectory))
			_NomProgramme = nomProgramme
			_SourceDirectory = sourceDirectory
			_SplashForm = splashForm
		End Sub
#End Region

#Region "Propriétés abstraites"
		''' <summary>File name of the update program (in the program or publication folder).</summary>
		Protected MustOverride ReadOnly Property UpdateProgramName As String
		''' <summary>File name of the instructions written for the update program.</summary>
		Protected MustOverride ReadOnly Property UpdateConfigFileName As String
		''' <summary>True installs an update without asking the user.</summary>
		Protected MustOverride ReadOnly Property ForceToUpdate As Boolean
		''' <summary>Wildcard patterns ("*.log") of files neither compared, copied nor deleted.</summary>
		Protected MustOverride ReadOnly Property IgnorePathOrExt As IEnumerable(Of String)
		''' <summary>True has the update program install the files; False copies them in place.</summary>
		Protected MustOverride ReadOnly Property RunUpdateProg As Boolean
#End Region

#Region "Propriétés"
		Public ReadOnly Property NomProgramme As String
			Get
				Return _NomProgramme
			End Get
		End Property

		Public ReadOnly Property SourceDirectory As DirectoryInfo
			Get
				Return _SourceDirectory
			End Get
		End Property

		''' <summary>
		''' Folder of the running program.
		''' </summary>
		Public Overridable ReadOnly Property ApplicationDirectory As DirectoryInfo
			Get
				Return New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
			End Get
		End Property
#End Region

#Region "Vérification"
		''' <summary>
		''' Checks the publication and, when it differs, installs the update (after asking the user
		''' unless <see cref="ForceToUpdate"/>).
		''' </summary>
		''' <param name="updateFile">Update package of the publication; passed to the update
		''' program when it exists.</param>
		Public Function Check(ByVal updateFile As FileInfo) As UpdateCheckerAction
			_SourceDirectory.Refresh()
			If Not _SourceDirectory.Exists Then Return UpdateCheckerAction.Continue

			Dim toCopy As New List(Of String)
			Dim toDelete As New List(Of String)
			Try
				CompareFiles(updateFile, toCopy, toDelete)
			Catch ex As IOException
				' The publication cannot be read: the program goes on with its version.
				Return UpdateCheckerAction.Continue
			Catch ex As UnauthorizedAccessException
				Return UpdateCheckerAction.Continue
			End Try
			If toCopy.Count = 0 AndAlso toDelete.Count = 0 Then Return UpdateCheckerAction.Continue

			CloseSplash()
			If ForceToUpdate Then
				UserMessage.MessageInformation("Mise à jour", "Une nouvelle version de {0} est disponible et va être installée.", _NomProgramme)
			ElseIf UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Mise à jour",
											   "Une nouvelle version de {0} est disponible. Voulez-vous l'installer maintenant ?", _NomProgramme) <> UserMessageResponse.Yes Then
				Return UpdateCheckerAction.Refuse
			End If

			Try
				If RunUpdateProg Then
					Return LaunchUpdateProgram(updateFile, toCopy, toDelete)
				Else
					Return UpdateInPlace(toCopy, toDelete)
				End If
			Catch ex As IOException
				UserMessage.MessageException(ex)
				Return UpdateCheckerAction.Cancel
			Catch ex As UnauthorizedAccessException
				UserMessage.MessageException(ex)
				Return UpdateCheckerAction.Cancel
			Catch ex As ComponentModel.Win32Exception
				UserMessage.MessageException(ex)
				Return UpdateCheckerAction.Cancel
			End Try
		End Function

		''' <summary>
		''' Fills the relative names of the published files to copy and of the local files to
		''' delete.
		''' </summary>
		Private Sub CompareFiles(ByVal updateFile As FileInfo, ByVal toCopy As List(Of String), ByVal toDelete As List(Of String))
			Dim excluded As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {UpdateProgramName, UpdateConfigFileName}
			If updateFile IsNot Nothing Then excluded.Add(updateFile.Name)

			Dim published As Dictionary(Of String, FileInfo) = ListFiles(_SourceDirectory, excluded)
			Dim local As Dictionary(Of String, FileInfo) = ListFiles(ApplicationDirectory, excluded)

			For Each kv As KeyValuePair(Of String, FileInfo) In published
				Dim localFile As FileInfo = Nothing
				If Not local.TryGetValue(kv.Key, localFile) OrElse Not IsSameFile(localFile, kv.Value) Then
					toCopy.Add(kv.Key)
				End If
			Next
			For Each key As String In local.Keys
				If Not published.ContainsKey(key) Then toDelete.Add(key)
			Next
		End Sub

		''' <summary>
		''' Files under the folder, keyed by their path relative to it ("/" separators).
		''' </summary>
		Private Function ListFiles(ByVal root As DirectoryInfo, ByVal excluded As HashSet(Of String)) As Dictionary(Of String, FileInfo)
			Dim result As New Dictionary(Of String, FileInfo)(StringComparer.OrdinalIgnoreCase)
			Dim rootPath As String = root.FullName.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
			Dim ignored As List(Of Regex) = (From p In If(IgnorePathOrExt, Enumerable.Empty(Of String)())
											 Select New Regex("^" & Regex.Escape(p).Replace("\*", ".*").Replace("\?", ".") & "$", RegexOptions.IgnoreCase)).ToList()

			For Each fi As FileInfo In root.GetFiles("*", SearchOption.AllDirectories)
				Dim relative As String = fi.FullName.Substring(rootPath.Length).Replace("\"c, "/"c)
				If excluded.Contains(fi.Name) Then Continue For
				' Files set aside by an in-place update.
				If String.Equals(fi.Extension, ".old", StringComparison.OrdinalIgnoreCase) Then Continue For
				If String.Equals(fi.Directory.Name, "logs", StringComparison.OrdinalIgnoreCase) Then Continue For
				If ignored.Any(Function(r) r.IsMatch(fi.Name) OrElse r.IsMatch(relative)) Then Continue For
				result.Add(relative, fi)
			Next
			Return result
		End Function

		Private Shared Function IsSameFile(ByVal a As FileInfo, ByVal b As FileInfo) As Boolean
			Return a.Length = b.Length AndAlso ComputeHash(a) = ComputeHash(b)
		End Function

		Private Shared Function ComputeHash(ByVal fi As FileInfo) As String
			Using sha As SHA256 = SHA256.Create(), stream As FileStream = fi.OpenRead()
				Return Convert.ToBase64String(sha.ComputeHash(stream))
			End Using
		End Function

		Private Sub CloseSplash()
			If _SplashForm IsNot Nothing Then
				_SplashForm.Dispose()
				_SplashForm = Nothing
			End If
		End Sub
#End Region

#Region "Installation"
		''' <summary>
		''' Copies the update program to a temporary folder, writes its instructions next to it
		''' and starts it; the running program must then end so its files can be replaced.
		''' The instructions are "key=value" lines: Programme, ProcessId, Source, Destination,
		''' Executable, Package (when the package exists), then one Copier= or Supprimer= line
		''' per file (relative path).
		''' </summary>
		Private Function LaunchUpdateProgram(ByVal updateFile As FileInfo, ByVal toCopy As List(Of String), ByVal toDelete As List(Of String)) As UpdateCheckerAction
			Dim updater As New FileInfo(Path.Combine(ApplicationDirectory.FullName, UpdateProgramName))
			If Not updater.Exists Then updater = New FileInfo(Path.Combine(_SourceDirectory.FullName, UpdateProgramName))
			If Not updater.Exists Then
				UserMessage.MessageCritical("Mise à jour", "Le programme de mise à jour '{0}' est introuvable : la mise à jour de {1} ne peut être installée.", UpdateProgramName, _NomProgramme)
				Return UpdateCheckerAction.Cancel
			End If

			Dim workDir As DirectoryInfo = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), _NomProgramme & "_Update"))
			Dim updaterCopy As String = Path.Combine(workDir.FullName, UpdateProgramName)
			updater.CopyTo(updaterCopy, True)

			Dim lines As New List(Of String) From {
				"Programme=" & _NomProgramme,
				"ProcessId=" & Process.GetCurrentProcess().Id.ToString(CultureInfo.InvariantCulture),
				"Source=" & _SourceDirectory.FullName,
				"Destination=" & ApplicationDirectory.FullName,
				"Executable=" & EntryFileName()}
			If updateFile IsNot Nothing AndAlso updateFile.Exists Then lines.Add("Package=" & updateFile.FullName)
			lines.AddRange(toCopy.Select(Function(f) "Copier=" & f))
			lines.AddRange(toDelete.Select(Function(f) "Supprimer=" & f))
			Dim configFile As String = Path.Combine(workDir.FullName, UpdateConfigFileName)
			File.WriteAllLines(configFile, lines)

			Process.Start(New ProcessStartInfo(updaterCopy, """" & configFile & """") With {.UseShellExecute = False, .WorkingDirectory = workDir.FullName})
			Return UpdateCheckerAction.AbortProgram
		End Function

		''' <summary>
		''' Copies the files over the installed ones (an installed file is first renamed *.old, which
		''' a running program allows), deletes the local-only files, then restarts the program.
		''' </summary>
		Private Function UpdateInPlace(ByVal toCopy As List(Of String), ByVal toDelete As List(Of String)) As UpdateCheckerAction
			Dim appDir As String = ApplicationDirectory.FullName
			For Each relative As String In toCopy
				Dim target As String = Path.Combine(appDir, relative.Replace("/"c, Path.DirectorySeparatorChar))
				Directory.CreateDirectory(Path.GetDirectoryName(target))
				SetAside(target)
				File.Copy(Path.Combine(_SourceDirectory.FullName, relative.Replace("/"c, Path.DirectorySeparatorChar)), target)
			Next
			For Each relative As String In toDelete
				SetAside(Path.Combine(appDir, relative.Replace("/"c, Path.DirectorySeparatorChar)))
			Next

			Dim exe As String = EntryFileName()
			Dim args As String = String.Join(" ", Environment.GetCommandLineArgs().Skip(1).Select(Function(a) """" & a & """"))
			Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .WorkingDirectory = appDir})
			Return UpdateCheckerAction.AbortProgram
		End Function

		Private Shared Sub SetAside(ByVal fileName As String)
			If Not File.Exists(fileName) Then Return
			Dim old As String = fileName & ".old"
			If File.Exists(old) Then File.Delete(old)
			File.Move(fileName, old)
		End Sub

		Private Shared Function EntryFileName() As String
			Dim entry As Assembly = Assembly.GetEntryAssembly()
			Return If(entry Is Nothing, Process.GetCurrentProcess().MainModule.FileName, entry.Location)
		End Function
#End Region

	End Class

End Namespace
