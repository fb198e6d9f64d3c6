' Holds one article line of an order form group, built from text attribute values and then
' read-only. Ranks are parsed as invariant integers and the two flags go through VB Boolean
' conversion. The group rank plus the article rank yield the suffix used to name the controls tied
' to the article.
Imports GallaTor.Extensions

Namespace Objets.ModeleCommande
Public NotInheritable Class BonArticle

#Region "  Constructeur  "

	Public Sub New(ByVal bonUniqueId As String,
	  ByVal rangGroupe As String,
	  ByVal rang As String,
	  ByVal codeCategorieArticle As String,
	  ByVal codeReferenceArticle As String,
	  ByVal [readOnly] As String,
	  ByVal avecDetail As String)

		Me._BonUniqueId = bonUniqueId
		' Integer.Parse with the invariant culture throws on a null, empty or non-numeric rank, so
		' a malformed rank stops construction.
		Me._RangGroupe = Integer.Parse(rangGroupe, System.Globalization.CultureInfo.InvariantCulture)
		Me._Rang = Integer.Parse(rang, System.Globalization.CultureInfo.InvariantCulture)
		Me._CodeCategorieArticle = codeCategorieArticle
		Me._CodeReferenceArticle = codeReferenceArticle
		' CType on a String accepts "True" or "False" in any case, or a numeric text where any
		' non-zero value means True; any other text throws InvalidCastException.
		Me._ReadOnly = CType([readOnly], Boolean)
		Me._AvecDetail = CType(avecDetail, Boolean)
    End Sub

#End Region

#Region "  Propriétés  "

    Public ReadOnly Property BonUniqueId() As String
        Get
            Return Me._BonUniqueId
        End Get
    End Property
    ''' <summary>
    ''' The owning order's id, kept so that errors raised by the dictionaries can name the order.
    ''' </summary>
    Private _BonUniqueId As String


    ''' <summary>Renvoi le rang de Groupe</summary>
	Public ReadOnly Property RangGroupe() As Integer
		Get
			Return Me._RangGroupe
		End Get
	End Property
	Private _RangGroupe As Integer


	''' <summary>Renvoi le rang de l'article</summary>
	Public ReadOnly Property Rang() As Integer
		Get
			Return Me._Rang
		End Get
	End Property
	Private _Rang As Integer


	''' <summary>ReadOnly</summary>
	Public ReadOnly Property [ReadOnly]() As Boolean
		Get
			Return Me._ReadOnly
		End Get
	End Property
	Private _ReadOnly As Boolean


	''' <summary>Renvoi le code de catégorie de l'article</summary>
	Public ReadOnly Property CodeCategorieArticle() As String
		Get
			Return Me._CodeCategorieArticle
		End Get
	End Property
	Private _CodeCategorieArticle As String


	''' <summary>Renvoi le code de la référence Article</summary>
	Public ReadOnly Property CodeReferenceArticle() As String
		Get
			Return Me._CodeReferenceArticle
		End Get
	End Property
	Private _CodeReferenceArticle As String

    Public ReadOnly Property AvecDetail() As Boolean
        Get
            Return Me._AvecDetail
        End Get
    End Property
    Private _AvecDetail As Boolean

#End Region

#Region "  Méthodes  "

    ''' <summary>Renvoi le suffixe d'identifiant des controles liés à cet article</summary>
    Public ReadOnly Property RangControleSuffix() As String
        Get
            Return BuildControleSuffixe(Me.RangGroupe, Me.Rang)
        End Get
    End Property

    ''' <summary>Renvoi le suffixe d'identifiant des controles liés à un article</summary>
    Friend Shared Function BuildControleSuffixe(ByVal rangGroupe As Integer, rangArticle As Integer) As String
        ' Joins the group rank and the article rank into one suffix: group 2, article 5 gives
        ' "_2x5". Each (group, article) pair gives its own suffix.
        Return "_{0}x{1}".ToFormatInvariant(rangGroupe, rangArticle)
    End Function

#End Region

End Class
End Namespace
