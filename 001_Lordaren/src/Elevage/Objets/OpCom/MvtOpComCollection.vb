Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Globalization
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Belterex

Namespace Elevage.Objets.OpCom
	''' <summary>
	''' Collection of movements read from an operator's semicolon-separated files. Instances come
	''' only from NewInstance, Load or LoadAsync.
	''' </summary>
	<Serializable> _
	Public NotInheritable Class MvtOpComCollection
		Inherits BaseEntityCollection(Of MvtOpCom)

#Region " Constructeurs "

		Private Sub New()
		End Sub

#If NetFx Then
		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
#End If

#End Region

#If NetFx Then
		<Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub
#End If

#Region " Add "

		''' <summary>
		'''   Ajoute une collection d'objets à la collection courante
		''' </summary>
		''' <param name="items"> La collection d'objets à ajouter </param>
		Public Overloads Sub Add(ByVal items As IEnumerable(Of MvtOpCom))
			If (items Is Nothing) Then Throw New ArgumentNullException("items")

			For Each e In items
				MyBase.Add(e)
			Next

		End Sub

#End Region

#Region " New, Create, Clone "

		''' <summary>
		'''   Crée une instance vide d'une collection d'objets
		''' </summary>
		''' <returns> Une nouvelle instance de la collection </returns>
		Public Shared Function NewInstance() As MvtOpComCollection
			Return New MvtOpComCollection()
		End Function

		''' <summary>
		'''   Crée une nouvelle collection d'objets à partir d'un résultat de requête
		''' </summary>
		''' <param name="queryResult"> Le résultat de requête d'où charger la collection </param>
		''' <returns> Une nouvelle instance de la collection, peuplée à partir du résultat de requête </returns>
		Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of MvtOpCom)) As MvtOpComCollection
			Dim result As MvtOpComCollection = NewInstance()
			result.InitializeCollection(queryResult)

			Return result
		End Function

#End Region

#Region " Load "

		''' <summary>
		'''   Charge une collection de mouvements OpCom à partir de fichiers
		''' </summary>
		''' <returns> Une nouvelle instance de la collection peuplée à partir des fichiers </returns>
		Public Shared Function Load(ByVal files As FichierOpComCollection, ByVal decalage As Integer) As MvtOpComCollection
			Return InnerLoad(files, decalage, Nothing)
		End Function

		Public Shared Function Load(ByVal opFile As FichierOpCom, ByVal decalage As Integer) As MvtOpComCollection
			If (opFile Is Nothing) Then Throw New ArgumentNullException("opFile")

			Return LoadCsv(opFile, decalage)
		End Function

		''' <summary>
		''' Only selected files are read. Each file is marked in progress, then done once every line
		''' has loaded, or failed on OpComImportException. Any other exception stops the loop and
		''' leaves that file in progress and still selected.
		''' </summary>
		Private Shared Function InnerLoad(ByVal files As FichierOpComCollection, _
		                                  ByVal decalage As Integer, _
		                                  ByVal progress As IProgress(Of ProgressInfo)) As MvtOpComCollection
			If (files Is Nothing) Then Throw New ArgumentNullException("files")

			Dim result As New MvtOpComCollection

			' count advances for unselected files too, so progress shows the position among all
			' files. With five files and only the fifth selected, the single report is 5 of 5.
			Dim count As Integer = 0
			Dim total As Integer = files.Count
			For Each f In files
				count += 1
				If (f.Selected) Then
					Dim info As New ProgressInfo(count, total, f.FichierEllipsis)
					If (progress IsNot Nothing) Then progress.Report(info)

					Try
						f.SetStatut(StatutFichierOpCom.EnCours)
						' A file's movements are added only after all its lines have parsed, so a
						' failed file contributes none of its rows.
						result.Add(Load(f, decalage))
						f.SetStatut(StatutFichierOpCom.Traite)
					Catch ex As OpComImportException
						f.SetStatut(StatutFichierOpCom.EnErreur)
					End Try

					' Cleared after both success and import failure, so the next run does not read
					' the same file again.
					f.Selected = False
				End If
			Next

			Return result
		End Function

		''' <summary>
		''' Every line is treated as data, including the first, because there is no header. The
		''' column count comes from the first line, and an empty file makes First throw.
		''' </summary>
		Private Shared Function LoadCsv(ByVal opFile As FichierOpCom, ByVal decalage As Integer) As MvtOpComCollection
			If (opFile Is Nothing) Then Throw New ArgumentNullException("opFile")

			Dim result As New MvtOpComCollection

			Dim allLines As String() = IO.File.ReadAllLines(opFile.Fichier.FullName)
			Using dt As New DataTable()
				dt.Locale = CultureInfo.InvariantCulture
				Dim nbCol As Integer = allLines.First.Split(";"c).Length

				For i As Integer = 1 To nbCol
					dt.Columns.Add(New DataColumn(StringExtensions.ToFormatInvariant("Column_{0}", i), GetType(String)))
				Next

				For Each line As String In allLines
					Dim fields = From field As String In line.Split(";"c) Select field
					' A line with more fields than the first one makes the ItemArray assignment
					' throw. A line with fewer fields leaves the last columns null.
					dt.Rows.Add().ItemArray = fields.ToArray()
				Next

				For Each dr As DataRow In dt.Rows
					' Spaces are removed so that a value like "12 345 678 90" still splits into a
					' 2-character prefix and the next 8 characters. A value shorter than 10
					' characters throws ArgumentOutOfRangeException.
					Dim farmId As String = dr("Column_1").ToString().Trim().Replace(" ", "")
					' Non-numeric text throws InvalidCastException here rather than
					' OpComImportException.
					Dim countryCode As Integer = CInt(dr("Column_2").ToString().Trim())
					Dim organismId As String = dr("Column_3").ToString().Trim().Replace(" ", "")
					Dim opComId As String = dr("Column_4").ToString().Trim() 'pour marier avec le mouvement Belterex
					' The animal number keeps every character after its 2-character prefix, while
					' holding identifiers keep exactly 8.
					Dim cowCode As String = dr("Column_5").ToString().Trim().Replace(" ", "")
					Dim locationId As String = dr("Column_6").ToString().Trim().Replace(" ", "")

					Dim dateMvt As Date
					Dim week As Semaine = opFile.Semaine
					' A day outside the file's week fails the whole file, not just this line.
					If (week.ContainsDay(countryCode, decalage)) Then
						dateMvt = week.GetDay(countryCode, decalage)
					Else
						Throw New OpComImportException()
					End If

					'Création du mouvement
					Dim mvt As New MvtOpCom(New IdentifiantCheptel(farmId.Substring(0, 2), farmId.Substring(2, 8)),
					                        New IdentifiantCheptel(organismId.Substring(0, 2), organismId.Substring(2, 8)), opComId, dateMvt,
					                        opFile.TypeMouvement, New IdentifiantBovin(cowCode.Substring(0, 2), cowCode.Substring(2)),
					                        New IdentifiantCheptel(locationId.Substring(0, 2), locationId.Substring(2, 8)))
					result.Add(mvt)
				Next
			End Using

			Return result
		End Function

		''' <summary>
		''' Progress is reported from a pool thread. A Progress(Of T) created on the UI thread posts
		''' the reports back to that thread.
		''' </summary>
		Public Shared Async Function LoadAsync(ByVal files As FichierOpComCollection, _
		                                        ByVal decalage As Integer, _
		                                        ByVal progress As IProgress(Of ProgressInfo)) As Task(Of MvtOpComCollection)
			Return Await Task.Run(Function() MvtOpComCollection.InnerLoad(files, decalage, progress)).ConfigureAwait(True)	'Exécution sur un thread de threadpool, mais attente de la fin de l'exécution sur le thread IHM original.
		End Function

		Public Shared Async Function LoadAsync(ByVal files As FichierOpComCollection, _
		                                        ByVal decalage As Integer) As Task(Of MvtOpComCollection)
			Return Await Task.Run(Function() MvtOpComCollection.InnerLoad(files, decalage, Nothing)).ConfigureAwait(True)	'Exécution sur un thread de threadpool, mais attente de la fin de l'exécution sur le thread IHM original.
		End Function

#End Region

	End Class

	''' <summary>
	''' Thrown while reading a file so that InnerLoad marks that file as failed and moves on to the
	''' next one.
	''' </summary>
	<Serializable> _
	Public Class OpComImportException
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

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

#End Region

	End Class
End Namespace
