Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' A postal address whose lines and contact details can be changed, one by one or all at
    ''' once from another address (<see cref="SetCompleteAdresse"/>).
    ''' </summary>
    Public Interface IUpdatableAdresse
        Inherits IAdresse

        Shadows Property Destinataire1() As String
        Shadows Property Destinataire2() As String
        Shadows Property ComplementAdresse() As String
        Shadows Property AdresseVoie() As String
        Shadows Property DistributionSpeciale() As String
        Shadows Property CodePostal() As String
        Shadows Property Commune() As String
        Shadows Property Pays() As String
        Shadows Property Telephone1() As String
        Shadows Property Telephone2() As String
        Shadows Property Fax() As String
        Shadows Property Mail() As String

        ''' <summary>Replaces every line and contact detail by those of <paramref name="adr"/>.</summary>
        Sub SetCompleteAdresse(ByVal adr As IAdresse)

    End Interface

End Namespace
