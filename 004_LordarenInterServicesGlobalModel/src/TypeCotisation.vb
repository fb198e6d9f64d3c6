' Holds one record's settings as auto-implemented properties with no logic of their own; unset
' numeric and Boolean members read as 0 or False, and String members as Nothing.
Option Strict On

Public Class TypeCotisation

    Public Property IdTypeCotisation As Integer
    Public Property CodeCampagne As String
    ''' <summary>
    ''' Bracketed [String] is an escaped identifier and is the same type as plain String.
    ''' </summary>
    Public Property Espece As [String]
    Public Property CodeOrganisme As String
    Public Property CodePrestation As Integer
    Public Property TauxMinRemiseNotifElectronique As Integer
    Public Property AvecRemiseNotifElectronique As Boolean
    ''' <summary>
    ''' Decimal rather than Integer, so fractional values can be stored; this and MaxNombreBovins
    ''' both default to 0.
    ''' </summary>
    Public Property MinNombreBovins As [Decimal]
    Public Property MaxNombreBovins As [Decimal]
    Public Property Libelle As String
    Public Property ModeSelection As [String]
    Public Property DepartementSelection As [String]
    Public Property SousTypeCotisation As [String]
    Public Property AvecRemboursementN98 As Boolean
    Public Property FranchiseRemboursementN98 As Integer
    ''' <summary>
    ''' An unset value reads as DateTime.MinValue, not Nothing, because DateTime is a value type.
    ''' </summary>
    Public Property DateRechActifOC As DateTime
    Public Property OnlyActifsDateJour As Boolean
    Public Property AvecForfaitNotifElec As Boolean
    Public Property AvecCotisationCpb As Boolean
    Public Property AvecDocCircOC As Boolean
    Public Property AvecForfaitElevageVolaille As Boolean
    Public Property AvecDetailVolaille As Boolean
    Public Property AvecFactBouclesN10 As Boolean
    Public Property AvecFactBouclesR2Elec As Boolean
    Public Property NombreBovinsArrondi As Boolean
    Public Property AvecArticleFacultatif As Boolean
    Public Property CodeBarreVersion As Integer
    Public Property TitreArticleFacultatif As [String]

End Class
