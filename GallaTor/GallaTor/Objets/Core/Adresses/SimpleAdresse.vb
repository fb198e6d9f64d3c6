Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' A short address (civility, name, two address lines, postcode and town) with its contact
    ''' details, held by the entities that implement <see cref="ISimpleAdresse"/>. Values are set
    ''' through the Set* methods; a Nothing value is stored as an empty string.
    ''' </summary>
    <Serializable()> _
    Public Class SimpleAdresse
        Implements ISimpleAdresse

#Region " Champs "

        ''' <summary>
        ''' Like the Adresse fields, these start as empty strings and the setters map Nothing to an
        ''' empty string, so NomComplet, CodePostalCommuneComplet and the comparison can call Trim
        ''' on them.
        ''' </summary>
        Private _Civilite As String = String.Empty
        Private _Nom As String = String.Empty
        Private _Adresse1 As String = String.Empty
        Private _Adresse2 As String = String.Empty
        Private _CodePostal As String = String.Empty
        Private _Commune As String = String.Empty
        Private _Telephone1 As String = String.Empty
        Private _Telephone2 As String = String.Empty
        Private _Fax As String = String.Empty
        Private _Mail As String = String.Empty
        Private _NomContact As String = String.Empty

#End Region

#Region " Modification "

        Public Sub SetCivil(ByVal value As String)
            ' Text is stored untrimmed. Trimming happens only when the name is joined or the
            ' address is compared.
            _Civilite = If(value, String.Empty)
        End Sub

        Public Sub SetNom(ByVal value As String)
            _Nom = If(value, String.Empty)
        End Sub

        Public Sub SetAdresse1(ByVal value As String)
            _Adresse1 = If(value, String.Empty)
        End Sub

        Public Sub SetAdresse2(ByVal value As String)
            _Adresse2 = If(value, String.Empty)
        End Sub

        Public Sub SetCPostal(ByVal value As String)
            _CodePostal = If(value, String.Empty)
        End Sub

        Public Sub SetCommune(ByVal value As String)
            _Commune = If(value, String.Empty)
        End Sub

        Public Sub SetTel1(ByVal value As String)
            _Telephone1 = If(value, String.Empty)
        End Sub

        Public Sub SetTel2(ByVal value As String)
            _Telephone2 = If(value, String.Empty)
        End Sub

        Public Sub SetFax(ByVal value As String)
            _Fax = If(value, String.Empty)
        End Sub

        Public Sub SetMail(ByVal value As String)
            _Mail = If(value, String.Empty)
        End Sub

        Public Sub SetNomContact(ByVal value As String)
            _NomContact = If(value, String.Empty)
        End Sub

        ''' <summary>Replaces every field by those of <paramref name="source"/>; Nothing empties the address.</summary>
        Public Sub SetCompleteAdresse(ByVal source As ISimpleAdresse)
            ' Replacing a Nothing source by a fresh SimpleAdresse empties every field through the
            ' same setter calls. Eleven fields are copied, so a new field needs a line here and in
            ' ToAdresse.
            If source Is Nothing Then source = New SimpleAdresse()
            SetCivil(source.Civilite)
            SetNom(source.Nom)
            SetAdresse1(source.Adresse1)
            SetAdresse2(source.Adresse2)
            SetCPostal(source.CodePostal)
            SetCommune(source.Commune)
            SetTel1(source.Telephone1)
            SetTel2(source.Telephone2)
            SetFax(source.Fax)
            SetMail(source.Mail)
            SetNomContact(source.NomContact)
        End Sub

#End Region

#Region " ISimpleAdresse "

        Public ReadOnly Property Civilite() As String Implements ISimpleAdresse.Civilite
            Get
                Return _Civilite
            End Get
        End Property

        Public ReadOnly Property Nom() As String Implements ISimpleAdresse.Nom
            Get
                Return _Nom
            End Get
        End Property

        ''' <summary>"M. DUPONT"; either part may be missing.</summary>
        Public ReadOnly Property NomComplet() As String Implements ISimpleAdresse.NomComplet
            Get
                ' For example, civility "M." and name "DUPONT" give "M. DUPONT". An empty civility
                ' gives "DUPONT" with no leading space, because of the outer Trim.
                Return (_Civilite.Trim() & " " & _Nom.Trim()).Trim()
            End Get
        End Property

        Public ReadOnly Property Adresse1() As String Implements ISimpleAdresse.Adresse1
            Get
                Return _Adresse1
            End Get
        End Property

        Public ReadOnly Property Adresse2() As String Implements ISimpleAdresse.Adresse2
            Get
                Return _Adresse2
            End Get
        End Property

        Public ReadOnly Property CodePostal() As String Implements ISimpleAdresse.CodePostal
            Get
                Return _CodePostal
            End Get
        End Property

        Public ReadOnly Property Commune() As String Implements ISimpleAdresse.Commune
            Get
                Return _Commune
            End Get
        End Property

        ''' <summary>"67000 STRASBOURG"; either part may be missing.</summary>
        Public ReadOnly Property CodePostalCommuneComplet() As String Implements ISimpleAdresse.CodePostalCommuneComplet
            Get
                ' This follows the same rule as Adresse.CodePostalCommune: "67000" with an empty
                ' town gives "67000".
                Return (_CodePostal.Trim() & " " & _Commune.Trim()).Trim()
            End Get
        End Property

        Public ReadOnly Property Telephone1() As String Implements ISimpleAdresse.Telephone1
            Get
                Return _Telephone1
            End Get
        End Property

        Public ReadOnly Property Telephone1Formatted() As String Implements ISimpleAdresse.Telephone1Formatted
            Get
                ' This uses the formatter from Adresse, so both address classes format numbers the
                ' same way.
                Return Adresse.FormatTelephone(_Telephone1)
            End Get
        End Property

        Public ReadOnly Property Telephone2() As String Implements ISimpleAdresse.Telephone2
            Get
                Return _Telephone2
            End Get
        End Property

        Public ReadOnly Property Telephone2Formatted() As String Implements ISimpleAdresse.Telephone2Formatted
            Get
                Return Adresse.FormatTelephone(_Telephone2)
            End Get
        End Property

        Public ReadOnly Property Fax() As String Implements ISimpleAdresse.Fax
            Get
                Return _Fax
            End Get
        End Property

        Public ReadOnly Property FaxFormatted() As String Implements ISimpleAdresse.FaxFormatted
            Get
                Return Adresse.FormatTelephone(_Fax)
            End Get
        End Property

        Public ReadOnly Property Mail() As String Implements ISimpleAdresse.Mail
            Get
                Return _Mail
            End Get
        End Property

        Public ReadOnly Property NomContact() As String Implements ISimpleAdresse.NomContact
            Get
                Return _NomContact
            End Get
        End Property

        ''' <summary>Name, the two address lines and postcode-town, one non-empty line each.</summary>
        Public ReadOnly Property AdresseCompleteFormatted() As String Implements ISimpleAdresse.AdresseCompleteFormatted
            Get
                ' A new Adresse is built on each read, and its layout is used. For example, "M.",
                ' "DUPONT", "1 rue X", an empty second line, "67000" and "STRASBOURG" give "M.
                ' DUPONT", "1 rue X" and "67000 STRASBOURG" on three lines. The empty line is
                ' dropped, and the country is empty so it does not appear.
                Return ToAdresse().AdresseCompleteFormatted
            End Get
        End Property

        ''' <summary>The complete address followed by the phones and fax line.</summary>
        Public ReadOnly Property AdresseCompleteTelFaxFormatted() As String Implements ISimpleAdresse.AdresseCompleteTelFaxFormatted
            Get
                ' The phone and fax line comes from Adresse.TelephonesFaxFormatted, applied to the
                ' copied raw values.
                Return ToAdresse().AdresseCompleteTelFaxFormatted
            End Get
        End Property

        ''' <summary>
        ''' Compares civility, name, address lines, postcode and town, ignoring surrounding spaces.
        ''' Phones, fax, mail and contact are not compared.
        ''' </summary>
        Public Function CompareAdresse(ByVal otherAdresse As ISimpleAdresse) As Boolean Implements ISimpleAdresse.CompareAdresse
            ' Nothing never matches any address.
            If otherAdresse Is Nothing Then Return False
            ' This uses the same rule as Adresse: surrounding spaces and Nothing are ignored, but
            ' case matters, so "Dupont" and "DUPONT" differ.
            Return Adresse.SameText(_Civilite, otherAdresse.Civilite) _
                AndAlso Adresse.SameText(_Nom, otherAdresse.Nom) _
                AndAlso Adresse.SameText(_Adresse1, otherAdresse.Adresse1) _
                AndAlso Adresse.SameText(_Adresse2, otherAdresse.Adresse2) _
                AndAlso Adresse.SameText(_CodePostal, otherAdresse.CodePostal) _
                AndAlso Adresse.SameText(_Commune, otherAdresse.Commune)
        End Function

        Public Function ToAdresse() As Adresse Implements ISimpleAdresse.ToAdresse
            ' With an empty country, the formatted outputs of the returned Adresse carry no
            ' country line, because JoinLines drops blank values.
            Return ToAdresse(String.Empty)
        End Function

        ''' <summary>
        ''' The full address: the complete name as first recipient, the first line as street and
        ''' the second as special distribution, so the lines keep their order.
        ''' </summary>
        Public Function ToAdresse(ByVal pays As String) As Adresse Implements ISimpleAdresse.ToAdresse
            ' A new instance is returned at each call, so changes made to it do not reach this
            ' SimpleAdresse. Destinataire2 and ComplementAdresse stay empty.
            Dim adr As New Adresse()
            ' The civility and name are stored already joined and trimmed, so they cannot be read
            ' back separately from the result.
            adr.SetDestinataire1(NomComplet)
            adr.SetAdresseVoie(_Adresse1)
            ' When the result is compared with Adresse.CompareAdresse, this second line is
            ' compared as the special distribution line.
            adr.SetDistributionSpeciale(_Adresse2)
            adr.SetCodePostal(_CodePostal)
            adr.SetCommune(_Commune)
            ' A Nothing country is stored as an empty string by SetPays.
            adr.SetPays(pays)
            ' Contact details are copied raw. Formatting happens later, when the result's
            ' *Formatted properties are read.
            adr.SetTelephone1(_Telephone1)
            adr.SetTelephone2(_Telephone2)
            adr.SetFax(_Fax)
            adr.SetMail(_Mail)
            adr.SetNomContact(_NomContact)
            Return adr
        End Function

#End Region

    End Class

End Namespace
