' Carries one record as auto-implemented read/write properties fulfilling IBov, with no validation
' or logic linking members, so each value is exactly what was last assigned, and unset strings
' remain Nothing.
Namespace Lordaren.Belterex.Data.GlobalModel
Public Class Bov
    Implements IBov

    Public Property Race As String Implements IBov.Race


    ''' <summary>
    ''' As a Date value type, this and the other Date members hold Date.MinValue until set, so
    ''' callers must treat that value as unset.
    ''' </summary>
    Public Property DateNaissance As Date Implements IBov.DateNaissance

    Public Property Nom As String Implements IBov.Nom

    Public Property PaysNaisseur As String Implements IBov.PaysNaisseur

    Public Property NumNaisseur As String Implements IBov.NumNaisseur

    Public Property PaysMere As String Implements IBov.PaysMere

    Public Property NumMere As String Implements IBov.NumMere

    Public Property PaysBovin As String Implements IBov.PaysBovin

    Public Property NumBovin As String Implements IBov.NumBovin

    Public Property NumTravail As String Implements IBov.NumTravail

    Public Property Sexe As String Implements IBov.Sexe

    Public Property TypeRacial As String Implements IBov.TypeRacial

    Public Property TypeRacialMere As String Implements IBov.TypeRacialMere

    Public Property TypeRacialPere As String Implements IBov.TypeRacialPere

    Public Property DatePremVelage As Date Implements IBov.DatePremVelage

    Public Property DernRefGen As String Implements IBov.DernRefGen

    Public Property DernDateRefGen As Date Implements IBov.DernDateRefGen

End Class
End Namespace
