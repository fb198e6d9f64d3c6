' Holds a bovine's entry into and exit from a cheptel, with dates, cause codes, and seller and
' buyer cheptel identifiers and names. There is no FillEntityFromDataRow here. Besides
' deserialization, the protected Set methods are the only writers of the private fields, and
' subclasses call them to populate an instance. The properties return raw values or resolve cause
' codes into CauseEntree and CauseSortie objects on each access. CoordonneesCheptel hands the
' cheptel identifier to the subclass's LoadCoordonneesCheptel. The owned fields are serialized
' after the base data and must be read back in the same order.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer

Namespace Belterex
<System.SerializableAttribute()>
Public MustInherit Class BaseMouvement
    Inherits DataEntity
#Region " Attributes "
    ''' <summary>
    ''' Identifiers stay Nothing until a Set method receives both a non-empty country and a
    ''' non-empty number.
    ''' </summary>
    Private _NumBovin As IdentifiantBovin, _NumeroCheptel As IdentifiantCheptel
    ''' <summary>
    ''' Cause fields hold raw codes that the CauseEntree and CauseSortie properties resolve on
    ''' demand; an unset date stays at the Date default, which equals Date.MinValue.
    ''' </summary>
    Private _DtEntree As Date, _CauseEntree As String
    Private _DtSortie As Date, _CauseSortie As String
    Private _NumeroCheptVendeur As IdentifiantCheptel, _LibCheptVendeur As String
    Private _NumeroCheptAcheteur As IdentifiantCheptel, _LibCheptAcheteur As String
#End Region
#Region " Constructors "
    ''' <summary>
    ''' Passes the row and position to DataEntity unchanged; field values come from the Set methods,
    ''' not from this constructor.
    ''' </summary>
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
        ' The guard comes before the base call, so a null writer fails before any data is written.
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        ' The four identifiers go through WriteObject and the other fields through WriteOptimized.
        ' InternalDeserializeOwnedData reads them in exactly this order, so both methods must
        ' change together.
        writer.WriteObject(_NumBovin)
        writer.WriteObject(_NumeroCheptel)
        writer.WriteOptimized(_DtEntree)
        writer.WriteOptimized(_CauseEntree)
        writer.WriteOptimized(_DtSortie)
        writer.WriteOptimized(_CauseSortie)
        writer.WriteObject(_NumeroCheptVendeur)
        writer.WriteOptimized(_LibCheptVendeur)
        writer.WriteObject(_NumeroCheptAcheteur)
        writer.WriteOptimized(_LibCheptAcheteur)
    End Sub

    ''' <summary>Deserializes owned data with the specified reader.</summary>
    ''' <param name="reader">The <see cref="SerializationReader" /> used to read data.</param>
    ''' <param name="context">Caller-defined context data - should be forwarded to members and sub-objects.</param>
    ''' <exception cref="ArgumentNullException">reader is <c>null</c>.</exception>
    Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            ' The DirectCast types must match what WriteObject wrote at the same position.
            Me._NumBovin = DirectCast(.ReadObject(), IdentifiantBovin)
            Me._NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
            Me._DtEntree = .ReadOptimizedDateTime
            Me._CauseEntree = .ReadOptimizedString
            Me._DtSortie = .ReadOptimizedDateTime
            Me._CauseSortie = .ReadOptimizedString
            Me._NumeroCheptVendeur = DirectCast(.ReadObject(), IdentifiantCheptel)
            Me._LibCheptVendeur = .ReadOptimizedString
            Me._NumeroCheptAcheteur = DirectCast(.ReadObject(), IdentifiantCheptel)
            Me._LibCheptAcheteur = .ReadOptimizedString
        End With
    End Sub
#End Region
#Region " Public Properties "
    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            ' Shows the bovine identifier and, in parentheses, the entry date in the current
            ' culture's short date format. An entry date never set shows as year 1. Returns an
            ' empty string when the bovine identifier is Nothing.
            Return If(_NumBovin IsNot Nothing, "{0} ({1})".ToFormatInvariant(_NumBovin.ToString, _DtEntree.ToShortDateString), String.Empty)
        End Get
    End Property

#End Region
#Region " Overrides "
    ''' <summary>
    ''' Reloading the row is not supported for this class; Return Nothing is reached only if
    ''' ThrowNoReloadSupportException returns.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow As DataRow
        Get
            MyBase.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Subclasses supply the address lookup; CoordonneesCheptel calls it only with a non-Nothing
    ''' identifier.
    ''' </summary>
    Protected MustOverride Function LoadCoordonneesCheptel(chep As IdentifiantCheptel) As IAdresse
#End Region
#Region " Fillers "
    Protected Sub SetNumAnimal(paysBovin As String, numBovin As String)
        ' And runs both IsNullOrEmpty checks. If either part is null or empty, the current
        ' identifier is kept rather than cleared.
        If Not String.IsNullOrEmpty(paysBovin) And Not String.IsNullOrEmpty(numBovin) Then _NumBovin = New IdentifiantBovin(paysBovin, numBovin)
    End Sub
    Protected Sub SetCheptel(paysCheptel As String, numCheptel As String)
        If Not String.IsNullOrEmpty(paysCheptel) And Not String.IsNullOrEmpty(numCheptel) Then _NumeroCheptel = New IdentifiantCheptel(paysCheptel, numCheptel)
    End Sub
    Protected Sub SetDateEntree(dt As Date)
        _DtEntree = dt
    End Sub
    Protected Sub SetCauseEntree(cause As String)
        _CauseEntree = cause
    End Sub
    Protected Sub SetDateSortie(dt As Date)
        _DtSortie = dt
    End Sub
    Protected Sub SetCauseSortie(cause As String)
        _CauseSortie = cause
    End Sub
    Protected Sub SetCheptAcheteur(paysCheptel As String, numCheptel As String)
        ' Same rule as SetNumAnimal: both parts must be non-empty or the buyer identifier is left
        ' as it was.
        If Not String.IsNullOrEmpty(paysCheptel) And Not String.IsNullOrEmpty(numCheptel) Then _NumeroCheptAcheteur = New IdentifiantCheptel(paysCheptel, numCheptel)
    End Sub
    Protected Sub SetNomAcheteur(nom As String)
        _LibCheptAcheteur = nom
    End Sub
    Protected Sub SetCheptVendeur(paysCheptel As String, numCheptel As String)
        If Not String.IsNullOrEmpty(paysCheptel) And Not String.IsNullOrEmpty(numCheptel) Then _NumeroCheptVendeur = New IdentifiantCheptel(paysCheptel, numCheptel)
    End Sub
    Protected Sub SetNomVendeur(nom As String)
        _LibCheptVendeur = nom
    End Sub
#End Region
#Region " Properties "
    Public ReadOnly Property NumeroBovin As IdentifiantBovin
        Get
            Return _NumBovin
        End Get
    End Property
    Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
        Get
            Return _NumeroCheptel
        End Get
    End Property
    Public ReadOnly Property DateEntree As Date
        Get
            Return _DtEntree
        End Get
    End Property
    Public ReadOnly Property CauseEntree As CauseEntree
        Get
            ' Resolves the stored code on each access; the result for an empty or unknown code is
            ' whatever GetCauseEntree returns.
            Return Belterex.CauseEntree.GetCauseEntree(_CauseEntree)
        End Get
    End Property
    Public ReadOnly Property LibelleCauseEntree As String
        Get
            ' Reads CauseEntree twice, so the lookup runs twice per call; a Nothing result yields
            ' an empty label.
            Return If(CauseEntree IsNot Nothing, CauseEntree.Libelle, String.Empty)
        End Get
    End Property
    Public ReadOnly Property CodeCauseEntree As String
        Get
            ' Returns the raw code even when no cause object matches it.
            Return _CauseEntree
        End Get
    End Property
    Public ReadOnly Property DateSortie As Date
        Get
            Return _DtSortie
        End Get
    End Property
    Public ReadOnly Property CauseSortie As CauseSortie
        Get
            ' Resolves the exit code on each access through GetCauseSortie, the same way
            ' CauseEntree does.
            Return Belterex.CauseSortie.GetCauseSortie(_CauseSortie)
        End Get
    End Property
    Public ReadOnly Property LibelleCauseSortie As String
        Get
            Return If(CauseSortie IsNot Nothing, CauseSortie.Libelle, String.Empty)
        End Get
    End Property
    Public ReadOnly Property CodeCauseSortie As String
        Get
            Return _CauseSortie
        End Get
    End Property
    Public ReadOnly Property NumeroCheptelVendeur As IdentifiantCheptel
        Get
            Return _NumeroCheptVendeur
        End Get
    End Property
    Public ReadOnly Property LibelleVendeur As String
        Get
            Return _LibCheptVendeur
        End Get
    End Property
    Public ReadOnly Property NumeroCheptelAcheteur As IdentifiantCheptel
        Get
            Return _NumeroCheptAcheteur
        End Get
    End Property
    Public ReadOnly Property LibelleAcheteur As String
        Get
            Return _LibCheptAcheteur
        End Get
    End Property
    Public ReadOnly Property IdentifiantBovinFormatted As String
        Get
            ' Returns an empty string instead of failing when no bovine identifier was set.
            Return If(_NumBovin IsNot Nothing, _NumBovin.IdentifiantBovinFormatted, String.Empty)
        End Get
    End Property
    Public ReadOnly Property CoordonneesCheptel As IAdresse
        Get
            ' Short-circuits to Nothing, so LoadCoordonneesCheptel never receives a Nothing
            ' identifier from here.
            Return If(_NumeroCheptel Is Nothing, Nothing, LoadCoordonneesCheptel(_NumeroCheptel))
        End Get
    End Property

#End Region
End Class
End Namespace
