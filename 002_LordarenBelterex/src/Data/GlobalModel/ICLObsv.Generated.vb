' Declares a read-write property contract where the seven members NumLact through Uree are Short,
' so no value beyond -32768 to 32767 fits them; DatePassUL and DateAnaEch are Dates and the rest
' Strings.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface ICLObsv

    Property DatePassUL() As Date
    Property Bovin() As String
    Property CauseAbsTaux() As String
    Property EtatFecObs() As String
    Property NumLact() As Short
    Property Lai24H() As Short
    Property TB() As Short
    Property TP() As Short
    Property TA() As Short
    Property Cellule() As Short
    Property Uree() As Short
    Property DateAnaEch() As Date
    Property UL() As String
    Property Race() As String
    Property Cheptel() As String
    Property Departement() As String


  End Interface
End Namespace
