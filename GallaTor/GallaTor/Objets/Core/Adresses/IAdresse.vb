Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' A postal address with its contact details, read-only. Lines follow the French postal
    ''' layout: two recipient lines, a complement, the street, a special distribution line
    ''' (BP, lieu-dit), then postcode and town, then the country.
    ''' </summary>
    Public Interface IAdresse

        ReadOnly Property Destinataire1() As String
        ReadOnly Property Destinataire2() As String
        ReadOnly Property ComplementAdresse() As String
        ReadOnly Property AdresseVoie() As String
        ReadOnly Property DistributionSpeciale() As String
        ReadOnly Property CodePostal() As String
        ReadOnly Property Commune() As String
        ''' <summary>Postcode and town on one line.</summary>
        ReadOnly Property CodePostalCommune() As String
        ReadOnly Property Pays() As String

        ReadOnly Property Telephone1() As String
        ReadOnly Property Telephone1Formatted() As String
        ReadOnly Property Telephone2() As String
        ReadOnly Property Telephone2Formatted() As String
        ReadOnly Property Fax() As String
        ReadOnly Property FaxFormatted() As String
        ReadOnly Property Mail() As String
        ReadOnly Property NomContact() As String

        ''' <summary>The address lines without the recipients.</summary>
        ReadOnly Property AdresseSeuleFormatted() As String
        ''' <summary>Recipients and address lines, without the country.</summary>
        ReadOnly Property AdresseCompleteFormatted() As String
        ReadOnly Property AdresseCompleteAvecPaysFormatted() As String
        ReadOnly Property AdresseCompleteTelFaxFormatted() As String
        ReadOnly Property AdresseCompleteAvecPaysTelFaxFormatted() As String
        ReadOnly Property TelephonesFormatted() As String
        ReadOnly Property TelephonesFaxFormatted() As String

        ''' <summary>True when the recipients and postal lines of both addresses are the same.</summary>
        Function CompareAdresse(ByVal otherAdresse As IAdresse) As Boolean

    End Interface

End Namespace
