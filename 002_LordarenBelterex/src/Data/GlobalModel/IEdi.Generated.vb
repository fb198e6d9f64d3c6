' Declares a read-write property contract whose page and count members are Short, with three
' Dates, DateEdit, DateDebPer and DateFinPer, while Cheptel and TypDoc are Strings.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface IEdi

    Property Cheptel() As String
    Property DateEdit() As Date
    Property NombrePages() As Short
    Property TypDoc() As String
    Property PremFolio() As Short
    Property NombreBovValid() As Short
    Property NombreBovAValid() As Short
    Property DateDebPer() As Date
    Property DateFinPer() As Date


  End Interface
End Namespace
