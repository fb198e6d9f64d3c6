Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' A short address (civility, name, two address lines, postcode and town) with its
    ''' contact details, read-only. <see cref="ToAdresse()"/> gives the full <see cref="Adresse"/>.
    ''' </summary>
    Public Interface ISimpleAdresse

        ReadOnly Property Civilite() As String
        ReadOnly Property Nom() As String
        ''' <summary>Civility and name.</summary>
        ReadOnly Property NomComplet() As String
        ReadOnly Property Adresse1() As String
        ReadOnly Property Adresse2() As String
        ReadOnly Property CodePostal() As String
        ReadOnly Property Commune() As String
        ReadOnly Property CodePostalCommuneComplet() As String

        ReadOnly Property Telephone1() As String
        ReadOnly Property Telephone1Formatted() As String
        ReadOnly Property Telephone2() As String
        ReadOnly Property Telephone2Formatted() As String
        ReadOnly Property Fax() As String
        ReadOnly Property FaxFormatted() As String
        ReadOnly Property Mail() As String
        ReadOnly Property NomContact() As String

        ReadOnly Property AdresseCompleteFormatted() As String
        ReadOnly Property AdresseCompleteTelFaxFormatted() As String

        Function CompareAdresse(ByVal otherAdresse As ISimpleAdresse) As Boolean

        ''' <summary>The same address as a full <see cref="Adresse"/>, without country.</summary>
        Function ToAdresse() As Adresse
        ''' <summary>The same address as a full <see cref="Adresse"/> in the given country.</summary>
        Function ToAdresse(ByVal pays As String) As Adresse

    End Interface

End Namespace
