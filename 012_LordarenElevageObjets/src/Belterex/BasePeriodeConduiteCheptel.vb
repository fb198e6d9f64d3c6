' Links a cheptel identifier to a PaysDetenteur and NumDetenteur pair over a start and end date.
' FillEntityFromDataRow maps the row columns into private fields and turns nulls into empty
' strings, Date.MinValue or a Nothing identifier. The serialization pair writes and reads those
' same fields in one fixed order after the base data. The properties return the fields directly,
' except Cheptel, which loads the cheptel on each access; reloading the row is not supported.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer

Namespace Belterex
<System.SerializableAttribute()>
Public MustInherit Class BasePeriodeConduiteCheptel
    Inherits DataEntity
#Region " Attributes "
    Private _NumeroCheptel As IdentifiantCheptel
    ''' <summary>
    ''' Both names are String, because VB applies As String to every name in the list.
    ''' </summary>
    Private _CpDetenteur, _NumDetenteur As String
    Private _DtDebut As Date, _DtFin As Date
#End Region
#Region " Constructors "
    Protected Sub New(ByVal dRow As DataRow, rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub
#End Region
#Region " Serialization members "
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub
    <System.Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>Serializes owned data to the specified writer.</summary>
    ''' <param name="writer">The <see cref="SerializationWriter" /> used to write data.</param>
    ''' <param name="context">Caller-defined context data - should be forwarded to members and sub-objects.</param>
    ''' <exception cref="ArgumentNullException">writer is <c>null</c>.</exception>
    Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        ' The write order here is matched one-for-one by the reads in
        ' InternalDeserializeOwnedData, and both must change together.
        writer.WriteObject(_NumeroCheptel)
        writer.WriteOptimized(_CpDetenteur)
        writer.WriteOptimized(_NumDetenteur)
        writer.WriteOptimized(_DtDebut)
        writer.WriteOptimized(_DtFin)
    End Sub

    ''' <summary>Deserializes owned data with the specified reader.</summary>
    ''' <param name="reader">The <see cref="SerializationReader" /> used to read data.</param>
    ''' <param name="context">Caller-defined context data - should be forwarded to members and sub-objects.</param>
    ''' <exception cref="ArgumentNullException">reader is <c>null</c>.</exception>
    Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            Me._NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
            Me._CpDetenteur = .ReadOptimizedString
            Me._NumDetenteur = .ReadOptimizedString
            Me._DtDebut = .ReadOptimizedDateTime
            Me._DtFin = .ReadOptimizedDateTime
        End With
    End Sub
#End Region
#Region " Public Properties "
    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            ' Always ends with the start date in parentheses, even when the identifier is Nothing,
            ' in which case the text starts directly with " (". Date.MinValue appears as year 1 in
            ' the current culture's short date format.
            Return If(Me._NumeroCheptel Is Nothing, String.Empty, Me._NumeroCheptel.ToString) & " (" & Me._DtDebut.ToShortDateString & ")"
        End Get
    End Property
#End Region
#Region " Overrides "
    Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        ' Both PaysCheptel and NumCheptel must be non-null, or the identifier is Nothing.
        Me._NumeroCheptel = If(Not dRow.IsNull("PaysCheptel") And Not dRow.IsNull("NumCheptel"),
            New IdentifiantCheptel(dRow("PaysCheptel").ToString, dRow("NumCheptel").ToString), Nothing)
        ' The PaysDetenteur column feeds _CpDetenteur, which is exposed as PaysDetenteur.
        Me._CpDetenteur = If(Not dRow.IsNull("PaysDetenteur"), dRow("PaysDetenteur").ToString, String.Empty)
        Me._NumDetenteur = If(Not dRow.IsNull("NumDetenteur"), dRow("NumDetenteur").ToString, String.Empty)
        ' A null date column becomes Date.MinValue, so callers must test for that value instead of
        ' Nothing.
        Me._DtDebut = If(Not dRow.IsNull("DtDebut"), CDate(dRow("DtDebut")), Date.MinValue)
        Me._DtFin = If(Not dRow.IsNull("DtFin"), CDate(dRow("DtFin")), Date.MinValue)
    End Sub
    Protected Overrides ReadOnly Property ReloadDataRow As DataRow
        Get
            ' Reloading is not supported; Return Nothing is reached only if
            ' ThrowNoReloadSupportException returns.
            MyBase.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property
#End Region
#Region " Properties "
    Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
        Get
            Return Me._NumeroCheptel
        End Get
    End Property
    Public ReadOnly Property Cheptel As Cheptel
        Get
            ' Calls Cheptel.Load on every access with no caching here. The identifier may be
            ' Nothing when either cheptel column was null.
            Return Belterex.Cheptel.Load(Me._NumeroCheptel)
        End Get
    End Property
    Public ReadOnly Property PaysDetenteur As String
        Get
            Return Me._CpDetenteur
        End Get
    End Property
    Public ReadOnly Property NumDetenteur As String
        Get
            Return Me._NumDetenteur
        End Get
    End Property
    Public ReadOnly Property DateDebutConduite As Date
        Get
            Return Me._DtDebut
        End Get
    End Property
    Public ReadOnly Property DateFinConduite As Date
        Get
            Return Me._DtFin
        End Get
    End Property
#End Region

End Class
End Namespace
