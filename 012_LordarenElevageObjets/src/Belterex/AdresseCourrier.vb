' Loads the mailing address of a herd from the belterex.sp_get_ADR stored procedure and exposes it
' through ISimpleAdresse. Load checks its argument, ReadData sends the herd identifier as two
' parameters and gets back one DataRow, and a non-null row becomes an AdresseCourrier. Its
' FillEntityFromDataRow copies each column into a wrapped SimpleAdresse, plus the herd identifier,
' the department and the specific-address flag. ReloadDataRow reruns the same query from the
' stored identifier. Several name-bearing getters strip asterisks before returning, and the
' companion collection can only be created through its NewInstance factories.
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
    ''' Mailing address of a herd, built from the single row returned by belterex.sp_get_ADR. The
    ''' address parts live in a wrapped SimpleAdresse, and every ISimpleAdresse member forwards to
    ''' it.
    ''' </summary>
    <Global.System.Serializable()> _
Public NotInheritable Class AdresseCourrier
        Inherits DataEntity
        Implements ISimpleAdresse
        Implements ICopyable(Of AdresseCourrier)

#Region " Champs "

        ''' <summary>
        ''' Holds the address parts, and every ISimpleAdresse member below reads from it. It must be
        ''' set before any of them is used; FillEntityFromDataRow and InternalDeserializeOwnedData
        ''' both set it.
        ''' </summary>
        Private _MyAdresse As SimpleAdresse

        ''' <summary>
        ''' Herd key built from the CpCheptel and Cheptel columns. It feeds IdentiteEntiteMetier and
        ''' is the only input ReloadDataRow passes to ReadData.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel

        Private _Departement As String

        ''' <summary>
        ''' Copied straight from the AdrSpec column and exposed unchanged as AdresseSpecifique.
        ''' </summary>
        Private _AdresseSpec As Boolean

#End Region

        ''' <summary>
        ''' Private, so instances come only from Load or from the serialization constructor. Load
        ''' passes 1 as rowPosition, and it is forwarded unchanged to DataEntity.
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
            ' Adds nothing of its own to info; the four owned fields are handled by the two
            ' FastSerializer overrides below.
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            ' The base data goes first, and InternalDeserializeOwnedData reads it back first. The
            ' four fields then follow in a fixed order that the reader must mirror exactly, so a
            ' new field has to be added at the same position in both methods.
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteObject(Me._MyAdresse)
            writer.WriteObject(Me._NumeroCheptel)
            ' WriteOptimized for a string pairs with ReadOptimizedString on the reading side;
            ' using a different pair would misread everything after it.
            writer.WriteOptimized(Me._Departement)
            writer.Write(Me._AdresseSpec)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Reads in the order written (address, herd id, department, flag); a mismatch
                ' would shift every later value in the stream.
                Me._MyAdresse = CType(.ReadObject, SimpleAdresse)
                Me._NumeroCheptel = CType(.ReadObject, IdentifiantCheptel)
                Me._Departement = .ReadOptimizedString
                Me._AdresseSpec = .ReadBoolean
            End With 'reader
        End Sub

#End Region

        ''' <summary>
        ''' Shadows hides the base Copy so callers get a typed AdresseCourrier; the copy itself
        ''' comes from the base CopyCore and is only cast here.
        ''' </summary>
        Public Shadows Function Copy() As AdresseCourrier Implements ICopyable(Of AdresseCourrier).Copy
            Return CType(MyBase.CopyCore(), AdresseCourrier)
        End Function

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Only the herd number is used here, not its country code. An empty string stands
                ' in when no identifier is set.
                If (Me._NumeroCheptel IsNot Nothing) Then Return Me._NumeroCheptel.Numero

                Return String.Empty
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Adresse courrier d'un cheptel"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Expects the columns of the belterex.sp_get_ADR result, which is the same row Load
            ' and ReloadDataRow obtain from ReadData.
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' A fresh SimpleAdresse on every fill, so values from an earlier fill never survive a
            ' reload.
            Me._MyAdresse = New SimpleAdresse()
            ' These two columns are read without a null test; a DBNull becomes an empty string
            ' through ToString, giving an identifier with empty parts.
            Me._NumeroCheptel = New IdentifiantCheptel(dRow("CpCheptel").ToString(), dRow("Cheptel").ToString())

            ' Each optional column below follows the same rule: a NULL becomes String.Empty, so
            ' the getters later return empty text rather than Nothing. For example, a NULL
            ' Adresse2 makes the Adresse2 property return an empty string.
            If (Not dRow.IsNull("Civil")) Then
                Me._MyAdresse.SetCivil(dRow("Civil").ToString())
            Else
                Me._MyAdresse.SetCivil(String.Empty)
            End If

            If (Not dRow.IsNull("Nom")) Then
                Me._MyAdresse.SetNom(dRow("Nom").ToString())
            Else
                Me._MyAdresse.SetNom(String.Empty)
            End If

            If (Not dRow.IsNull("Adresse")) Then
                Me._MyAdresse.SetAdresse1(dRow("Adresse").ToString())
            Else
                Me._MyAdresse.SetAdresse1(String.Empty)
            End If

            If (Not dRow.IsNull("Adresse2")) Then
                Me._MyAdresse.SetAdresse2(dRow("Adresse2").ToString())
            Else
                Me._MyAdresse.SetAdresse2(String.Empty)
            End If

            If (Not dRow.IsNull("CPostal")) Then
                Me._MyAdresse.SetCPostal(dRow("CPostal").ToString())
            Else
                Me._MyAdresse.SetCPostal(String.Empty)
            End If

            If (Not dRow.IsNull("Commune")) Then
                Me._MyAdresse.SetCommune(dRow("Commune").ToString())
            Else
                Me._MyAdresse.SetCommune(String.Empty)
            End If

            If (Not dRow.IsNull("Tel1")) Then
                Me._MyAdresse.SetTel1(dRow("Tel1").ToString())
            Else
                Me._MyAdresse.SetTel1(String.Empty)
            End If

            If (Not dRow.IsNull("Tel2")) Then
                Me._MyAdresse.SetTel2(dRow("Tel2").ToString())
            Else
                Me._MyAdresse.SetTel2(String.Empty)
            End If

            If (Not dRow.IsNull("Fax")) Then
                Me._MyAdresse.SetFax(dRow("Fax").ToString())
            Else
                Me._MyAdresse.SetFax(String.Empty)
            End If

            ' Departement has no null test; DBNull.ToString yields an empty string, so a NULL
            ' department reads as empty.
            Me._Departement = dRow("Departement").ToString()
            ' AdrSpec is cast directly, so a DBNull in that column makes CType throw an
            ' InvalidCastException rather than give False.
            Me._AdresseSpec = CType(dRow("AdrSpec"), Boolean)
        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-queries with the stored herd id. If that id were Nothing, ReadData would
                ' return Nothing without running the query.
                Return AdresseCourrier.ReadData(Me._NumeroCheptel)
            End Get
        End Property

#Region " Interface ISimpleAdresse "

        Public ReadOnly Property Civilite() As String Implements ISimpleAdresse.Civilite
            Get
                Return Me._MyAdresse.Civilite
            End Get
        End Property : Public ReadOnly Property Nom() As String Implements ISimpleAdresse.Nom
            Get
                ' Asterisks are removed before returning, so a stored name "ABC*" comes out as
                ' "ABC". NomComplet, the two full formatted addresses and NomContact strip them
                ' the same way, while the other parts pass through unchanged.
                Return Me._MyAdresse.Nom.Replace("*", "")
            End Get
        End Property
        Public ReadOnly Property NomComplet() As String Implements ISimpleAdresse.NomComplet
            Get
                Return Me._MyAdresse.NomComplet.Replace("*", "")
            End Get
        End Property : Public ReadOnly Property Adresse1() As String Implements ISimpleAdresse.Adresse1
            Get
                Return Me._MyAdresse.Adresse1
            End Get
        End Property
        Public ReadOnly Property Adresse2() As String Implements ISimpleAdresse.Adresse2
            Get
                Return Me._MyAdresse.Adresse2
            End Get
        End Property : Public ReadOnly Property CodePostal() As String Implements ISimpleAdresse.CodePostal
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
        End Property : Public ReadOnly Property Telephone1() As String Implements ISimpleAdresse.Telephone1
            Get
                Return Me._MyAdresse.Telephone1
            End Get
        End Property : Public ReadOnly Property Telephone1Formatted() As String Implements ISimpleAdresse.Telephone1Formatted
            Get
                Return Me._MyAdresse.Telephone1Formatted
            End Get
        End Property : Public ReadOnly Property Telephone2() As String Implements ISimpleAdresse.Telephone2
            Get
                Return Me._MyAdresse.Telephone2
            End Get
        End Property : Public ReadOnly Property Telephone2Formatted() As String Implements ISimpleAdresse.Telephone2Formatted
            Get
                Return Me._MyAdresse.Telephone2Formatted
            End Get
        End Property : Public ReadOnly Property Fax() As String Implements ISimpleAdresse.Fax
            Get
                Return Me._MyAdresse.Fax
            End Get
        End Property : Public ReadOnly Property FaxFormatted() As String Implements ISimpleAdresse.FaxFormatted
            Get
                Return Me._MyAdresse.FaxFormatted
            End Get
        End Property : Public ReadOnly Property Mail() As String Implements ISimpleAdresse.Mail
            Get
                ' FillEntityFromDataRow reads no mail column, so this returns whatever a new
                ' SimpleAdresse holds.
                Return Me._MyAdresse.Mail
            End Get
        End Property : Public ReadOnly Property AdresseCompleteFormatted() As String Implements ISimpleAdresse.AdresseCompleteFormatted
            Get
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
            ' Comparison and the ToAdresse conversions are delegated to the wrapped SimpleAdresse,
            ' which still holds names with any asterisks. The stripping done by Nom and the other
            ' getters does not apply here.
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
        ''' ID du cheptel.
        ''' </summary>
        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return Me._NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property Departement() As String
            Get
                Return Me._Departement
            End Get
        End Property

        Public ReadOnly Property AdresseSpecifique() As Boolean
            Get
                Return Me._AdresseSpec
            End Get
        End Property


        Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel) As DataRow
            ' A Nothing identifier yields no row instead of a query. Load throws before it could
            ' pass Nothing, so this case only arises through ReloadDataRow.
            If (numeroCheptel Is Nothing) Then Return Nothing

            Dim db As SqlServerWorker = BelterexDataWorker.NewInstance()
            ' params(1) declares a two-element array, with indices 0 and 1.
            Dim params(1) As SqlParameter
            ' CodePays goes to @CpCheptel and Numero to @Cheptel, matching the columns
            ' FillEntityFromDataRow later reads back into the identifier.
            params(0) = New SqlParameter("@CpCheptel", numeroCheptel.CodePays)
            params(1) = New SqlParameter("@Cheptel", numeroCheptel.Numero)

            ' A new worker is created on each call. The returned row is either wrapped by Load or
            ' handed back through ReloadDataRow.
            Return db.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_ADR", params)
        End Function

        ''' <summary>
        ''' Charge l'adresse de courrier pour le cheptel passé en argument.
        ''' </summary>
        ''' <param name="chept">Le cheptel dont on veut charger l'adresse de courrier</param>
        ''' <returns>L'adresse de courrier du cheptel, ou Nothing si inexistante.</returns>
        Public Shared Function Load(ByVal chept As Cheptel) As AdresseCourrier
            ' Unlike ReadData, Load rejects a Nothing argument with an exception.
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")

            ' Delegates to the identifier overload; if the herd has no NumeroCheptel, that
            ' overload throws ArgumentNullException for "numeroCheptel".
            Return AdresseCourrier.Load(chept.NumeroCheptel)
        End Function

        ''' <summary>
        ''' Charge l'adresse de courrier pour le cheptel portant le numéro passé en argument.
        ''' </summary>
        ''' <param name="numeroCheptel">Le numéro de cheptel dont on veut charger l'adresse de courrier</param>
        ''' <returns>L'adresse de courrier du cheptel, ou Nothing si inexistante.</returns>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As AdresseCourrier
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")

            Dim dRow As DataRow = AdresseCourrier.ReadData(numeroCheptel)

            ' When ReadData yields Nothing, Load returns Nothing instead of an empty address, as
            ' its summary promises.
            If (dRow IsNot Nothing) Then
                Return New AdresseCourrier(dRow, 1)
            Else
                Return Nothing
            End If
        End Function

    End Class

    ''' <summary>
    ''' Collection d'objets AdresseCourrier.
    ''' </summary>
    <Global.System.Serializable()> _
    Public NotInheritable Class AdresseCourrierCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of AdresseCourrier)

#Region " Private constructors "

        ''' <summary>
        ''' Private, so callers create instances only through NewInstance.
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

        Public Shared Function NewInstance() As AdresseCourrierCollection
            Return New AdresseCourrierCollection()
        End Function

        Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of AdresseCourrier)) As AdresseCourrierCollection
            Dim rv As AdresseCourrierCollection = AdresseCourrierCollection.NewInstance()
            ' Starts from an empty collection and lets the base InitializeCollection fill it from
            ' queryResult.
            rv.InitializeCollection(queryResult)
            Return rv
        End Function

#End Region

    End Class

End Namespace
