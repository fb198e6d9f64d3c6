Namespace GallaTor.UI.Core

    ''' <summary>
    ''' What a screen shows about a third party (tiers): its identifier, names and town.
    ''' </summary>
    Public Interface ITiersInformation

        ReadOnly Property IdentifiantTiers() As String
        ReadOnly Property DenominationTiers() As String
        ReadOnly Property DenominationCourteTiers() As String
        ReadOnly Property CommuneTiers() As String

    End Interface

End Namespace
