''' <summary>
''' A category applies from DateDebValidite to DateFinValidite. Both are Date values, so neither can
''' be Nothing, and an unset one reads as Date.MinValue, which puts that end of the range in year 1.
''' The strings start as Nothing despite their remarks.
''' </summary>
Public Class CategorieAtmVolailles
    ''' <summary>
    ''' Identifiant de la catégorie de volailles
    ''' </summary>
    ''' <remarks>Clé primaire</remarks>
    Public Property IdCategorieAtmVolaille As Integer

    ''' <summary>
    ''' Type de volailles (Pondeuses standard, Pondeuses bio, Griller type 1...)
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property TypeVolaille As String

    ''' <summary>
    ''' Date de début de validité
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property DateDebValidite As Date

    ''' <summary>
    ''' Date de fin de validité
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property DateFinValidite As Date

    ''' <summary>
    ''' Code organisme
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property CodeOrganisme As String

    ''' <summary>
    ''' Code catégorie
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property CodeCategorie As String

    ''' <summary>
    ''' Code référence
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property CodeReference As String


End Class
