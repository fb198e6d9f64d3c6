' Holds a holder record: its country and number, Siren, Numagrin and a contact address. It exposes
' the address through ISimpleAdresse by forwarding each member to one private SimpleAdresse.
' FillEntityFromDataRow builds that SimpleAdresse and the four string fields from a DataRow,
' turning null columns into empty strings. The serializer overrides carry the same five fields
' after the base class data. The name and full-address members strip asterisks on the way out,
' while the phone, fax, mail and postal members return the stored text unchanged.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Namespace Belterex
<Serializable()> _
Public MustInherit Class BaseDetenteur
    Inherits DataEntity
    Implements ISimpleAdresse

#Region " Champs membre "
    ''' <summary>
    ''' Backs every ISimpleAdresse member. It stays Nothing until FillEntityFromDataRow or
    ''' InternalDeserializeOwnedData assigns it, so those members must not be read before one of
    ''' them has run.
    ''' </summary>
    Private _MyAdresse As SimpleAdresse
    Private _PaysDetenteur As String
    Private _NumDetenteur As String
    Private _Siren As String
    Private _Numagrin As String
#End Region

#Region "Constructeurs - Destructeur"

    Protected Sub New(ByVal dRow As DataRow, _
        ByVal rowPosition As Integer)

        MyBase.New(dRow, rowPosition)

    End Sub

#End Region

#Region " Sérialisation "

    Protected Sub New(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)

        MyBase.New(info, context)

    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)

        MyBase.GetObjectData(info, context)

    End Sub

    Protected Overrides Sub InternalSerializeOwnedData( _
    ByVal writer As SerializationWriter, _
    ByVal context As Object)

        ' A null writer is rejected before the base class writes anything, so this method never
        ' leaves a partly written stream.
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        ' Base data goes first, then the five owned fields. InternalDeserializeOwnedData must read
        ' them back in exactly this order and with matching types: one object, then four optimized
        ' strings. Any added field needs the same position in both methods.
        MyBase.InternalSerializeOwnedData(writer, context)

        ' Serialisation
        writer.WriteObject(_MyAdresse)
        writer.WriteOptimized(_PaysDetenteur)
        writer.WriteOptimized(_NumDetenteur)
        writer.WriteOptimized(_Siren)
        writer.WriteOptimized(_Numagrin)

    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData( _
    ByVal reader As SerializationReader, _
    ByVal context As Object)

        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        ' Reads mirror the writes in InternalSerializeOwnedData. Because the last four values are
        ' all strings, swapping two reads would exchange their values rather than fail.
        With reader

            '  Deserialisation

            _MyAdresse = .ReadObject()
            _PaysDetenteur = .ReadOptimizedString()
            _NumDetenteur = .ReadOptimizedString()
            _Siren = .ReadOptimizedString()
            _Numagrin = .ReadOptimizedString()

        End With

    End Sub

#End Region

#Region "Propriétés Privées"

    ''' <summary>
    ''' VB identifiers are case-insensitive, so _paysDetenteur and _numDetenteur are the declared
    ''' _PaysDetenteur and _NumDetenteur. Country and number are joined with one space, so "FR" and
    ''' "123456" give "FR 123456". With both fields empty, the result is a single space rather than
    ''' an empty string.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            Return _paysDetenteur & " " & _numDetenteur
        End Get
    End Property

#End Region

#Region "Méthodes Privées"

    ''' <summary>
    ''' Every column named here must exist in the row's table, since DataRow.IsNull throws for an
    ''' unknown column name. A null value never throws and becomes String.Empty instead.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, _
        ByVal rowPosition As Integer)

        If dRow Is Nothing Then
            Throw New ArgumentNullException("dRow")
        End If

        ' A new SimpleAdresse is created on every fill, so refilling the entity replaces the
        ' previous address rather than merging into it.
        _MyAdresse = New SimpleAdresse()

        _PaysDetenteur = If(Not dRow.IsNull("PaysDetenteur"), _
            dRow.Item("PaysDetenteur").ToString(), _
            String.Empty)

        _NumDetenteur = If(Not dRow.IsNull("NumDetenteur"), _
            dRow.Item("NumDetenteur").ToString(), _
            String.Empty)

        ' Some column names differ from the setters they feed: Civil goes to SetCivil, Adresse to
        ' SetAdresse1, CPostal to SetCPostal and Courriel to SetMail.
        If (Not dRow.IsNull("Civil")) Then
            _MyAdresse.SetCivil(dRow.Item("Civil").ToString())
        Else
            _MyAdresse.SetCivil(String.Empty)
        End If

        If (Not dRow.IsNull("Nom")) Then
            _MyAdresse.SetNom(dRow.Item("Nom").ToString())
        Else
            _MyAdresse.SetNom(String.Empty)
        End If

        If (Not dRow.IsNull("Adresse")) Then
            _MyAdresse.SetAdresse1(dRow.Item("Adresse").ToString())
        Else
            _MyAdresse.SetAdresse1(String.Empty)
        End If

        If (Not dRow.IsNull("Adresse2")) Then
            _MyAdresse.SetAdresse2(dRow.Item("Adresse2").ToString())
        Else
            _MyAdresse.SetAdresse2(String.Empty)
        End If


        If (Not dRow.IsNull("CPostal")) Then
            _MyAdresse.SetCPostal(dRow.Item("CPostal").ToString())
        Else
            _MyAdresse.SetCPostal(String.Empty)
        End If

        If (Not dRow.IsNull("Commune")) Then
            _MyAdresse.SetCommune(dRow.Item("Commune").ToString())
        Else
            _MyAdresse.SetCommune(String.Empty)
        End If

        If (Not dRow.IsNull("Tel1")) Then
            _MyAdresse.SetTel1(dRow.Item("Tel1").ToString())
        Else
            _MyAdresse.SetTel1(String.Empty)
        End If

        If (Not dRow.IsNull("Tel2")) Then
            _MyAdresse.SetTel2(dRow.Item("Tel2").ToString())
        Else
            _MyAdresse.SetTel2(String.Empty)
        End If

        If (Not dRow.IsNull("Fax")) Then
            _MyAdresse.SetFax(dRow.Item("Fax").ToString())
        Else
            _MyAdresse.SetFax(String.Empty)
        End If
        If (Not dRow.IsNull("Courriel")) Then
            _MyAdresse.SetMail(dRow.Item("Courriel").ToString())
        Else
            _MyAdresse.SetMail(String.Empty)
        End If
        _Siren = If(Not dRow.IsNull("Siren"), _
            dRow.Item("Siren").ToString(), _
            String.Empty)

        _Numagrin = If(Not dRow.IsNull("Numagrin"), _
            dRow.Item("Numagrin").ToString(), _
            String.Empty)

    End Sub

#End Region

#Region " Propriétés "

    Public ReadOnly Property Civilite As String _
    Implements ISimpleAdresse.Civilite
        Get
            Return _MyAdresse.Civilite
        End Get
    End Property

    Public ReadOnly Property Nom As String _
    Implements ISimpleAdresse.Nom
        Get
            ' Replace removes every asterisk anywhere in the text, not only at the ends, so a
            ' stored "DU*PONT*" comes back as "DUPONT". Civilite above and the phone, fax, mail
            ' and postal members below return their values untouched.
            Return _MyAdresse.Nom.Replace("*", "")
        End Get
    End Property

    Public ReadOnly Property NomComplet As String _
    Implements ISimpleAdresse.NomComplet
        Get
            Return _MyAdresse.NomComplet.Replace("*", "")
        End Get
    End Property

    Public ReadOnly Property Adresse1 As String _
    Implements ISimpleAdresse.Adresse1
        Get
            Return _MyAdresse.Adresse1
        End Get
    End Property

    Public ReadOnly Property Adresse2 As String _
    Implements ISimpleAdresse.Adresse2
        Get
            Return _MyAdresse.Adresse2
        End Get
    End Property

    Public ReadOnly Property CodePostal As String _
    Implements ISimpleAdresse.CodePostal
        Get
            Return _MyAdresse.CodePostal
        End Get
    End Property

    Public ReadOnly Property Commune As String _
    Implements ISimpleAdresse.Commune
        Get
            Return _MyAdresse.Commune
        End Get
    End Property

    Public ReadOnly Property CodePostalCommuneComplet As String _
    Implements ISimpleAdresse.CodePostalCommuneComplet
        Get
            Return _MyAdresse.CodePostalCommuneComplet
        End Get
    End Property

    Public ReadOnly Property Telephone1 As String _
    Implements ISimpleAdresse.Telephone1
        Get
            Return _MyAdresse.Telephone1
        End Get
    End Property

    Public ReadOnly Property Telephone1Formatted As String _
    Implements ISimpleAdresse.Telephone1Formatted
        Get
            Return _MyAdresse.Telephone1Formatted
        End Get
    End Property

    Public ReadOnly Property Telephone2 As String _
    Implements ISimpleAdresse.Telephone2
        Get
            Return _MyAdresse.Telephone2
        End Get
    End Property

    Public ReadOnly Property Telephone2Formatted As String _
   Implements ISimpleAdresse.Telephone2Formatted
        Get
            Return _MyAdresse.Telephone2Formatted
        End Get
    End Property

    Public ReadOnly Property Fax As String _
    Implements ISimpleAdresse.Fax
        Get
            Return _MyAdresse.Fax
        End Get
    End Property

    Public ReadOnly Property FaxFormatted As String _
    Implements ISimpleAdresse.FaxFormatted
        Get
            Return _MyAdresse.FaxFormatted
        End Get
    End Property

    Public ReadOnly Property Mail As String _
    Implements ISimpleAdresse.Mail
        Get
            Return _MyAdresse.Mail
        End Get
    End Property

    Public ReadOnly Property AdresseCompleteFormatted As String _
    Implements ISimpleAdresse.AdresseCompleteFormatted
        Get
            ' Stripping is applied to the already assembled text. It therefore also removes
            ' asterisks from the street lines and commune, which Adresse1, Adresse2 and Commune
            ' alone would return intact.
            Return _MyAdresse.AdresseCompleteFormatted.Replace("*", "")
        End Get
    End Property

    Public ReadOnly Property AdresseCompleteTelFaxFormatted As String _
    Implements ISimpleAdresse.AdresseCompleteTelFaxFormatted
        Get
            Return _MyAdresse.AdresseCompleteTelFaxFormatted.Replace("*", "")
        End Get
    End Property

    Public ReadOnly Property NomContact As String _
    Implements ISimpleAdresse.NomContact
        Get
            Return _MyAdresse.NomContact.Replace("*", "")
        End Get
    End Property

    ''' <summary>
    ''' Comparison and both conversions are decided entirely by SimpleAdresse. The asterisks hidden
    ''' by Nom and NomComplet are still present in the data being compared or converted.
    ''' </summary>
    Public Function CompareAdresse(ByVal otherAdresse As ISimpleAdresse) _
    As Boolean Implements ISimpleAdresse.CompareAdresse
        Return _MyAdresse.CompareAdresse(otherAdresse)
    End Function

    Public Function ToAdresse() As Adresse _
    Implements ISimpleAdresse.ToAdresse
        Return _MyAdresse.ToAdresse()
    End Function

    Public Function ToAdresse(ByVal pays As String) As Adresse _
    Implements ISimpleAdresse.ToAdresse
        Return _MyAdresse.ToAdresse(pays)
    End Function


    ''' <summary>
    ''' After a fill from a row, these four properties return String.Empty rather than Nothing for
    ''' null columns. After deserialization they hold whatever the stream supplied.
    ''' </summary>
    Public ReadOnly Property PaysDetenteur As String
        Get
            Return _paysDetenteur
        End Get
    End Property

    Public ReadOnly Property NumeroDetenteur As String
        Get
            Return _numDetenteur
        End Get
    End Property

    Public ReadOnly Property Siren As String
        Get
            Return _siren
        End Get
    End Property

    Public ReadOnly Property Numagrin As String
        Get
            Return _numagrin
        End Get
    End Property

#End Region

End Class
End Namespace
