' Records the result of processing one configuration element for BilanTraitement. The element's
' title and id are copied at construction. The outcome stays an error, with zero duration and zero
' records, until ProcessTraitementOk marks it successful. ToString and ToHtmlRow render the same
' data as a text line and as a five-cell HTML row, which BilanTraitement's message properties
' concatenate.
Imports Lordaren.Elevage.Objets
Imports GallaTor.Extensions

Namespace Global.Lordaren.Elevage.Process.MajIC

#Region " ElementTraite "

	''' -----------------------------------------------------------------------------
	''' Project	 : Lordaren.Elevage.Traitement
	''' Class	 : MajIC.ElementTraite
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Représente un élément de configuration traité
	''' (dans le cadre d'un bilan de traitement)
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public NotInheritable Class ElementTraite

#Region " Attributes "

		Private _FinOk As Boolean
		Private _Duree As TimeSpan
		Private _NbEnr As Integer
		Private _TitreElement As String
		Private _IdElement As Integer

#End Region

#Region " Constructors "

		Public Sub New(
		   ByVal elt As Objets.MajIC.Element
		  )

			If (elt Is Nothing) Then
				Throw New ArgumentNullException("elt")
			End If

			' Copies only the title and id, so later changes to the source element do not affect
			' this entry.
			_TitreElement = elt.Titre
			_IdElement = elt.IdElement

			'Par défaut, la fin est en erreur (correctement traitée si modifiée explicitement)
			_FinOk = False
			' Zero duration and zero records are kept for any element never passed to
			' ProcessTraitementOk.
			_Duree = TimeSpan.Zero
			_NbEnr = 0

		End Sub

#End Region

#Region " Properties "

		Public ReadOnly Property NomElement As String
			Get
				' Example: title "Bovins" and id 12 give "Bovins (ID:12)".
				Return "{0} (ID:{1})".ToFormat(TitreElement, IdElement)
			End Get
		End Property

		Public ReadOnly Property TitreElement As String
			Get
				Return _TitreElement
			End Get
		End Property

		Public ReadOnly Property IdElement As Integer
			Get
				Return _IdElement
			End Get
		End Property

		Public ReadOnly Property FinOk() As Boolean
			Get
				Return Me._FinOk
			End Get
		End Property

		Public ReadOnly Property NombreEnregistrements As Integer
			Get
				Return Me._NbEnr
			End Get
		End Property

		Public ReadOnly Property Duree As TimeSpan
			Get
				Return Me._Duree
			End Get
		End Property

#End Region

#Region " Public Methods "

		Public Sub ProcessTraitementOk(
		  ByVal duree As TimeSpan,
		  ByVal nbEnr As Integer
		  )

			' This is the only place where success, duration and record count are set, and it
			' cannot be undone. So a failed element always reports zero time and zero records.
			Me._FinOk = True
			Me._Duree = duree
			Me._NbEnr = nbEnr

		End Sub

		Public Function ToHtmlRow() As String
			If (Not _FinOk) Then
				' The cells are id, title, status text, formatted duration and record count. The
				' two branches differ only in the status word, ERREUR or OK.
				Return "<tr><td style=""border-style:solid; border-width:thin""> {0} </td><td style=""border-style:solid; border-width:thin""> {1} </td><td style=""border-style:solid; border-width:thin""> {2} </td><td style=""border-style:solid; border-width:thin""> {3} </td><td style=""border-style:solid; border-width:thin""> {4} </td></tr>".ToFormat(
				  IdElement, TitreElement, "ERREUR", Duree.ToDurationString, NombreEnregistrements)
			Else
				Return "<tr><td style=""border-style:solid; border-width:thin""> {0} </td><td style=""border-style:solid; border-width:thin""> {1} </td><td style=""border-style:solid; border-width:thin""> {2} </td><td style=""border-style:solid; border-width:thin""> {3} </td><td style=""border-style:solid; border-width:thin""> {4} </td></tr>".ToFormat(
				  IdElement, TitreElement, "OK", Duree.ToDurationString, NombreEnregistrements)
			End If

		End Function

		Public Overrides Function ToString() As String
			If (Not _FinOk) Then
				' Example: a successful element with 350 records gives "Bovins (ID:12) - OK [Tps:
				' ... / Enr: 350]", where the duration text comes from ToDurationString.
				Return "{0} - ERREUR [Tps: {1} / Enr: {2}]".ToFormat(
				  NomElement, Duree.ToDurationString, NombreEnregistrements)
			Else
				Return "{0} - OK [Tps: {1} / Enr: {2}]".ToFormat(
				  NomElement, Duree.ToDurationString, NombreEnregistrements)
			End If

		End Function

#End Region

	End Class

#End Region

End Namespace
