' Holds one record as auto-implemented properties satisfying IMvt, with no logic of its own. None
' of its properties is computed from another. Date and DateTime properties default to
' Date.MinValue, Integer properties to 0 and String properties to Nothing, so an unset value
' cannot be distinguished from those defaults. Whoever fills the object must therefore set every
' value it needs, including the delay, age and period fields.
Namespace Lordaren.Belterex.Data.GlobalModel
	Public Class Mvt
        Implements IMvt

        Public Property PaysBovin As String Implements IMvt.PaysBovin
        Public Property Bovin As String Implements IMvt.Bovin
        Public Property PaysCheptel As String Implements IMvt.PaysCheptel
        Public Property Cheptel As String Implements IMvt.Cheptel
        Public Property Race As String Implements IMvt.Race
        Public Property Sexe As String Implements IMvt.Sexe
        Public Property TDNais As Date Implements IMvt.TDNais
        Public Property TDentree As Date Implements IMvt.TDentree
        ''' <summary>
        ''' FouMvtInt and FouMvtSor are plain Integers that default to 0 when not assigned.
        ''' </summary>
        Public Property FouMvtInt As Integer Implements IMvt.FouMvtInt
        Public Property FouMvtSor As Integer Implements IMvt.FouMvtSor
        ''' <summary>
        ''' In Visual Basic, Date and DateTime name the same type, so these DateTime properties
        ''' behave exactly like the Date ones around them.
        ''' </summary>
        Public Property TDatMvtSor As DateTime Implements IMvt.TDatMvtSor
        Public Property TDatMvtInt As DateTime Implements IMvt.TDatMvtInt
        Public Property CauseE As String Implements IMvt.CauseE
        Public Property TDsortie As Date Implements IMvt.TDsortie
        Public Property CauseS As String Implements IMvt.CauseS
        Public Property NumTrav As String Implements IMvt.NumTrav
        Public Property TDNotEnt As Date Implements IMvt.TDNotEnt
        Public Property TDNotSor As Date Implements IMvt.TDNotSor
        Public Property CoordVend As String Implements IMvt.CoordVend
        Public Property PaysVend As String Implements IMvt.PaysVend
        Public Property NumVend As String Implements IMvt.NumVend
        Public Property CoordAch As String Implements IMvt.CoordAch
        Public Property PaysAch As String Implements IMvt.PaysAch
        Public Property NumAch As String Implements IMvt.NumAch
        ''' <summary>
        ''' DelaiEntr, DelaiSort, AgeEntree and AgeSortie are stored values that are set from
        ''' outside, and changing any Date property here does not update them.
        ''' </summary>
        Public Property DelaiEntr As Integer Implements IMvt.DelaiEntr
        ''' <summary>
        ''' The Semaine and Mois values are held as strings, so sorting or comparing them is textual
        ''' rather than numeric or by date.
        ''' </summary>
        Public Property SemaineSaisiEntr As String Implements IMvt.SemaineSaisiEntr
        Public Property MoisSaisiEntr As String Implements IMvt.MoisSaisiEntr
        Public Property DelaiSort As Integer Implements IMvt.DelaiSort
        Public Property SemaineSaisiSort As String Implements IMvt.SemaineSaisiSort
        Public Property MoisSaisiSort As String Implements IMvt.MoisSaisiSort
        Public Property MoisReelSort As String Implements IMvt.MoisReelSort
        Public Property MoisReelEntr As String Implements IMvt.MoisReelEntr
        Public Property DatePremVelage As Date Implements IMvt.DatePremVelage

        Public Property AgeEntree As Integer Implements IMvt.AgeEntree
        Public Property AgeSortie As Integer Implements IMvt.AgeSortie
    End Class
End Namespace
