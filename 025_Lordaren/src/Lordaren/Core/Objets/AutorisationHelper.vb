' Turns an authorisation rule into a yes or no for one user and one organisation, and the base
' entity classes call it each time their organisation changes. Undefined, never-allowed and
' unrecognised rules give False, and the two organisation-based rules give False when no
' organisation is passed.
Imports Lordaren.InterServices.Objets

Namespace Lordaren.Core.Objets
    Friend Module AutorisationHelper
        Public Function GiveAutorisation(ByVal regle As RegleAutorisationEntite, _
                                         ByVal user As Progs.Objets.Security.LordarenUser, _
                                         ByVal org As Organisme) As Boolean
            Select Case regle
                Case RegleAutorisationEntite.NonDefini, _
                     RegleAutorisationEntite.JamaisAutorise
                    Return False

                Case RegleAutorisationEntite.ToujoursAutorise
                    Return True

                ' Compares by reference with Is, so a different Organisme instance with the same
                ' identifier gives False.
                Case RegleAutorisationEntite.SelonOrganismeAppartenance
                    Return (org IsNot Nothing AndAlso org Is user.Organisme)

                Case RegleAutorisationEntite.SelonOrganismesAutorises
                    Return (org IsNot Nothing AndAlso user.AllowedOrganismes.Contains(org))

                Case Else
                    Return False
            End Select
        End Function
    End Module
End Namespace
