Imports System.Text

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' A postal address with its contact details. Values are set through the Set* methods by
    ''' the entity that owns the address; a Nothing value is stored as an empty string.
    ''' </summary>
    <Serializable()> _
    Public Class Adresse
        Implements IAdresse

#Region " Champs "

        ''' <summary>
        ''' These fields start as empty strings and every Set* method turns Nothing into an empty
        ''' string, so the Trim calls in the formatting and comparison members below do not meet
        ''' Nothing for values set through this class.
        ''' </summary>
        Private _Destinataire1 As String = String.Empty
        Private _Destinataire2 As String = String.Empty
        Private _ComplementAdresse As String = String.Empty
        Private _AdresseVoie As String = String.Empty
        Private _DistributionSpeciale As String = String.Empty
        Private _CodePostal As String = String.Empty
        Private _Commune As String = String.Empty
        Private _Pays As String = String.Empty
        Private _Telephone1 As String = String.Empty
        Private _Telephone2 As String = String.Empty
        Private _Fax As String = String.Empty
        Private _Mail As String = String.Empty
        Private _NomContact As String = String.Empty

#End Region

#Region " Constructeurs "

        ''' <summary>An empty address.</summary>
        Public Sub New()
        End Sub

        ''' <summary>A copy of the given address (all its raw fields).</summary>
        Public Sub New(ByVal source As IAdresse)
            ' The copy goes through SetCompleteAdresse, so a Nothing source gives an empty address
            ' rather than an exception.
            SetCompleteAdresse(source)
        End Sub

#End Region

#Region " Modification "

        Public Sub SetDestinataire1(ByVal value As String)
            ' Text is stored as given, spaces included. Trimming happens only when the address is
            ' formatted or compared.
            _Destinataire1 = If(value, String.Empty)
        End Sub

        Public Sub SetDestinataire2(ByVal value As String)
            _Destinataire2 = If(value, String.Empty)
        End Sub

        Public Sub SetComplementAdresse(ByVal value As String)
            _ComplementAdresse = If(value, String.Empty)
        End Sub

        Public Sub SetAdresseVoie(ByVal value As String)
            _AdresseVoie = If(value, String.Empty)
        End Sub

        Public Sub SetDistributionSpeciale(ByVal value As String)
            _DistributionSpeciale = If(value, String.Empty)
        End Sub

        Public Sub SetCodePostal(ByVal value As String)
            _CodePostal = If(value, String.Empty)
        End Sub

        Public Sub SetCommune(ByVal value As String)
            _Commune = If(value, String.Empty)
        End Sub

        Public Sub SetPays(ByVal value As String)
            _Pays = If(value, String.Empty)
        End Sub

        Public Sub SetTelephone1(ByVal value As String)
            _Telephone1 = If(value, String.Empty)
        End Sub

        Public Sub SetTelephone2(ByVal value As String)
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
        Public Sub SetCompleteAdresse(ByVal source As IAdresse)
            ' For Nothing, the method calls itself once with a fresh empty Adresse, which copies
            ' an empty string into every field. The Return stops the copy lines below from
            ' dereferencing the Nothing source. The recursion stops after one level because the
            ' new Adresse is not Nothing.
            If source Is Nothing Then
                SetCompleteAdresse(New Adresse())
                Return
            End If
            ' Each value goes through its setter, so an IAdresse implementation that returns
            ' Nothing for a line still leaves an empty string here. All thirteen fields are
            ' copied, so a new field needs its own line in this list.
            SetDestinataire1(source.Destinataire1)
            SetDestinataire2(source.Destinataire2)
            SetComplementAdresse(source.ComplementAdresse)
            SetAdresseVoie(source.AdresseVoie)
            SetDistributionSpeciale(source.DistributionSpeciale)
            SetCodePostal(source.CodePostal)
            SetCommune(source.Commune)
            SetPays(source.Pays)
            SetTelephone1(source.Telephone1)
            SetTelephone2(source.Telephone2)
            SetFax(source.Fax)
            SetMail(source.Mail)
            SetNomContact(source.NomContact)
        End Sub

#End Region

#Region " IAdresse "

        Public ReadOnly Property Destinataire1() As String Implements IAdresse.Destinataire1
            Get
                Return _Destinataire1
            End Get
        End Property

        Public ReadOnly Property Destinataire2() As String Implements IAdresse.Destinataire2
            Get
                Return _Destinataire2
            End Get
        End Property

        Public ReadOnly Property ComplementAdresse() As String Implements IAdresse.ComplementAdresse
            Get
                Return _ComplementAdresse
            End Get
        End Property

        Public ReadOnly Property AdresseVoie() As String Implements IAdresse.AdresseVoie
            Get
                Return _AdresseVoie
            End Get
        End Property

        Public ReadOnly Property DistributionSpeciale() As String Implements IAdresse.DistributionSpeciale
            Get
                Return _DistributionSpeciale
            End Get
        End Property

        Public ReadOnly Property CodePostal() As String Implements IAdresse.CodePostal
            Get
                Return _CodePostal
            End Get
        End Property

        Public ReadOnly Property Commune() As String Implements IAdresse.Commune
            Get
                Return _Commune
            End Get
        End Property

        ''' <summary>"67000 STRASBOURG"; either part may be missing.</summary>
        Public ReadOnly Property CodePostalCommune() As String Implements IAdresse.CodePostalCommune
            Get
                ' Each part is trimmed, then the whole is trimmed again, which removes the joining
                ' space when a part is missing. For example, CodePostal "67000 " with an empty
                ' Commune gives "67000 " before the outer Trim and "67000" after it. Two empty
                ' parts give an empty string.
                Return (_CodePostal.Trim() & " " & _Commune.Trim()).Trim()
            End Get
        End Property

        Public ReadOnly Property Pays() As String Implements IAdresse.Pays
            Get
                Return _Pays
            End Get
        End Property

        Public ReadOnly Property Telephone1() As String Implements IAdresse.Telephone1
            Get
                Return _Telephone1
            End Get
        End Property

        Public ReadOnly Property Telephone1Formatted() As String Implements IAdresse.Telephone1Formatted
            Get
                ' The raw number stays stored, and the formatting is applied again at each read.
                Return FormatTelephone(_Telephone1)
            End Get
        End Property

        Public ReadOnly Property Telephone2() As String Implements IAdresse.Telephone2
            Get
                Return _Telephone2
            End Get
        End Property

        Public ReadOnly Property Telephone2Formatted() As String Implements IAdresse.Telephone2Formatted
            Get
                Return FormatTelephone(_Telephone2)
            End Get
        End Property

        Public ReadOnly Property Fax() As String Implements IAdresse.Fax
            Get
                Return _Fax
            End Get
        End Property

        Public ReadOnly Property FaxFormatted() As String Implements IAdresse.FaxFormatted
            Get
                Return FormatTelephone(_Fax)
            End Get
        End Property

        Public ReadOnly Property Mail() As String Implements IAdresse.Mail
            Get
                Return _Mail
            End Get
        End Property

        Public ReadOnly Property NomContact() As String Implements IAdresse.NomContact
            Get
                Return _NomContact
            End Get
        End Property

        ''' <summary>Complement, street, special distribution and postcode-town, one non-empty line each.</summary>
        Public ReadOnly Property AdresseSeuleFormatted() As String Implements IAdresse.AdresseSeuleFormatted
            Get
                ' Blank parts are dropped, so no empty line appears. For example, an empty
                ' complement, street "1 rue X", distribution "BP 12", postcode "67000" and town
                ' "STRASBOURG" give three lines: "1 rue X", "BP 12" and "67000 STRASBOURG".
                Return JoinLines(_ComplementAdresse, _AdresseVoie, _DistributionSpeciale, CodePostalCommune)
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteFormatted() As String Implements IAdresse.AdresseCompleteFormatted
            Get
                ' AdresseSeuleFormatted may already hold several lines. JoinLines treats it as one
                ' value, trims only its outer ends and keeps its inner line breaks.
                Return JoinLines(_Destinataire1, _Destinataire2, AdresseSeuleFormatted)
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteAvecPaysFormatted() As String Implements IAdresse.AdresseCompleteAvecPaysFormatted
            Get
                ' The country becomes the last line only when it is not blank.
                Return JoinLines(AdresseCompleteFormatted, _Pays)
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteTelFaxFormatted() As String Implements IAdresse.AdresseCompleteTelFaxFormatted
            Get
                ' The phone and fax line goes after the address, without the country.
                Return JoinLines(AdresseCompleteFormatted, TelephonesFaxFormatted)
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteAvecPaysTelFaxFormatted() As String Implements IAdresse.AdresseCompleteAvecPaysTelFaxFormatted
            Get
                Return JoinLines(AdresseCompleteAvecPaysFormatted, TelephonesFaxFormatted)
            End Get
        End Property

        ''' <summary>"Tél. : 03 88 00 00 00 / 06 00 00 00 00", or empty when there is no phone.</summary>
        Public ReadOnly Property TelephonesFormatted() As String Implements IAdresse.TelephonesFormatted
            Get
                Dim tels As New List(Of String)
                ' The test uses the trimmed raw value, but the text added is the formatted one.
                ' For example, Telephone1 "0388123456" with an empty Telephone2 gives "Tél. : 03
                ' 88 12 34 56".
                If _Telephone1.Trim().Length > 0 Then tels.Add(Telephone1Formatted)
                If _Telephone2.Trim().Length > 0 Then tels.Add(Telephone2Formatted)
                ' Returning early here keeps the "Tél. : " prefix from appearing alone.
                If tels.Count = 0 Then Return String.Empty
                Return "Tél. : " & String.Join(" / ", tels)
            End Get
        End Property

        ''' <summary>The phones followed by " - Fax : ..." when there is a fax number.</summary>
        Public ReadOnly Property TelephonesFaxFormatted() As String Implements IAdresse.TelephonesFaxFormatted
            Get
                Dim parts As New List(Of String)
                ' When there is no phone, the fax part stands alone with no leading separator. For
                ' example, fax "0388000000" gives "Fax : 03 88 00 00 00". With no phone and no
                ' fax, String.Join on the empty list gives an empty string.
                If TelephonesFormatted.Length > 0 Then parts.Add(TelephonesFormatted)
                If _Fax.Trim().Length > 0 Then parts.Add("Fax : " & FaxFormatted)
                Return String.Join(" - ", parts)
            End Get
        End Property

        ''' <summary>
        ''' Compares recipients, complement, street, special distribution, postcode, town and
        ''' country, ignoring surrounding spaces. Phones, fax, mail and contact are not compared.
        ''' </summary>
        Public Function CompareAdresse(ByVal otherAdresse As IAdresse) As Boolean Implements IAdresse.CompareAdresse
            ' Nothing never matches any address.
            If otherAdresse Is Nothing Then Return False
            ' AndAlso stops at the first field that differs. The comparison is ordinal, so
            ' "Strasbourg" and "STRASBOURG" do not match.
            Return SameText(_Destinataire1, otherAdresse.Destinataire1) _
                AndAlso SameText(_Destinataire2, otherAdresse.Destinataire2) _
                AndAlso SameText(_ComplementAdresse, otherAdresse.ComplementAdresse) _
                AndAlso SameText(_AdresseVoie, otherAdresse.AdresseVoie) _
                AndAlso SameText(_DistributionSpeciale, otherAdresse.DistributionSpeciale) _
                AndAlso SameText(_CodePostal, otherAdresse.CodePostal) _
                AndAlso SameText(_Commune, otherAdresse.Commune) _
                AndAlso SameText(_Pays, otherAdresse.Pays)
        End Function

#End Region

#Region " Helpers "

        Friend Shared Function SameText(ByVal a As String, ByVal b As String) As Boolean
            ' Nothing counts as an empty string, so Nothing and "  " compare equal. Being Friend
            ' and Shared, this rule is shared with SimpleAdresse.CompareAdresse.
            Return String.Equals(If(a, String.Empty).Trim(), If(b, String.Empty).Trim(), StringComparison.Ordinal)
        End Function

        ''' <summary>Joins the non-blank values, trimmed, one per line.</summary>
        Private Shared Function JoinLines(ByVal ParamArray lines() As String) As String
            ' Nothing entries are skipped along with blank ones. When no value is left, the result
            ' is an empty string.
            Return String.Join(Environment.NewLine, lines.Where(Function(l) Not String.IsNullOrWhiteSpace(l)).Select(Function(l) l.Trim()))
        End Function

        ''' <summary>
        ''' Groups a French number by pairs: "0388123456" gives "03 88 12 34 56" and "+33388123456"
        ''' gives "+33 3 88 12 34 56". Any other value is returned trimmed.
        ''' </summary>
        Friend Shared Function FormatTelephone(ByVal numero As String) As String
            ' Nothing, an empty string or spaces alone give an empty string.
            If String.IsNullOrWhiteSpace(numero) Then Return String.Empty
            Dim digits As New StringBuilder()
            ' The scan keeps the digits and treats spaces, dots and dashes as separators. A "+" is
            ' accepted only before the first digit. Any other character, such as a letter, a
            ' parenthesis or a "+" after a digit, returns the trimmed original at once. For
            ' example, "03.88.12.34.56" yields the digits "0388123456", while "03 88 12 34 56
            ' poste 2" is returned as typed.
            For Each c As Char In numero
                If Char.IsDigit(c) Then
                    digits.Append(c)
                ElseIf c <> " "c AndAlso c <> "."c AndAlso c <> "-"c AndAlso Not (c = "+"c AndAlso digits.Length = 0) Then
                    Return numero.Trim()
                End If
            Next
            Dim d As String = digits.ToString()
            ' Whether the number is international depends on the raw text starting with "+" after
            ' leading spaces, not on the digit count.
            Dim international As Boolean = numero.TrimStart().StartsWith("+", StringComparison.Ordinal)

            ' Ten digits without "+" become five pairs. For example, "03 88-12.34.56" gives "03 88
            ' 12 34 56". Ten digits with a leading "+" do not match this case and fall through.
            If Not international AndAlso d.Length = 10 Then
                Return String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) d.Substring(i * 2, 2)))
            ElseIf international AndAlso d.Length = 11 AndAlso d.StartsWith("33", StringComparison.Ordinal) Then
                Return "+33 " & d.Substring(2, 1) & " " & String.Join(" ", Enumerable.Range(0, 4).Select(Function(i) d.Substring(3 + i * 2, 2)))
            End If
            ' Any other length or country code is returned trimmed and otherwise unchanged. For
            ' example, "+4930123456" stays as it is.
            Return numero.Trim()
        End Function

#End Region

    End Class

End Namespace
