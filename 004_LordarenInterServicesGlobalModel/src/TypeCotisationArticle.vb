' Plain property container with no logic; QuantiteFixe defaults to 0 and Facultatif to False until
' assigned.
Option Strict On

Public Class TypeCotisationArticle

    Public Property IdTypeCotisationArticle As Integer
    Public Property CodeTypeCotisation As Integer
    Public Property ModeDecompte As [String]
    Public Property CodeTarifArticle As Integer
    Public Property QuantiteFixe As [Decimal]
    Public Property Facultatif As Boolean

End Class
