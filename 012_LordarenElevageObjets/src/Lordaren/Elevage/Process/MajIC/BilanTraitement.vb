' Collects the outcome of one processing run for a programme. ElementTraite entries are added
' through the Elements collection, FinTraitement records the end time, and the counters and
' message properties read both back. The start time is taken at construction, so Duree and
' MessageFinTraitement only make sense once FinTraitement has been called. Every count and message
' is recomputed from Elements on each read; nothing is cached.
Imports Lordaren.Elevage.Objets
Imports GallaTor.Extensions
Imports System.Collections.ObjectModel
Imports System.Text

Namespace Global.Lordaren.Elevage.Process.MajIC

	''' -----------------------------------------------------------------------------
	''' Project	 : Lordaren.Elevage.Traitement
	''' Class	 : MajIC.BilanTraitement
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Stocke les éléments traités lors d'une phase de traitement et génère les messages associés
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public NotInheritable Class BilanTraitement

#Region " Attributes "

		Private _DateFin As Date

		''' <summary>
		''' Filled by the caller through the Elements property; the counters and both message
		''' properties iterate it on every read.
		''' </summary>
		Private _Elements As Collection(Of ElementTraite)
		Private _Titre As String
		Private _DateDebut As Date

#End Region

#Region " Constructors "

		Public Sub New(
		 ByVal prog As Objets.MajIC.RefProgramme
		)

			If (prog Is Nothing) Then
				Throw New ArgumentNullException("prog")
			End If

			' Combines the programme id and description, e.g. id 7 with description "Nightly"
			' gives "7 - Nightly".
			_Titre = "{0} - {1}".ToFormat(prog.IdProgramme, prog.Description)
			_Elements = New Collection(Of ElementTraite)
			' The start is stamped when the summary is created, so create it just before
			' processing begins.
			_DateDebut = Date.Now

		End Sub

#End Region

#Region " Properties "

		Public ReadOnly Property Elements As Collection(Of ElementTraite)
			Get
				Return Me._Elements
			End Get
		End Property

		Public ReadOnly Property Titre As String
			Get
				Return Me._Titre
			End Get
		End Property

		Public ReadOnly Property DateDebut As Date
			Get
				Return Me._DateDebut
			End Get
		End Property

		Public ReadOnly Property DateFin As Date
			Get
				Return Me._DateFin
			End Get
		End Property

		Public ReadOnly Property Duree As TimeSpan
			Get
				' Computes end minus start, e.g. a start at 10:00:00 and FinTraitement at 10:02:30
				' give 2 minutes 30 seconds.
				Return _DateFin - Me.DateDebut
			End Get
		End Property

		Public ReadOnly Property NombreTotal As Integer
			Get
				Return Elements.Count
			End Get
		End Property

		Public ReadOnly Property NombreOk As Integer
			Get
				' Each element is either FinOk or not, so NombreOk plus NombreErreur always equals
				' NombreTotal. Elements never marked successful are counted as errors.
				Return Elements.Where(Function(elt As ElementTraite) elt.FinOk).Count()
			End Get
		End Property

		Public ReadOnly Property NombreErreur As Integer
			Get
				Return Elements.Where(Function(elt As ElementTraite) Not elt.FinOk).Count()
			End Get
		End Property

		Public ReadOnly Property MessageListeElementsTraites As String
			Get
				Dim chaine As New StringBuilder
				For Each elt As ElementTraite In Elements
					chaine.Append(elt.ToString & Environment.NewLine)
				Next
				Return chaine.ToString

			End Get
		End Property

		Public ReadOnly Property MessageTableauHtmlElementsTraites As String
			Get
				Dim chaine As New StringBuilder

				' Each row from ElementTraite.ToHtmlRow uses the same thin solid inline border as
				' this table. An empty Elements yields a table with no rows.
				chaine.Append("<table style=""border-style:solid; border-width:thin"">")
				For Each elt As ElementTraite In Elements
					chaine.Append(elt.ToHtmlRow)
				Next
				chaine.Append("</table>")

				Return chaine.ToString

			End Get
		End Property

		Public ReadOnly Property MessageFinTraitement As String
			Get
				' _DateFin keeps the default Date value until FinTraitement assigns it, and that
				' is how an unfinished run is detected here.
				If (_DateFin = Nothing) Then
					Return "ERREUR : Le message de fin de traitement ne peut être généré car le traitement est encore en cours !"
				Else
					' Placeholders 0 to 5 receive, in order: start, end, formatted duration,
					' total, OK count and error count.
					Return ("La mise à jour des éléments sélectionnées s'est terminée." &
								  Environment.NewLine & "Bilan :" &
								  Environment.NewLine & "Traitement démarré le {0} et terminé le {1}" &
								  Environment.NewLine & "=> Durée {2}" &
								  Environment.NewLine & "Nombre total d'élément(s) traité(s) : {3}" &
								  Environment.NewLine & "Nombre d'élément(s) correctement mise à jour : {4}" &
								  Environment.NewLine & "Nombre d'élément(s) non mis à jour suite à une erreur : {5}").ToFormatInvariant(
									 DateDebut, DateFin, Duree.ToDurationString, NombreTotal, NombreOk, NombreErreur)
				End If
			End Get
		End Property

#End Region

#Region " Public Methods "

		''' <summary>
		''' Overwrites any earlier end date. Duree and the final message then use this value minus
		''' DateDebut.
		''' </summary>
		Public Sub FinTraitement(ByVal dtFin As Date)
			Me._DateFin = dtFin
		End Sub

#End Region

	End Class

End Namespace
