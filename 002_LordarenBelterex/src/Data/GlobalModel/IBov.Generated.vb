' Declares a read-write property contract where identifiers come as Pays/Num String pairs
' (PaysNaisseur/NumNaisseur, PaysMere/NumMere, PaysBovin/NumBovin); DateNaissance, DatePremVelage
' and DernDateRefGen are the three Dates and every other member is a String.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Lordaren.Belterex.Data.GlobalModel
  Public Interface IBov

    Property Race() As String
    Property DateNaissance() As Date
    Property Nom() As String
    Property PaysNaisseur() As String
    Property NumNaisseur() As String
    Property PaysMere() As String
    Property NumMere() As String
    Property PaysBovin() As String
    Property NumBovin() As String
    Property NumTravail() As String
    Property Sexe() As String
    Property TypeRacial() As String
    Property TypeRacialMere() As String
    Property TypeRacialPere() As String
    Property DatePremVelage() As Date
    Property DernRefGen() As String
    Property DernDateRefGen() As Date


  End Interface
End Namespace
