Imports Lordaren.Elevage.Objets
Namespace Global.Lordaren.Elevage.Process.MajIC

	''' -----------------------------------------------------------------------------
	''' Project	 : Lordaren.Elevage.Objets
	''' Class	 : MajIC.ElementEventArgs
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Classe permettant de gérer les informations "élément" sous la forme d'un paramètre d'évènement
	''' </summary>
	''' -----------------------------------------------------------------------------
	Public NotInheritable Class ElementEventArgs
		Inherits EventArgs

#Region " Attributes "

		''' <summary>
		''' May be Nothing; the constructor does not check it.
		''' </summary>
		Private _Element As Objets.MajIC.Element

#End Region

#Region " Constructor "

		''' <summary>
		''' Constructeur classique
		''' </summary>
		''' <param name="element">Element de config concerné par l'évènement</param>
		Public Sub New(ByVal element As Objets.MajIC.Element)
			' The element is kept as passed; it is not copied.
			MyBase.New()
			Me._Element = element
		End Sub

#End Region

#Region " Properties "

		Public ReadOnly Property Element As Objets.MajIC.Element
			Get
				Return Me._Element
			End Get
		End Property

#End Region

	End Class

End Namespace
