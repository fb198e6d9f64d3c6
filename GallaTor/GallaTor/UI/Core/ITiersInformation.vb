Namespace GallaTor.UI.Core

    ''' <summary>
    ''' What a screen shows about a third party (tiers): its identifier, names, town and the
    ''' ready-made labels used in lists and pickers.
    ''' </summary>
    Public Interface ITiersInformation

        ReadOnly Property IdentifiantTiers() As String
        ReadOnly Property DenominationTiers() As String
        ReadOnly Property DenominationCourteTiers() As String
        ReadOnly Property CommuneTiers() As String

        ''' <summary>Holder number only.</summary>
        ReadOnly Property LibelleNumeroDetenteurSeul() As String
        ''' <summary>Holder number with the activity dates.</summary>
        ReadOnly Property LibelleNumeroDetenteurDate() As String
        ''' <summary>Holder number with the short name.</summary>
        ReadOnly Property LibelleNumeroDetenteurNom() As String
        ''' <summary>Holder number with the short name and the activity dates.</summary>
        ReadOnly Property LibelleNumeroDetenteurNomDate() As String
        ''' <summary>Name only.</summary>
        ReadOnly Property LibelleDenominationSeul() As String
        ''' <summary>Name with the activity dates.</summary>
        ReadOnly Property LibelleDenominationDate() As String

    End Interface

End Namespace
