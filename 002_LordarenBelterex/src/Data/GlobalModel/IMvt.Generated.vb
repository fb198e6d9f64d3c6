' Declares a read-write property contract of thirty-five members, most of them in Entr/Sor pairs
' such as TDentree/TDsortie, TDNotEnt/TDNotSor, DelaiEntr/DelaiSort and AgeEntree/AgeSortie. Eight
' members are Dates, six are Integers (the Fou, Delai and Age members) and the rest are Strings,
' including the Semaine and Mois members.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface IMvt

    Property PaysBovin() As String
    Property Bovin() As String
    Property PaysCheptel() As String
    Property Cheptel() As String
    Property Race() As String
    Property Sexe() As String
    Property TDNais() As Date
    Property TDentree() As Date
    Property FouMvtInt() As Integer
    Property FouMvtSor() As Integer
    Property TDatMvtSor() As Date
    Property TDatMvtInt() As Date
    Property CauseE() As String
    Property TDsortie() As Date
    Property CauseS() As String
    Property NumTrav() As String
    Property TDNotEnt() As Date
    Property TDNotSor() As Date
    ''' <summary>
    ''' The Vend and Ach sides each use a Coord, Pays and Num String triple.
    ''' </summary>
    Property CoordVend() As String
    Property PaysVend() As String
    Property NumVend() As String
    Property CoordAch() As String
    Property PaysAch() As String
    Property NumAch() As String
    Property DelaiEntr() As Integer
    Property SemaineSaisiEntr() As String
    Property MoisSaisiEntr() As String
    Property DelaiSort() As Integer
    Property SemaineSaisiSort() As String
    Property MoisSaisiSort() As String
    Property MoisReelSort() As String
    Property MoisReelEntr() As String
    Property DatePremVelage() As Date
    Property AgeEntree() As Integer
    Property AgeSortie() As Integer


  End Interface
End Namespace
