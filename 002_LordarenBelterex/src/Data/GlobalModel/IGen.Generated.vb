' Declares a read-write property contract of thirty-five members; TDNaiss is the only Date,
' PoidNais, PdsRacInit1, PdsRacInit2 and RangVel are Short, and all others are Strings. Several
' identifiers are split into a CP-prefixed String and a matching String, such as CPBovin with
' Bovin or CPGpm with NumGpm.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface IGen

    Property CTranspl() As String
    Property TDNaiss() As Date
    Property CAvort() As String
    Property CondVel() As String
    Property CJume() As String
    Property PoidNais() As Short
    ''' <summary>
    ''' CodRacInit1 and CodRacInit2 each pair with the Short PdsRacInit member that follows it.
    ''' </summary>
    Property CodRacInit1() As String
    Property PdsRacInit1() As Short
    Property CodRacInit2() As String
    Property PdsRacInit2() As Short
    Property NomMerePor() As String
    Property NomMere() As String
    Property NomPere() As String
    Property CPNumMerePor() As String
    Property NumMerePor() As String
    Property CPNumMere() As String
    Property NumMere() As String
    Property CPNumPere() As String
    Property NumPere() As String
    Property CPBovin() As String
    Property Bovin() As String
    Property RacMerePor() As String
    Property RangVel() As Short
    Property Race() As String
    Property Sexe() As String
    Property CPNaisseur() As String
    Property Naisseur() As String
    Property IndEcbCert() As String
    Property CodOrga() As String
    Property CPGpm() As String
    Property NumGpm() As String
    Property NomGpm() As String
    Property IndicateurTypeFiliation() As String
    Property RacPere() As String
    Property Nom() As String


  End Interface
End Namespace
