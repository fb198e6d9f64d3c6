Imports System.Globalization
Imports System.IO
Imports System.Reflection

Namespace GallaTor.Common

	''' <summary>
	''' Writes the program's log: one text file named after the program, in a "logs" folder next
	''' to it. Each line carries the time and the <see cref="LogMode"/>.
	''' </summary>
	Public NotInheritable Class MessageLogger

#Region "Champs"
		Private Shared ReadOnly _Lock As New Object
		Private Shared _LogFileName As String
#End Region

		Private Sub New()
		End Sub

#Region "Propriétés"
		''' <summary>
		''' Full name of the log file: &lt;program folder&gt;\logs\&lt;program name&gt;.log.
		''' </summary>
		Public Shared ReadOnly Property LogFileName As String
			Get
				If _LogFileName Is Nothing Then
					Dim entry As Assembly = Assembly.GetEntryAssembly()
					Dim progName As String = If(entry Is Nothing,
												Path.GetFileNameWithoutExtension(AppDomain.CurrentDomain.FriendlyName),
												entry.GetName().Name)
					_LogFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logs", progName & ".log")
				End If
				Return _LogFileName
			End Get
		End Property
#End Region

#Region "Ecriture"
		''' <summary>
		''' Appends one line to the log.
		''' </summary>
		Public Shared Sub Logger(ByVal mode As LogMode, ByVal message As String)
			Dim stamp As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
			Dim text As String
			Select Case mode
				Case LogMode.Summary
					text = stamp & "     " & message
				Case LogMode.SummaryPlusPlus
					text = stamp & " ++ " & message
				Case LogMode.SummaryPlusPlusPlus
					text = stamp & " +++ " & message
				Case LogMode.SummaryPlusPerCent
					text = stamp & " +% " & message
				Case LogMode.SummaryPlusPlusCrLf
					text = Environment.NewLine & stamp & " ++ " & message
				Case Else
					text = stamp & " [" & mode.ToString() & "] " & message
			End Select

			SyncLock _Lock
				Directory.CreateDirectory(Path.GetDirectoryName(LogFileName))
				File.AppendAllText(LogFileName, text & Environment.NewLine)
			End SyncLock
		End Sub

		''' <summary>
		''' Appends one line built from a composite format and its arguments (current culture).
		''' </summary>
		Public Shared Sub Logger(ByVal mode As LogMode, ByVal format As String, ByVal ParamArray args() As Object)
			Logger(mode, String.Format(CultureInfo.CurrentCulture, format, args))
		End Sub
#End Region

#Region "Archivage"
		''' <summary>
		''' Renames the current log file, if any, to &lt;name&gt;_yyyyMMdd_HHmmss.log (its last write
		''' time), so that this run starts a fresh file and the previous run is kept.
		''' </summary>
		Public Shared Sub Archiver()
			SyncLock _Lock
				Dim current As New FileInfo(LogFileName)
				If Not current.Exists Then Return
				Dim archiveName As String = Path.Combine(current.DirectoryName,
														 Path.GetFileNameWithoutExtension(current.Name) & "_" &
														 current.LastWriteTime.ToString("yyyyMMdd_HHmmss", CultureInfo.InvariantCulture) &
														 current.Extension)
				If File.Exists(archiveName) Then File.Delete(archiveName)
				current.MoveTo(archiveName)
			End SyncLock
		End Sub
#End Region

	End Class

End Namespace
