' Declares a read-write property contract of twenty-six members: four Integers (the three Nombre
' counts and IdentifiantNumerique), four Dates (TDNotif, TDEvt, TDEnvoi, DateHeureEvt) and Strings
' for all others, including HeureEvt and the Semaine and Mois fields.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface ICirc

    Property Identifiant() As String
    Property TypeExpNot() As String
    Property PaysCheptelNot() As String
    Property CheptelNot() As String
    Property PaysNumAgrementNot() As String
    Property NumAgrementNot() As String
    Property SirenNot() As String
    Property RefExt() As String
    Property TypeCirc() As String
    Property TDNotif() As Date
    Property ModeNotif() As String
    Property TDEvt() As Date
    Property HeureEvt() As String
    Property NombreOvins() As Integer
    Property NombreCaprins() As Integer
    Property NombreMorts() As Integer
    Property CamionVide() As String
    Property Observation() As String
    Property TDEnvoi() As Date
    Property Departement() As String
    ''' <summary>
    ''' Integer member kept alongside the String Identifiant; implementers must supply both.
    ''' </summary>
    Property IdentifiantNumerique() As Integer
    Property SemaineNotif() As String
    Property MoisNotif() As String
    Property DateHeureEvt() As Date
    Property SemaineEvt() As String
    Property MoisEvt() As String


  End Interface
End Namespace
