' Declares a read-write property contract of nine members, all String except the two Dates
' TDDebCon and TDFinCon.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface IEcb

    Property PaysCheptel() As String
    Property Cheptel() As String
    Property TDDebCon() As Date
    Property CodeRace() As String
    Property TypeContrat() As String
    Property CodeCps() As String
    Property TypeProg() As String
    Property CodeFinContrat() As String
    Property TDFinCon() As Date


  End Interface
End Namespace
