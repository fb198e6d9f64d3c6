' Declares a read-write property contract that is mostly Strings, with two Date members,
' TDatDebAbo and TDatFinAbo, and EstActif typed as Integer rather than Boolean, so callers compare
' it numerically.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface IAboInternet

    Property Cheptel() As String
    Property Civil() As String
    Property Adresse() As String
    Property Adresse2() As String
    Property CPostal() As String
    Property Commune() As String
    Property Service() As String
    Property TDatDebAbo() As Date
    Property TDatFinAbo() As Date
    Property Departement() As String
    Property Pack() As String
    Property CodeService() As String
    Property EstActif() As Integer
    Property CodePack() As String


  End Interface
End Namespace
