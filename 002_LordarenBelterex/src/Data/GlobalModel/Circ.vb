' Carries one record as independent auto-implemented properties that implement ICirc, and the
' class computes and checks nothing.
Imports GallaTor.Core

Namespace Lordaren.Belterex.Data.GlobalModel
Public Class Circ
    Implements ICirc

    ''' <summary>
    ''' The empty constructor leaves strings as Nothing, counts at 0 and every Date at
    ''' Date.MinValue, so a date that was never set reads as Date.MinValue.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Identifiant and IdentifiantNumerique are stored separately, and nothing here keeps one in
    ''' step with the other.
    ''' </summary>
    Public Property Identifiant As String Implements ICirc.Identifiant

    Public Property TypeExpNot As String Implements ICirc.TypeExpNot

    Public Property PaysCheptelNot As String Implements ICirc.PaysCheptelNot

    Public Property CheptelNot As String Implements ICirc.CheptelNot

    Public Property PaysNumAgrementNot As String Implements ICirc.PaysNumAgrementNot

    Public Property NumAgrementNot As String Implements ICirc.NumAgrementNot

    Public Property SirenNot As String Implements ICirc.SirenNot

    Public Property RefExt As String Implements ICirc.RefExt

    Public Property TypeCirc As String Implements ICirc.TypeCirc

    ''' <summary>
    ''' SemaineNotif and MoisNotif are plain strings set by callers, not derived from TDNotif, so
    ''' changing TDNotif alone leaves them stale.
    ''' </summary>
    Public Property TDNotif As Date Implements ICirc.TDNotif

    Public Property ModeNotif As String Implements ICirc.ModeNotif

    Public Property TDEvt As Date Implements ICirc.TDEvt

    Public Property HeureEvt As String Implements ICirc.HeureEvt

    Public Property NombreOvins As Integer Implements ICirc.NombreOvins

    Public Property NombreCaprins As Integer Implements ICirc.NombreCaprins

    Public Property NombreMorts As Integer Implements ICirc.NombreMorts

    Public Property CamionVide As String Implements ICirc.CamionVide

    Public Property Observation As String Implements ICirc.Observation

    Public Property TDEnvoi As Date Implements ICirc.TDEnvoi

    Public Property Departement As String Implements ICirc.Departement

    Public Property IdentifiantNumerique As Integer Implements ICirc.IdentifiantNumerique

    Public Property SemaineNotif As String Implements ICirc.SemaineNotif

    Public Property MoisNotif As String Implements ICirc.MoisNotif

    ''' <summary>
    ''' DateHeureEvt is not built from TDEvt and HeureEvt, and SemaineEvt and MoisEvt are not built
    ''' from it, so an update to the event time must set all of them.
    ''' </summary>
    Public Property DateHeureEvt As Date Implements ICirc.DateHeureEvt

    Public Property SemaineEvt As String Implements ICirc.SemaineEvt

    Public Property MoisEvt As String Implements ICirc.MoisEvt
End Class
End Namespace
