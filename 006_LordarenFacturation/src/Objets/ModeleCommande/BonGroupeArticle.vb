Imports System
Imports System.Globalization

Imports GallaTor.Extensions

Namespace Objets.ModeleCommande
''' <summary>
''' A titled group of articles within one form, identified by its rank. Its articles are kept in
''' rank order.
''' </summary>
Public NotInheritable Class BonGroupeArticle

#Region "  Constructeurs  "

	Public Sub New(ByVal bonUniqueId As String,
	  ByVal rang As String,
	  ByVal titre As String,
	  ByVal avecTotalPrix As String,
	  ByVal avecTotalArticles As String)

		Me._BonUniqueId = bonUniqueId
		' The rank is parsed with the invariant culture. Missing or non-numeric text throws and
		' stops the template load.
		Me._Rang = Integer.Parse(rang, CultureInfo.InvariantCulture)
		Me._Titre = titre
		' Same string-to-Boolean conversion as in BonArticle, with no default for an absent
		' attribute.
		Me._AvecTotalPrix = CType(avecTotalPrix, Boolean)
		Me._AvecTotalArticles = CType(avecTotalArticles, Boolean)
    End Sub

#End Region

#Region "  Propriétés  "

    Public ReadOnly Property BonUniqueId() As String
        Get
            Return Me._BonUniqueId
        End Get
    End Property
    Private _BonUniqueId As String

    ''' <summary>Renvoi le Rang du groupe</summary>
	Public ReadOnly Property Rang() As Integer
		Get
			Return Me._Rang
		End Get
	End Property
	Private _Rang As Integer


    ''' <summary>Renvoi le titre</summary>
	Public ReadOnly Property Titre() As String
		Get
			Return Me._Titre
		End Get
	End Property
	Private _Titre As String


    ''' <summary>Renvoi une valeur indiquant si le groupe possède une ligne de total</summary>
    Public ReadOnly Property AvecTotalPrix() As Boolean
        Get
            Return Me._AvecTotalPrix
        End Get
    End Property
    Private _AvecTotalPrix As Boolean


    ''' <summary>Renvoi une valeur indiquant si le groupe possède une ligne de totaux des articles</summary>
    Public ReadOnly Property AvecTotalArticles() As Boolean
        Get
            Return Me._AvecTotalArticles
        End Get
    End Property
    Private _AvecTotalArticles As Boolean


    ''' <summary>Renvoi la liste des articles associés à ce groupe</summary>
	Public ReadOnly Property Articles() As BonArticleDictionary
		Get
			Return Me._Articles
		End Get
	End Property
	Private ReadOnly _Articles As New BonArticleDictionary

    ''' <summary>Renvoi une valeur indiquant le nombre d'articles avec détail liés à ce groupe</summary>
	Public ReadOnly Property NombreArticlesAvecDetail() As Integer
		Get
			' _Articles is ReadOnly and created with the instance, so this branch is never taken.
			If Me.Articles Is Nothing Then
				Return 0
			Else
                Dim result As Integer
                ' For example, three articles of which two have AvecDetail set give 2.
                For Each artComposition As BonArticle In Me.Articles.Values
                    If artComposition.AvecDetail Then result += 1
                Next
                Return result
			End If
		End Get
	End Property

#End Region

End Class
End Namespace
