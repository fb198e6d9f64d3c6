' Declares a read-write property contract of thirteen members, all String except TDFin, the only
' Date; implementers must supply a getter and setter for each, since none is ReadOnly.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface IAdr

    Property PaysCheptel() As String
    Property Cheptel() As String
    Property Civil() As String
    Property Nom() As String
    Property Tel1() As String
    Property Tel2() As String
    Property Fax() As String
    Property Adresse() As String
    Property Adresse2() As String
    Property CPostal() As String
    Property Commune() As String
    Property TDFin() As Date
    Property Departement() As String


  End Interface
End Namespace
