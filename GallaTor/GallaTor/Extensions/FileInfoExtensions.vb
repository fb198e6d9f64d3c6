Imports System.IO
Imports System.Runtime.CompilerServices

Namespace GallaTor.Extensions

	''' <summary>
	''' Extensions on FileInfo.
	''' </summary>
	Public Module FileInfoExtensions

		''' <summary>
		''' The folder <paramref name="niveau"/> levels above the file: 0 is the folder holding it, 1
		''' that folder's parent, and so on (Nothing above the root).
		''' </summary>
		<Extension>
		Public Function GetParentDirectory(ByVal file As FileInfo, ByVal niveau As Integer) As DirectoryInfo
			If file Is Nothing Then Throw New ArgumentNullException("file")
			Dim dir As DirectoryInfo = file.Directory
			For i As Integer = 1 To niveau
				If dir Is Nothing Then Exit For
				dir = dir.Parent
			Next
			Return dir
		End Function

		''' <summary>
		''' The path shortened to the file name and the <paramref name="nbDossiers"/> folders
		''' holding it, after an ellipsis: "…\2015\Sem07\entrees.csv" for 2 (the whole path when
		''' it is not longer than that).
		''' </summary>
		<Extension>
		Public Function ToEllipsedString(ByVal file As FileInfo, ByVal nbDossiers As Integer) As String
			If file Is Nothing Then Throw New ArgumentNullException("file")
			Dim parts As New List(Of String) From {file.Name}
			Dim dir As DirectoryInfo = file.Directory
			For i As Integer = 1 To nbDossiers
				If dir Is Nothing OrElse dir.Parent Is Nothing Then Return file.FullName
				parts.Insert(0, dir.Name)
				dir = dir.Parent
			Next
			If dir.Parent Is Nothing Then Return file.FullName
			Return "…" & Path.DirectorySeparatorChar & String.Join(Path.DirectorySeparatorChar, parts)
		End Function

	End Module

End Namespace
