' Represents one subscription of a herd to an electronic notification service, read from the
' Belterex database through the stored procedure belterex.sp_get_ABO_INTERNET. The shared Load
' methods fetch one row by herd number and service and pass it to the private row constructor.
' FillEntityFromDataRow maps the columns to fields, and ReloadDataRow reruns the same query from
' the stored keys. Address data lives in a SimpleAdresse that the ISimpleAdresse members forward
' to, some of them with asterisks removed. The fields travel through the fast serializer in a
' fixed order that the writer and the reader must share.
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core.SqlServer
Imports Lordaren.Belterex.Data
Imports System.Runtime.Serialization

Namespace Belterex

    ''' <summary>
    ''' Abonnement aux notifications electroniques
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public NotInheritable Class AboNotifElec
        Inherits DataEntity
        Implements ISimpleAdresse
        Implements ICopyable(Of AboNotifElec)

        ''' <summary>
        ''' Address holder built anew on each fill from the Civil, Adresse, Adresse2, CPostal and
        ''' Commune columns; every ISimpleAdresse member below reads through it.
        ''' </summary>
        Private _MyAdresse As SimpleAdresse
        ''' <summary>
        ''' Herd identifier, always built with the country code "FR"; together with _Service it is
        ''' the key ReloadDataRow uses to reread the row.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _Service As String
        Private _DtDebutAbonnement As Date
        ''' <summary>
        ''' Date.MinValue here means the row had no end date; EstActif and EstPeriodeEssai both test
        ''' for that value.
        ''' </summary>
        Private _DtFinAbonnement As Date
        Private _Departement As String
        ''' <summary>
        ''' Empty string when the Pack column is null.
        ''' </summary>
        Private _Pack As String
        Private _CodeService As String
        Private _CodePack As String

        ''' <summary>
        ''' Private, so outside this class instances come only from Load or from deserialization;
        ''' Load always passes row position 1.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal RowPosition As Integer)
            MyBase.New(dRow, RowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Assert, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#Region " SERIALISATION "

        ''' <summary>
        ''' Writes the base data first, then the nine fields in a fixed order.
        ''' InternalDeserializeOwnedData reads them back in the same order and with matching types.
        ''' Adding, removing or reordering a field must therefore be done in both methods, or a
        ''' stream will be read into the wrong fields.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteObject(_MyAdresse)
            writer.WriteObject(_NumeroCheptel)
            writer.WriteOptimized(_Service)
            writer.WriteOptimized(_DtDebutAbonnement)
            writer.WriteOptimized(_DtFinAbonnement)
            writer.WriteOptimized(_Departement)
            writer.WriteOptimized(_Pack)
            writer.WriteOptimized(_CodeService)
            writer.WriteOptimized(_CodePack)
        End Sub

        ''' <summary>
        ''' Mirrors InternalSerializeOwnedData step for step: object reads for the address and the
        ''' herd identifier, then optimized string and date reads for the rest.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                _MyAdresse = CType(.ReadObject(), SimpleAdresse)
                _NumeroCheptel = CType(.ReadObject(), IdentifiantCheptel)
                _Service = .ReadOptimizedString()
                _DtDebutAbonnement = .ReadOptimizedDateTime()
                _DtFinAbonnement = .ReadOptimizedDateTime()
                _Departement = .ReadOptimizedString()
                _Pack = .ReadOptimizedString()
                _CodeService = .ReadOptimizedString()
                _CodePack = .ReadOptimizedString()
            End With
        End Sub

#End Region

        ''' <summary>
        ''' Delegates to the base CopyCore and casts the result back to this type.
        ''' </summary>
        Public Function Copy() As AboNotifElec Implements ICopyable(Of AboNotifElec).Copy
            Return CType(MyBase.CopyCore(), AboNotifElec)
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' Label of the form herd-CodeService [start date], with the date in the current
                ' culture's short format; the end date and the pack play no part in it.
                Return "{0}-{1} [{2}]".ToFormat(_NumeroCheptel.ToString(), _CodeService, _DtDebutAbonnement.ToShortDateString())
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Abonnement notif. électronique"
            End Get
        End Property

        ''' <summary>
        ''' Every column read here must be in the row returned by belterex.sp_get_ABO_INTERNET.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            ' Adresse2, TDatFinAbo and Pack are tested with IsNull before use. For the other text
            ' columns, a null value becomes an empty string through DBNull.ToString. A null
            ' TDatDebAbo would make CDate throw.
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")
            ' A new SimpleAdresse on each call, so a reload replaces every address part instead of
            ' merging with the old values.
            _MyAdresse = New SimpleAdresse
            _NumeroCheptel = New IdentifiantCheptel("FR", dRow.Item("Cheptel").ToString())
            _MyAdresse.SetNom(dRow.Item("Civil").ToString())
            _MyAdresse.SetAdresse1(dRow.Item("Adresse").ToString())
            If (Not dRow.IsNull("Adresse2")) Then
                _MyAdresse.SetAdresse2(dRow.Item("Adresse2").ToString())
            Else
                _MyAdresse.SetAdresse2(String.Empty)
            End If
            _MyAdresse.SetCPostal(dRow.Item("CPostal").ToString())
            _MyAdresse.SetCommune(dRow.Item("Commune").ToString())
            _Service = dRow.Item("Service").ToString()
            _DtDebutAbonnement = CDate(dRow.Item("TDatDebAbo"))
            ' A null end date becomes Date.MinValue, the marker for an open-ended subscription.
            _DtFinAbonnement = If(Not dRow.IsNull("TDatFinAbo"), CDate(dRow.Item("TDatFinAbo")), Date.MinValue)
            _Departement = dRow.Item("Departement").ToString()
            _Pack = If(Not dRow.IsNull("Pack"), dRow.Item("Pack").ToString(), String.Empty)
            _CodeService = dRow.Item("CodeService").ToString()
            _CodePack = dRow.Item("CodePack").ToString()
        End Sub

        ''' <summary>
        ''' Rereads using the herd number and service held in the fields; when _NumeroCheptel is
        ''' Nothing, ReadData returns Nothing without querying.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
            Get
                Return ReadData(_NumeroCheptel, _Service)
            End Get
        End Property

        Public ReadOnly Property Civilite As String Implements ISimpleAdresse.Civilite
            Get
                Return _MyAdresse.Civilite
            End Get
        End Property

        Public ReadOnly Property Nom() As String Implements ISimpleAdresse.Nom
            Get
                ' Asterisks are stripped from the name on read. The same is done for NomComplet,
                ' NomContact and both full formatted addresses, while the other address parts come
                ' back unchanged.
                Return _MyAdresse.Nom.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property NomComplet As String Implements ISimpleAdresse.NomComplet
            Get
                Return _MyAdresse.NomComplet.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property Adresse1 As String Implements ISimpleAdresse.Adresse1
            Get
                Return _MyAdresse.Adresse1
            End Get
        End Property

        Public ReadOnly Property Adresse2 As String Implements ISimpleAdresse.Adresse2
            Get
                Return _MyAdresse.Adresse2
            End Get
        End Property

        Public ReadOnly Property CodePostal As String Implements ISimpleAdresse.CodePostal
            Get
                Return _MyAdresse.CodePostal
            End Get
        End Property

        Public ReadOnly Property Commune As String Implements ISimpleAdresse.Commune
            Get
                Return _MyAdresse.Commune
            End Get
        End Property

        Public ReadOnly Property CodePostalCommuneComplet As String Implements ISimpleAdresse.CodePostalCommuneComplet
            Get
                Return _MyAdresse.CodePostalCommuneComplet
            End Get
        End Property

        Public ReadOnly Property Telephone1 As String Implements ISimpleAdresse.Telephone1
            Get
                Return _MyAdresse.Telephone1
            End Get
        End Property

        Public ReadOnly Property Telephone1Formatted As String Implements ISimpleAdresse.Telephone1Formatted
            Get
                Return _MyAdresse.Telephone1Formatted
            End Get
        End Property

        Public ReadOnly Property Telephone2 As String Implements ISimpleAdresse.Telephone2
            Get
                Return _MyAdresse.Telephone2
            End Get
        End Property

        Public ReadOnly Property Telephone2Formatted As String Implements ISimpleAdresse.Telephone2Formatted
            Get
                Return _MyAdresse.Telephone2Formatted
            End Get
        End Property

        Public ReadOnly Property Fax As String Implements ISimpleAdresse.Fax
            Get
                Return _MyAdresse.Fax
            End Get
        End Property

        Public ReadOnly Property FaxFormatted As String Implements ISimpleAdresse.FaxFormatted
            Get
                Return _MyAdresse.FaxFormatted
            End Get
        End Property

        Public ReadOnly Property Mail As String Implements ISimpleAdresse.Mail
            Get
                Return _MyAdresse.Mail
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteFormatted As String Implements ISimpleAdresse.AdresseCompleteFormatted
            Get
                Return _MyAdresse.AdresseCompleteFormatted.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property AdresseCompleteTelFaxFormatted As String Implements ISimpleAdresse.AdresseCompleteTelFaxFormatted
            Get
                Return _MyAdresse.AdresseCompleteTelFaxFormatted.Replace("*", "")
            End Get
        End Property

        Public ReadOnly Property NomContact As String Implements ISimpleAdresse.NomContact
            Get
                Return _MyAdresse.NomContact.Replace("*", "")
            End Get
        End Property

        Public Function CompareAdresse(otherAdresse As ISimpleAdresse) As Boolean Implements ISimpleAdresse.CompareAdresse
            ' Delegates to the inner SimpleAdresse, whose values have not had asterisks removed.
            Return _MyAdresse.CompareAdresse(otherAdresse)
        End Function

        Public Function ToAdresse() As Adresse Implements ISimpleAdresse.ToAdresse
            Return _MyAdresse.ToAdresse()
        End Function

        Public Function ToAdresse(pays As String) As Adresse Implements ISimpleAdresse.ToAdresse
            Return _MyAdresse.ToAdresse(pays)
        End Function

        Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
            Get
                Return _NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property Service As String
            Get
                Return _Service
            End Get
        End Property

        Public ReadOnly Property DateDebutAbonnement As Date
            Get
                Return _DtDebutAbonnement
            End Get
        End Property

        Public ReadOnly Property DateFinAbonnement As Date
            Get
                Return _DtFinAbonnement
            End Get
        End Property

        Public ReadOnly Property EstActif As Boolean
            Get
                ' Active either with no end date and a start not after now, or with an end date
                ' still ahead, whatever the start. With no end date and a start yesterday the
                ' result is True; with no end date and a start tomorrow it is False; with an end
                ' date of yesterday it is False.
                Return (_DtFinAbonnement = Date.MinValue And _DtDebutAbonnement <= Date.Now) OrElse _DtFinAbonnement > Date.Now
            End Get
        End Property

        Public ReadOnly Property EstPeriodeEssai As Boolean
            Get
                ' True only when an end date is set and still ahead. An open-ended subscription
                ' therefore counts as active but never as a trial, and every trial is also active
                ' through EstActif's second branch.
                Return (_DtFinAbonnement <> Date.MinValue) AndAlso _DtFinAbonnement > Date.Now
            End Get
        End Property

        Public ReadOnly Property Departement As String
            Get
                Return _Departement
            End Get
        End Property

        Public ReadOnly Property Pack As String
            Get
                Return _Pack
            End Get
        End Property

        Public ReadOnly Property CodeService As String
            Get
                Return _CodeService
            End Get
        End Property

        Public ReadOnly Property CodePack As String
            Get
                Return _CodePack
            End Get
        End Property

#Region " CHARGEMENT DES DONNEES "

        ''' <summary>
        ''' Returns Nothing without a query when no herd identifier is given. Otherwise it asks the
        ''' Belterex worker for the row of belterex.sp_get_ABO_INTERNET, passing the herd's Numero
        ''' and the service as parameters.
        ''' </summary>
        Private Shared Function ReadData(numeroCheptel As IdentifiantCheptel, service As String) As DataRow
            If (numeroCheptel Is Nothing) Then Return Nothing
            Return BelterexDataWorker.NewInstance().GetDataRow( _
                    CommandType.StoredProcedure, _
                    "belterex.sp_get_ABO_INTERNET", _
                    New Microsoft.Data.SqlClient.SqlParameter("@Cheptel", numeroCheptel.Numero), _
                    New Microsoft.Data.SqlClient.SqlParameter("@Service", service))
        End Function

        ''' <summary>
        ''' Throws on a null herd, then defers to the identifier overload.
        ''' </summary>
        Public Overloads Shared Function Load(chept As Cheptel, service As String) As AboNotifElec
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return Load(chept.NumeroCheptel, service)
        End Function

        Public Overloads Shared Function Load(numeroCheptel As IdentifiantCheptel, service As String) As AboNotifElec
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Dim row As DataRow = ReadData(numeroCheptel, service)
            ' Nothing means no row came back for this herd and service, so callers must test the
            ' result.
            If Not row Is Nothing Then
                Return New AboNotifElec(row, 1)
            End If
            Return Nothing
        End Function


#End Region

    End Class

End Namespace
