' Holds one link between a herd and a traceability entity for a species, with a start date and an
' optional end date. It is built from one row of belterex.sp_getcol_RAT or restored from
' serialized data. FillEntityFromDataRow maps the row columns into the private fields and looks up
' the species label through EspeceDictionary. The
' InternalSerializeOwnedData/InternalDeserializeOwnedData pair writes and reads the same fields in
' a fixed order. Cheptel and EntiteTracabilite load the related objects on demand, and two shared
' tests classify a link by its species code.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized


Namespace Belterex

<Serializable()> _
Public NotInheritable Class RatachementEntite
    Inherits DataEntity
    Implements ICopyable(Of RatachementEntite)

#Region "Champs privés"

    Private _NumeroCheptel As IdentifiantCheptel
    Private _CpEntite As String
    Private _NumEntite As String
    Private _Espece As String
    ''' <summary>
    ''' Not read from the row: it is taken from EspeceDictionary using _Espece when the row is
    ''' loaded, then carried through serialization.
    ''' </summary>
    Private _LibEspece As String
    Private _DtDebRat As System.DateTime
    ''' <summary>
    ''' Holds Date.MinValue when the TDFinRa column is null, so an open-ended link is detected by
    ''' comparing with Date.MinValue.
    ''' </summary>
    Private _DtFinRat As System.DateTime

#End Region

#Region "Constructeurs"

    Private Sub New(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        MyBase.InternalSerializeOwnedData(writer, context)

        ' The write order (herd id as an object, four strings, two dates) must match
        ' InternalDeserializeOwnedData exactly. A field added, removed or moved on one side only
        ' shifts every later read.
        With writer
            .WriteObject(Me._NumeroCheptel)
            .WriteOptimized(Me._CpEntite)
            .WriteOptimized(Me._NumEntite)
            .WriteOptimized(Me._Espece)
            .WriteOptimized(Me._LibEspece)
            .WriteOptimized(Me._DtDebRat)
            .WriteOptimized(Me._DtFinRat)
        End With
    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
        If reader Is Nothing Then
            Throw New System.ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            ' ReadObject returns Object, so the herd id is cast back before the remaining reads,
            ' which follow the write order.
            Me._NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
            Me._CpEntite = .ReadOptimizedString()
            Me._NumEntite = .ReadOptimizedString()
            Me._Espece = .ReadOptimizedString()
            Me._LibEspece = .ReadOptimizedString()
            Me._DtDebRat = .ReadOptimizedDateTime()
            Me._DtFinRat = .ReadOptimizedDateTime()
        End With
    End Sub

    Public Function Copy() As RatachementEntite Implements ICopyable(Of RatachementEntite).Copy
        Return DirectCast(Me.CopyCore(), RatachementEntite)
    End Function

#End Region

#Region "Propriétés Entity"

    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            ' Only NumEntite is trimmed. For example, Numero 12345, CpEntite FR and NumEntite "042
            ' " give "12345 (FR 042 - <date>)". The date follows ToShortDateString and so depends
            ' on the current culture.
            Return Me._NumeroCheptel.Numero & " (" & Me._CpEntite & " " & Me._NumEntite.Trim() & " - " & Me._DtDebRat.ToShortDateString & ")"
        End Get
    End Property


    Public Overrides ReadOnly Property TypeEntiteMetier As String
        Get
            Return "Rattachement Entite/Cheptel"
        End Get
    End Property

#End Region

#Region " Implémentation du pattern DataEntity "

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If (dRow Is Nothing) Then
            Throw New System.ArgumentNullException("dRow")
        End If

        ' The column names must match the result of belterex.sp_getcol_RAT.
        Me._NumeroCheptel = New IdentifiantCheptel(dRow("CpCheptel").ToString(), dRow("Cheptel").ToString())
        Me._CpEntite = dRow("CpEntite").ToString()
        Me._NumEntite = dRow("Entite").ToString()
        Me._Espece = dRow("Espece").ToString()
        Dim eDico As EspeceDictionary = EspeceDictionary.NewInstance()
        ' A new EspeceDictionary instance is obtained for each row, and the label is copied here
        ' so that LibelleEspece needs no lookup later.
        Me._LibEspece = eDico.Item(Me._Espece).LibParam
        ' TDDebRa must not be null, because CType on a DBNull value throws InvalidCastException;
        ' TDFinRa is tested with IsNull first.
        Me._DtDebRat = CType(dRow("TDDebRa"), Date)
        Me._DtFinRat = If(dRow.IsNull("TDFinRa"), Date.MinValue, CType(dRow("TDFinRa"), Date))
    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
        Get
            ' Reloading a single link is refused; the Return below only gives the getter a value.
            Me.ThrowNoReloadSupportException()
            Return Nothing
        End Get
    End Property

#End Region

#Region "Accesseurs"

    Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
        Get
            Return Me._NumeroCheptel
        End Get
    End Property

    Public ReadOnly Property PaysEntite As String
        Get
            Return Me._CpEntite
        End Get
    End Property


    Public ReadOnly Property NumEntite As String
        Get
            Return Me._NumEntite
        End Get
    End Property

    Public ReadOnly Property Espece As String
        Get
            Return Me._Espece
        End Get
    End Property

    Public ReadOnly Property LibelleEspece As String
        Get
            Return Me._LibEspece
        End Get
    End Property

    Public ReadOnly Property DateDebutRattachement As System.DateTime
        Get
            Return Me._DtDebRat
        End Get
    End Property

    Public ReadOnly Property DateFinRattachement As System.DateTime
        Get
            Return Me._DtFinRat
        End Get
    End Property

    ''' <summary>
    ''' No caching: each read calls Cheptel.Load again, so keep the result in a local variable when
    ''' it is used several times.
    ''' </summary>
    Public ReadOnly Property Cheptel As Cheptel
        Get
            Return Cheptel.Load(Me._NumeroCheptel)
        End Get
    End Property

    ''' <summary>
    ''' Likewise loads the entity by country code and number on every read.
    ''' </summary>
    Public ReadOnly Property EntiteTracabilite As EntiteTracabilite
        Get
            Return EntiteTracabilite.Load(Me._CpEntite, Me._NumEntite)
        End Get
    End Property

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Passing Nothing gives False instead of throwing. The species codes "P" and "V" are compared
    ''' to Espece by plain string equality.
    ''' </summary>
    Public Shared Function EstRattachementPorc(ByVal rattachement As RatachementEntite) As Boolean
        Return Not rattachement Is Nothing AndAlso rattachement.Espece = "P"
    End Function


    Public Shared Function EstRattachementVolaille(ByVal rattachement As RatachementEntite) As Boolean
        Return Not rattachement Is Nothing AndAlso rattachement.Espece = "V"
    End Function

#End Region

End Class
End Namespace
