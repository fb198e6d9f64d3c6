Imports System.IO

Namespace GallaTor.Config

	''' <summary>
	''' A user's .ini file ([Section] then Key=Value lines). Every Set writes the file back at once.
	''' </summary>
	Public NotInheritable Class IniFile

		Private ReadOnly _FileName As String
		Private ReadOnly _Sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

		''' <summary>
		''' Reads fileName when it exists; createFile True writes it (empty) when it does not.
		''' </summary>
		Public Sub New(ByVal fileName As String, ByVal createFile As Boolean)
			_FileName = fileName
			Read(fileName, _Sections)
			If createFile AndAlso Not File.Exists(fileName) Then Save()
		End Sub

		''' <summary>
		''' Adds the keys of a model file (a relative name is looked for beside the program) that this
		''' file lacks; values already here are kept. A missing model changes nothing.
		''' </summary>
		Public Sub MergeFile(ByVal modelFileName As String)
			Dim path As String = If(IO.Path.IsPathRooted(modelFileName), modelFileName, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, modelFileName))
			Dim model As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
			Read(path, model)
			Dim added As Boolean = False
			For Each modelSection In model
				For Each entry In modelSection.Value
					If GetValue(modelSection.Key, entry.Key) Is Nothing Then
						GetSection(modelSection.Key)(entry.Key) = entry.Value
						added = True
					End If
				Next
			Next
			If added Then Save()
		End Sub

		''' <summary>
		''' "1" or "True" (any case) read as True, other values as False; a missing key gives defaultValue.
		''' </summary>
		Public Function GetBoolean(ByVal section As String, ByVal key As String, ByVal defaultValue As Boolean) As Boolean
			Dim value As String = GetValue(section, key)
			If value Is Nothing Then Return defaultValue
			Return value.Trim = "1" OrElse String.Equals(value.Trim, Boolean.TrueString, StringComparison.OrdinalIgnoreCase)
		End Function

		Public Sub SetBoolean(ByVal section As String, ByVal key As String, ByVal value As Boolean)
			GetSection(section)(key) = If(value, "1", "0")
			Save()
		End Sub

		''' <summary>The value of the key, defaultValue when it is missing.</summary>
		Public Function GetString(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
			Dim value As String = GetValue(section, key)
			Return If(value, defaultValue)
		End Function

		Public Sub SetString(ByVal section As String, ByVal key As String, ByVal value As String)
			GetSection(section)(key) = If(value, String.Empty)
			Save()
		End Sub

		''' <summary>The value of the key as a whole number, defaultValue when it is missing or no number.</summary>
		Public Function GetInteger(ByVal section As String, ByVal key As String, ByVal defaultValue As Integer) As Integer
			Dim result As Integer
			If Integer.TryParse(GetValue(section, key), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, result) Then Return result
			Return defaultValue
		End Function

		Public Sub SetInteger(ByVal section As String, ByVal key As String, ByVal value As Integer)
			SetString(section, key, value.ToString(Globalization.CultureInfo.InvariantCulture))
		End Sub

		Private Function GetValue(ByVal section As String, ByVal key As String) As String
			Dim keys As Dictionary(Of String, String) = Nothing
			Dim value As String = Nothing
			If _Sections.TryGetValue(section, keys) AndAlso keys.TryGetValue(key, value) Then Return value
			Return Nothing
		End Function

		Private Function GetSection(ByVal name As String) As Dictionary(Of String, String)
			If Not _Sections.ContainsKey(name) Then _Sections(name) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
			Return _Sections(name)
		End Function

		Private Shared Sub Read(ByVal path As String, ByVal target As Dictionary(Of String, Dictionary(Of String, String)))
			If Not File.Exists(path) Then Return
			Dim current As Dictionary(Of String, String) = Nothing
			For Each rawLine As String In File.ReadAllLines(path)
				Dim line As String = rawLine.Trim
				If line.Length = 0 OrElse line.StartsWith(";", StringComparison.Ordinal) Then Continue For
				If line.StartsWith("[", StringComparison.Ordinal) AndAlso line.EndsWith("]", StringComparison.Ordinal) Then
					Dim name As String = line.Substring(1, line.Length - 2).Trim
					If Not target.ContainsKey(name) Then target(name) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
					current = target(name)
				ElseIf current IsNot Nothing AndAlso line.Contains("=") Then
					Dim i As Integer = line.IndexOf("="c)
					current(line.Substring(0, i).Trim) = line.Substring(i + 1).Trim
				End If
			Next
		End Sub

		Private Sub Save()
			Using w As New StreamWriter(_FileName, False)
				For Each s In _Sections
					w.WriteLine("[{0}]", s.Key)
					For Each entry In s.Value
						w.WriteLine("{0}={1}", entry.Key, entry.Value)
					Next
					w.WriteLine()
				Next
			End Using
		End Sub

	End Class

End Namespace
