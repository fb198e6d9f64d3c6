' Loads the site address of a herd from belterex.sp_get_CHEPID and exposes it through
' ISimpleAdresse, along with three extra codes read from the same row. The flow matches the
' mailing-address class: Load validates the identifier, ReadData sends the country code and number
' as @COPACH and @NUCHEP and returns one DataRow, and FillEntityFromDataRow copies the site
' columns into a SimpleAdresse and the _NUDEPA, _NUCOMM and _COTYEI fields. Only the street lines,
' postal code and commune are filled, so the name, phone, fax and mail members return what a new
' SimpleAdresse holds. A collection class with factory methods comes with it.
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data.SqlServer
Imports System.Data

Namespace Belterex

    ''' <summary>
    ''' Site address of a herd, built from the single row of belterex.sp_get_CHEPID. Besides the
    ''' address, it carries the department number, the commune number and the BDNI holding type.
    ''' </summary>
    <Global.System.Serializable()> _
Public NotInheritable Class AdresseSite
        Inherits DataEntity
        Implements ISimpleAdresse
        Implements ICopyable(Of AdresseSite)

#Region " Champs "

        ''' <summary>
        ''' Wrapped address that every ISimpleAdresse member reads from. Only Adresse1, Adresse2,
        ''' the postal code and the commune are ever set on it here.
        ''' </summary>
        Private _MyAdresse As SimpleAdresse

        ''' <summary>
        ''' Built from the COPACH and NUCHEP columns and reused by ReloadDataRow to query the same
        ''' herd again.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel

        ''' <summary>
        ''' _NUDEPA, _NUCOMM and _COTYEI keep the row values as raw text. They are exposed by
        ''' NumDepartement, NumCommune and TypeExploitationBdni.
        ''' </summary>
        Private _NUDEPA As String
        Private _NUCOMM As String
        Private _COTYEI As String

#End Region

        ''' <summary>
        ''' Private, so instances come only from Load or deserialization. rowPosition is forwarded
        ''' unchanged to DataEntity.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#Region " Serialization "

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            ' Base data first, then the five owned fields in a fixed order.
            ' InternalDeserializeOwnedData must read them back in exactly the same order.
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteObject(Me._MyAdresse)
            writer.WriteObject(Me._NumeroCheptel)
            ' The three codes are written as optimized strings in declaration order; each pairs
            ' with a ReadOptimizedString below.
            writer.WriteOptimized(Me._NUDEPA)
            writer.WriteOptimized(Me._NUCOMM)
            writer.WriteOptimized(Me._COTYEI)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Same order as written: address, herd id, then _NUDEPA, _NUCOMM and _COTYEI.
                ' Swapping any two would silently exchange their values.
                Me._MyAdresse = CType(.ReadObject, SimpleAdresse)
                Me._NumeroCheptel = CType(.ReadObject, IdentifiantCheptel)
                Me._NUDEPA = .ReadOptimizedString
                Me._NUCOMM = .ReadOptimizedString
                Me._COTYEI = .ReadOptimizedString
            End With
        End Sub

#End Region

        ''' <summary>
        ''' Shadows the base Copy to return a typed AdresseSite; the work is done by the base
        ''' CopyCore and only the cast happens here.
        ''' </summary>
        Public Shadows Function Copy() As AdresseSite Implements ICopyable(Of AdresseSite).Copy
            Return CType(MyBase.CopyCore(), AdresseSite)
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Uses the identifier's ToString, whereas the mailing-address class uses only its
                ' Numero. An empty string stands in when no identifier is set.
                If (Me._NumeroCheptel IsNot Nothing) Then Return Me._NumeroCheptel.ToString()

                Return String.Empty
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Adresse site d'un cheptel"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Expects the columns of the belterex.sp_get_CHEPID result, which is the row Load and
            ' ReloadDataRow obtain from ReadData.
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' A new SimpleAdresse per fill, so a reload starts from blank parts.
            Me._MyAdresse = New SimpleAdresse
            ' No null test on these two columns; a DBNull becomes an empty string through
            ' ToString.
            Me._NumeroCheptel = New IdentifiantCheptel(dRow("COPACH").ToString(), dRow("NUCHEP").ToString())

            ' Each optional address column maps NULL to String.Empty, so the getters return empty
            ' text instead of Nothing.
            If (Not dRow.IsNull("ADRES1")) Then
                Me._MyAdresse.SetAdresse1(dRow("ADRES1").ToString())
            Else
                Me._MyAdresse.SetAdresse1(String.Empty)
            End If

            If (Not dRow.IsNull("ADRES2")) Then
                Me._MyAdresse.SetAdresse2(dRow("ADRES2").ToString())
            Else
                Me._MyAdresse.SetAdresse2(String.Empty)
            End If

            If (Not dRow.IsNull("COPOST")) Then
                Me._MyAdresse.SetCPostal(dRow("COPOST").ToString())
            Else
                Me._MyAdresse.SetCPostal(String.Empty)
            End If

            ' The same NULL-to-empty rule written with If(): a NULL NUDEPA gives String.Empty, and
            ' any other value gives its ToString text.
            Me._NUDEPA = If(Not dRow.IsNull("NUDEPA"), dRow("NUDEPA").ToString(), String.Empty)
            Me._NUCOMM = If(Not dRow.IsNull("NUCOMM"), dRow("NUCOMM").ToString(), String.Empty)

            ' The commune comes last among the address parts. Each step writes a different field,
            ' so the order of these blocks does not matter.
            If (Not dRow.IsNull("Commune")) Then
                Me._MyAdresse.SetCommune(dRow("Commune").ToString())
            Else
                Me._MyAdresse.SetCommune(String.Empty)
            End If

            ' COTYEI has no null test; a DBNull turns into an empty string through ToString.
            Me._COTYEI = dRow("COTYEI").ToString()
        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-reads the row for the stored herd id through the same stored procedure as
                ' Load.
                Return AdresseSite.ReadData(Me._NumeroCheptel)
            End Get
        End Property

#Region " Interface ISimpleAdresse "

        ''' <summary>
        ''' Civilite, Nom and NomComplet read parts that FillEntityFromDataRow never sets for a
        ''' site. They return whatever a new SimpleAdresse holds, and Nom and NomComplet still strip
        ''' asterisks.
        ''' </summary>
        Public ReadOnly Property Civilite() As String Implements ISimpleAdresse.Civilite
            Get
                Return Me._MyAdresse.Civilite
            End Get
        End Property
        Public ReadOnly Property Nom() As String Implements ISimpleAdresse.Nom
            Get
                Return Me._MyAdresse.Nom.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property NomComplet() As String Implements ISimpleAdresse.NomComplet
            Get
                Return Me._MyAdresse.NomComplet.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property Adresse1() As String Implements ISimpleAdresse.Adresse1
            Get
                Return Me._MyAdresse.Adresse1
            End Get
        End Property : Public ReadOnly Property Adresse2() As String Implements ISimpleAdresse.Adresse2
            Get
                Return Me._MyAdresse.Adresse2
            End Get
        End Property
        Public ReadOnly Property CodePostal() As String Implements ISimpleAdresse.CodePostal
            Get
                Return Me._MyAdresse.CodePostal
            End Get
        End Property
        Public ReadOnly Property Commune() As String Implements ISimpleAdresse.Commune
            Get
                Return Me._MyAdresse.Commune
            End Get
        End Property
        Public ReadOnly Property CodePostalCommuneComplet() As String Implements ISimpleAdresse.CodePostalCommuneComplet
            Get
                Return Me._MyAdresse.CodePostalCommuneComplet
            End Get
        End Property
        ''' <summary>
        ''' The telephone, fax and mail members are likewise never filled from sp_get_CHEPID and
        ''' only forward the wrapped object's values.
        ''' </summary>
        Public ReadOnly Property Telephone1() As String Implements ISimpleAdresse.Telephone1
            Get
                Return Me._MyAdresse.Telephone1
            End Get
        End Property
        Public ReadOnly Property Telephone1Formatted() As String Implements ISimpleAdresse.Telephone1Formatted
            Get
                Return Me._MyAdresse.Telephone1Formatted
            End Get
        End Property
        Public ReadOnly Property Telephone2() As String Implements ISimpleAdresse.Telephone2
            Get
                Return Me._MyAdresse.Telephone2
            End Get
        End Property
        Public ReadOnly Property Telephone2Formatted() As String Implements ISimpleAdresse.Telephone2Formatted
            Get
                Return Me._MyAdresse.Telephone2Formatted
            End Get
        End Property
        Public ReadOnly Property Fax() As String Implements ISimpleAdresse.Fax
            Get
                Return Me._MyAdresse.Fax
            End Get
        End Property
        Public ReadOnly Property FaxFormatted() As String Implements ISimpleAdresse.FaxFormatted
            Get
                Return Me._MyAdresse.FaxFormatted
            End Get
        End Property : Public ReadOnly Property Mail() As String Implements ISimpleAdresse.Mail
            Get
                Return Me._MyAdresse.Mail
            End Get
        End Property : Public ReadOnly Property AdresseCompleteFormatted() As String Implements ISimpleAdresse.AdresseCompleteFormatted
            Get
                ' Asterisks are stripped from the full formatted address, so a part reading "ABC*"
                ' appears as "ABC". The tel/fax variant and NomContact do the same.
                Return Me._MyAdresse.AdresseCompleteFormatted.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property AdresseCompleteTelFaxFormatted() As String Implements ISimpleAdresse.AdresseCompleteTelFaxFormatted
            Get
                Return Me._MyAdresse.AdresseCompleteTelFaxFormatted.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property NomContact() As String Implements ISimpleAdresse.NomContact
            Get
                Return Me._MyAdresse.NomContact.Replace("*", "")
            End Get
        End Property
        Public Function CompareAdresse(ByVal otherAdresse As ISimpleAdresse) As Boolean Implements GallaTor.Objets.Core.ISimpleAdresse.CompareAdresse
            ' Delegated to the wrapped SimpleAdresse, so the asterisk stripping of the getters
            ' above does not take part in the comparison.
            Return Me._MyAdresse.CompareAdresse(otherAdresse)
        End Function
        Public Function ToAdresse() As GallaTor.Objets.Core.Adresse Implements GallaTor.Objets.Core.ISimpleAdresse.ToAdresse
            Return Me._MyAdresse.ToAdresse()
        End Function
        Public Function ToAdresse(ByVal pays As String) As GallaTor.Objets.Core.Adresse Implements GallaTor.Objets.Core.ISimpleAdresse.ToAdresse
            Return Me._MyAdresse.ToAdresse(pays)
        End Function

#End Region

        ''' <summary>
        ''' Numéro du département où est situé le cheptel.
        ''' </summary>
        Public ReadOnly Property NumDepartement() As String
            Get
                ' Raw NUDEPA text from the row, or String.Empty when the column was NULL.
                Return Me._NUDEPA
            End Get
        End Property

        ''' <summary>
        ''' Numéro de la commune.
        ''' </summary>
        Public ReadOnly Property NumCommune() As String
            Get
                ' Raw NUCOMM text, or String.Empty when the column was NULL.
                Return Me._NUCOMM
            End Get
        End Property

        ''' <summary>
        ''' Type d'exploitation BDNI.
        ''' </summary>
        Public ReadOnly Property TypeExploitationBdni() As String
            Get
                ' COTYEI text as read; it is empty when the column held DBNull.
                Return Me._COTYEI
            End Get
        End Property

        Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel) As DataRow
            ' A Nothing identifier returns no row without querying. Load throws first, so only
            ' ReloadDataRow can reach this case.
            If (numeroCheptel Is Nothing) Then Return Nothing

            Dim db As SqlServerWorker = BelterexDataWorker.NewInstance()
            ' Two-element parameter array, indices 0 and 1.
            Dim params(1) As SqlParameter
            ' CodePays binds to @COPACH and Numero to @NUCHEP, the same names as the columns
            ' FillEntityFromDataRow reads the identifier back from.
            params(0) = New SqlParameter("@COPACH", numeroCheptel.CodePays)
            params(1) = New SqlParameter("@NUCHEP", numeroCheptel.Numero)

            ' A new worker per call. The single row returned feeds either the constructor via Load
            ' or ReloadDataRow.
            Return db.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_CHEPID", params)
        End Function

        ''' <summary>
        ''' Charge l'adresse du site du cheptel passé en argument.
        ''' </summary>
        ''' <param name="chept">Le cheptel dont on veut charger l'adresse du site</param>
        ''' <returns>L'adresse du site du cheptel</returns>
        Public Shared Function Load(ByVal chept As Cheptel) As AdresseSite
            ' Throws on a Nothing herd. Although the summary does not say so, the overload it
            ' calls returns Nothing when no row is found.
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            Return AdresseSite.Load(chept.NumeroCheptel)
        End Function

        ''' <summary>
        ''' Charge l'adresse du site du cheptel identifié par le numéro passé en argument.
        ''' </summary>
        ''' <param name="numeroCheptel">Le numéro du cheptel dont on veut charger l'adresse du site</param>
        ''' <returns>L'adresse du site du cheptel</returns>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As AdresseSite
            ' Rejects Nothing before any database access.
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            Dim dRow As DataRow = AdresseSite.ReadData(numeroCheptel)

            ' No row means Nothing is returned rather than an empty address. Otherwise the row is
            ' wrapped with rowPosition 1.
            If (dRow IsNot Nothing) Then
                Return New AdresseSite(dRow, 1)
            Else
                Return Nothing
            End If
        End Function

    End Class

    ''' <summary>
    ''' Collection d'objets AdresseSite.
    ''' </summary>
    <Global.System.Serializable()> _
    Public NotInheritable Class AdresseSiteCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of AdresseSite)

#Region " Private constructors "

        ''' <summary>
        ''' Private, so the collection is created only through NewInstance.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#Region " Serialization "

        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#End Region

#Region " Factory Methods "

        Public Shared Function NewInstance() As AdresseSiteCollection
            Return New AdresseSiteCollection()
        End Function

        Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of AdresseSite)) As AdresseSiteCollection
            Dim rv As AdresseSiteCollection = AdresseSiteCollection.NewInstance()
            ' Starts empty and lets the base InitializeCollection copy in the query results.
            rv.InitializeCollection(queryResult)
            Return rv
        End Function

#End Region

    End Class

End Namespace
