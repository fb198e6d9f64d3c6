Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References


Namespace Belterex

''' <summary>
''' Sheep and goat census of one herd for one BDNI year. The herd and AnneeBdni together are the key
''' used by ReloadDataRow.
''' </summary>
<Serializable()> _
Public NotInheritable Class RecensementOC
    Inherits DataEntity
    Implements ICopyable(Of RecensementOC)

#Region "Champs privés"

    ''' <summary>
    ''' Holds one sheep-and-goat census row for a herd. The row is fetched from SQL Server stored
    ''' procedures and kept as read-only counts with derived totals. The shared Load, LoadMinAnnee
    ''' and LoadMaxAnnee overloads check their arguments and pass Cheptel-based calls on to the
    ''' IdentifiantCheptel-based ones. Those run a procedure through a new BelterexDataWorker and
    ''' wrap the returned row, or return Nothing when no row comes back. FillEntityFromDataRow maps
    ''' a row's columns into the private fields, and ReloadDataRow fetches the same row again by
    ''' herd and AnneeBdni. The binary serializer carries instances, so its write and read methods
    ''' must keep the fields in one shared order.
    ''' </summary>
    Private _NumeroCheptel As IdentifiantCheptel
    Private _AnneeBdni As Annee
    Private _CampagneRecensement As Annee
    ''' <summary>
    ''' The ten counts are stored exactly as the row gives them. No range or sign check is applied
    ''' anywhere, so a negative count flows unchanged into the totals below.
    ''' </summary>
    Private _OvinsLaitAnneePassee As Integer
    Private _OvinsViandeAnneePassee As Integer
    Private _OvinsLaitReproducteurs As Integer
    Private _OvinsViandeReproducteurs As Integer
    Private _OvinsEngraissesAnneePassee As Integer
    Private _CaprinsLaitAnneePassee As Integer
    Private _CaprinsViandeAnneePassee As Integer
    Private _CaprinsLaitReproducteurs As Integer
    Private _CaprinsViandeReproducteurs As Integer
    Private _CaprinsEngraissesAnneePassee As Integer

#End Region

#Region "Constructeurs"

    ''' <summary>
    ''' Private, so inside this class only the shared loaders create instances from a row. Each of
    ''' the three loaders passes position 1 along with the row.
    ''' </summary>
    Private Sub New(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    ''' <summary>
    ''' Constructor for the standard ISerializable pattern. It only forwards to the base and
    ''' restores no field of this class itself.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Writes no field of this class directly and defers entirely to the base implementation. The
    ''' owned fields travel through InternalSerializeOwnedData instead.
    ''' </summary>
    <System.Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' The base's owned data is written before this class's fields. A Nothing writer is rejected
    ''' before anything is written, so a partial stream is never produced by this method.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
        If writer Is Nothing Then
            Throw New System.ArgumentNullException("writer")
        End If

        MyBase.InternalSerializeOwnedData(writer, context)

        With writer
            ' The write order must match the read order in InternalDeserializeOwnedData field by
            ' field. The three objects come first, then the ten counts.
            .WriteObject(Me._NumeroCheptel)
            .WriteObject(Me._AnneeBdni)
            .WriteObject(Me._CampagneRecensement)
            ' Each WriteOptimized here is paired with a ReadOptimizedInt32 at the same position on
            ' the read side. Changing the call kind on only one side misaligns every field that
            ' follows it.
            .WriteOptimized(Me._OvinsLaitAnneePassee)
            .WriteOptimized(Me._OvinsViandeAnneePassee)
            .WriteOptimized(Me._OvinsLaitReproducteurs)
            .WriteOptimized(Me._OvinsViandeReproducteurs)
            .WriteOptimized(Me._OvinsEngraissesAnneePassee)
            .WriteOptimized(Me._CaprinsLaitAnneePassee)
            .WriteOptimized(Me._CaprinsViandeAnneePassee)
            .WriteOptimized(Me._CaprinsLaitReproducteurs)
            .WriteOptimized(Me._CaprinsViandeReproducteurs)
            .WriteOptimized(Me._CaprinsEngraissesAnneePassee)
        End With
    End Sub

    ''' <summary>
    ''' Reads back in the exact order of InternalSerializeOwnedData, base data first. A DirectCast
    ''' throws InvalidCastException if the stream holds an object of another type at that position,
    ''' for example when the two methods have drifted apart.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
        If reader Is Nothing Then
            Throw New System.ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            Me._NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
            Me._AnneeBdni = DirectCast(.ReadObject(), Annee)
            Me._CampagneRecensement = DirectCast(.ReadObject(), Annee)
            Me._OvinsLaitAnneePassee = .ReadOptimizedInt32()
            Me._OvinsViandeAnneePassee = .ReadOptimizedInt32()
            Me._OvinsLaitReproducteurs = .ReadOptimizedInt32()
            Me._OvinsViandeReproducteurs = .ReadOptimizedInt32()
            Me._OvinsEngraissesAnneePassee = .ReadOptimizedInt32()
            Me._CaprinsLaitAnneePassee = .ReadOptimizedInt32()
            Me._CaprinsViandeAnneePassee = .ReadOptimizedInt32()
            Me._CaprinsLaitReproducteurs = .ReadOptimizedInt32()
            Me._CaprinsViandeReproducteurs = .ReadOptimizedInt32()
            Me._CaprinsEngraissesAnneePassee = .ReadOptimizedInt32()
        End With
    End Sub

    ''' <summary>
    ''' Typed wrapper over CopyCore. The DirectCast relies on CopyCore returning a RecensementOC for
    ''' this sealed class.
    ''' </summary>
    Public Function Copy() As RecensementOC Implements ICopyable(Of RecensementOC).Copy
        Return DirectCast(Me.CopyCore(), RecensementOC)
    End Function

#End Region

#Region "Propriétés Entity"

    ''' <summary>
    ''' Both key fields must be set before this is read, because ToString and Notation4Chiffres are
    ''' called on them without checks. If either is Nothing, the property throws.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            ' Herd identifier followed by the four-digit BDNI year. The census campaign year is
            ' not part of the identity.
            Return Me._NumeroCheptel.ToString & " - " & Me._AnneeBdni.Notation4Chiffres
        End Get
    End Property


    ''' <summary>
    ''' Constant label for this entity kind that does not depend on any field. It pairs with
    ''' IdentiteEntiteMetier to name the record.
    ''' </summary>
    Public Overrides ReadOnly Property TypeEntiteMetier As String
        Get
            Return "Recensement O/C"
        End Get
    End Property

#End Region

#Region " Implémentation du pattern DataEntity "

    ''' <summary>
    ''' Every column name read here must exist in the rows returned by all three procedures used by
    ''' the loaders and by ReloadDataRow. A missing column makes the DataRow indexer throw
    ''' ArgumentException.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        If dRow Is Nothing Then
            Throw New ArgumentNullException("dRow")
        End If

        ' The herd key is built from the country-code and number columns. This is the same pair
        ' the procedures receive back as @CpCheptel and @Cheptel, so a loaded entity can find its
        ' own row again.
        Me._NumeroCheptel = New IdentifiantCheptel(dRow("CpCheptel").ToString(), dRow("Cheptel").ToString())
        ' AnneeBdni and CampagneRecensement are two separate years taken from their column text.
        ' Only AnneeBdni is used as the key for queries and reload.
        Me._AnneeBdni = New Annee(dRow("AnneeBDNI").ToString())
        Me._CampagneRecensement = New Annee(dRow("CampagneRecensement").ToString())
        ' The counts are cast without null checks, so every count column must hold a number. A
        ' DBNull value makes the cast throw.
        Me._OvinsLaitAnneePassee = CType(dRow("OvinsLaitAnneePassee"), Integer)
        Me._OvinsViandeAnneePassee = CType(dRow("OvinsViandeAnneePassee"), Integer)
        Me._OvinsLaitReproducteurs = CType(dRow("OvinsLaitReproducteurs"), Integer)
        Me._OvinsViandeReproducteurs = CType(dRow("OvinsViandeReproducteurs"), Integer)
        Me._OvinsEngraissesAnneePassee = CType(dRow("OvinsEngraissesAnneePassee"), Integer)
        Me._CaprinsLaitAnneePassee = CType(dRow("CaprinsLaitAnneePassee"), Integer)
        Me._CaprinsViandeAnneePassee = CType(dRow("CaprinsViandeAnneePassee"), Integer)
        Me._CaprinsLaitReproducteurs = CType(dRow("CaprinsLaitReproducteurs"), Integer)
        Me._CaprinsViandeReproducteurs = CType(dRow("CaprinsViandeReproducteurs"), Integer)
        Me._CaprinsEngraissesAnneePassee = CType(dRow("CaprinsEngraissesAnneePassee"), Integer)
    End Sub

    ''' <summary>
    ''' Override of the base's reload hook. It depends only on _NumeroCheptel and _AnneeBdni, so a
    ''' row whose CampagneRecensement or counts changed is still found and read again.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
        Get
            ' Rereads the row by herd and AnneeBdni. This gives Nothing if either is Nothing or if
            ' the row no longer exists.
            Return RecensementOC.ReadData(Me._NumeroCheptel, Me._AnneeBdni)
        End Get
    End Property

#End Region

#Region "Accesseurs"

    ''' <summary>
    ''' Every accessor in this region is read-only. Fields change only in FillEntityFromDataRow and
    ''' InternalDeserializeOwnedData.
    ''' </summary>
    Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
        Get
            Return Me._NumeroCheptel
        End Get
    End Property

    Public ReadOnly Property AnneeBdni As Annee
        Get
            Return Me._AnneeBdni
        End Get
    End Property

    Public ReadOnly Property CampagneRecensement As Annee
        Get
            Return Me._CampagneRecensement
        End Get
    End Property

    Public ReadOnly Property OvinsLaitAnneePassee As Integer
        Get
            Return Me._OvinsLaitAnneePassee
        End Get
    End Property

    Public ReadOnly Property OvinsViandeAnneePassee As Integer
        Get
            Return Me._OvinsViandeAnneePassee
        End Get
    End Property

    ''' <summary>
    ''' Totals are computed on each read and never stored. VB Integer addition is overflow-checked
    ''' by default, so a sum past Integer.MaxValue raises OverflowException unless the project turns
    ''' those checks off.
    ''' </summary>
    Public ReadOnly Property TotalOvinsAnneePassee As Integer
        Get
            ' Dairy plus meat sheep of the previous year: 120 dairy and 30 meat give 150.
            Return Me._OvinsLaitAnneePassee + Me._OvinsViandeAnneePassee
        End Get
    End Property

    Public ReadOnly Property OvinsLaitReproducteurs As Integer
        Get
            Return Me._OvinsLaitReproducteurs
        End Get
    End Property

    Public ReadOnly Property OvinsViandeReproducteurs As Integer
        Get
            Return Me._OvinsViandeReproducteurs
        End Get
    End Property

    Public ReadOnly Property TotalOvinsReproducteurs() As Integer
        Get
            ' Dairy plus meat breeding sheep: 80 and 20 give 100.
            Return Me._OvinsLaitReproducteurs + Me._OvinsViandeReproducteurs
        End Get
    End Property

    Public ReadOnly Property OvinsEngraissesAnneePassee As Integer
        Get
            Return Me._OvinsEngraissesAnneePassee
        End Get
    End Property

    Public ReadOnly Property TotalOvins() As Integer
        Get
            ' Previous-year total plus breeding total plus fattened sheep: 150 + 100 + 40 = 290.
            Return Me.TotalOvinsAnneePassee + Me.TotalOvinsReproducteurs + Me._OvinsEngraissesAnneePassee
        End Get
    End Property


    ''' <summary>
    ''' The goat fields mirror the sheep fields one for one. They occupy the five serialization
    ''' slots right after the sheep counts.
    ''' </summary>
    Public ReadOnly Property CaprinsLaitAnneePassee As Integer
        Get
            Return Me._CaprinsLaitAnneePassee
        End Get
    End Property

    Public ReadOnly Property CaprinsViandeAnneePassee As Integer
        Get
            Return Me._CaprinsViandeAnneePassee
        End Get
    End Property

    Public ReadOnly Property TotalCaprinsAnneePassee As Integer
        Get
            ' Dairy plus meat goats of the previous year.
            Return Me._CaprinsLaitAnneePassee + Me._CaprinsViandeAnneePassee
        End Get
    End Property

    Public ReadOnly Property CaprinsLaitReproducteurs As Integer
        Get
            Return Me._CaprinsLaitReproducteurs
        End Get
    End Property

    Public ReadOnly Property CaprinsViandeReproducteurs As Integer
        Get
            Return Me._CaprinsViandeReproducteurs
        End Get
    End Property

    Public ReadOnly Property TotalCaprinsReproducteurs As Integer
        Get
            ' Dairy plus meat breeding goats.
            Return Me._CaprinsLaitReproducteurs + Me._CaprinsViandeReproducteurs
        End Get
    End Property

    Public ReadOnly Property CaprinsEngraissesAnneePassee As Integer
        Get
            Return Me._CaprinsEngraissesAnneePassee
        End Get
    End Property

    Public ReadOnly Property TotalCaprins() As Integer
        Get
            ' Previous-year total plus breeding total plus fattened goats, with the same sum as
            ' TotalOvins.
            Return Me.TotalCaprinsAnneePassee + Me.TotalCaprinsReproducteurs + Me._CaprinsEngraissesAnneePassee
        End Get
    End Property

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Returns Nothing for a Nothing argument instead of throwing, unlike the public loaders. This
    ''' lets ReloadDataRow call it on any instance.
    ''' </summary>
    Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel, ByVal an As Annee) As System.Data.DataRow
        If numeroCheptel Is Nothing Then
            Return Nothing
        End If

        If an Is Nothing Then
            Return Nothing
        End If

        ' A fresh worker is created on each call, and the class keeps no worker in a field. Calls
        ' are therefore independent of each other.
        Dim wrk As BelterexDataWorker = BelterexDataWorker.NewInstance()
        ' The year is sent as its four-digit notation, the same form as IdentiteEntiteMetier uses.
        Return wrk.GetDataRow(System.Data.CommandType.StoredProcedure, _
            "belterex.sp_get_V_RECENSEMENT_OC", _
            New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
            New SqlParameter("@Cheptel", numeroCheptel.Numero), _
            New SqlParameter("@AnneeBDNI", an.Notation4Chiffres))
    End Function


    ''' <summary>
    ''' Convenience overload: it checks both arguments itself and then keys the lookup on the herd's
    ''' NumeroCheptel.
    ''' </summary>
    Public Shared Function Load(ByVal chept As Cheptel, ByVal an As Annee) As RecensementOC
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If

        If an Is Nothing Then
            Throw New ArgumentNullException("an")
        End If

        Return RecensementOC.Load(chept.NumeroCheptel, an)
    End Function


    ''' <summary>
    ''' Returns Nothing when the herd has no census for that year.
    ''' </summary>
    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal an As Annee) As RecensementOC
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        If an Is Nothing Then
            Throw New ArgumentNullException("an")
        End If

        ' Both arguments were rejected above when Nothing. A Nothing result from ReadData here
        ' therefore means only that the procedure returned no row.
        Dim dRow As System.Data.DataRow = ReadData(numeroCheptel, an)
        If Not dRow Is Nothing Then
            ' A single row is always given position 1, as in the other single-row loaders.
            Return New RecensementOC(dRow, 1)
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Checks the herd, then forwards its NumeroCheptel to the identifier overload, which does the
    ''' database call.
    ''' </summary>
    Public Shared Function LoadMinAnnee(ByVal chept As Cheptel) As RecensementOC
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If

        Return RecensementOC.LoadMinAnnee(chept.NumeroCheptel)
    End Function


    ''' <summary>
    ''' No year is sent. The procedure alone chooses the row. Returns Nothing when it returns no
    ''' row.
    ''' </summary>
    Public Shared Function LoadMinAnnee(ByVal numeroCheptel As IdentifiantCheptel) As RecensementOC
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        ' Only the two herd parameters are passed, unlike ReadData and LoadMaxAnnee. The row must
        ' still carry every column FillEntityFromDataRow reads.
        Dim wrk As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim dRow As System.Data.DataRow = wrk.GetDataRow(System.Data.CommandType.StoredProcedure, _
            "belterex.sp_get_V_RECENSEMENT_OC_MinAnnee", _
            New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
            New SqlParameter("@Cheptel", numeroCheptel.Numero))
        ' Position 1, as in the other single-row loaders.
        If Not dRow Is Nothing Then
            Return New RecensementOC(dRow, 1)
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' The four LoadMaxAnnee overloads form a chain. Cheptel forms substitute chept.NumeroCheptel,
    ''' forms without a limit supply Annee.CurrentAnnee, and every path ends in the
    ''' IdentifiantCheptel and limit overload that calls the procedure.
    ''' </summary>
    Public Shared Function LoadMaxAnnee(ByVal chept As Cheptel) As RecensementOC
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If

        ' Uses Annee.CurrentAnnee as the limit.
        Return RecensementOC.LoadMaxAnnee(chept.NumeroCheptel, Annee.CurrentAnnee)
    End Function


    Public Shared Function LoadMaxAnnee(ByVal chept As Cheptel, ByVal limiteAnnee As Annee) As RecensementOC
        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If

        If limiteAnnee Is Nothing Then
            Throw New ArgumentNullException("limiteAnnee")
        End If

        Return RecensementOC.LoadMaxAnnee(chept.NumeroCheptel, limiteAnnee)
    End Function


    Public Shared Function LoadMaxAnnee(ByVal numeroCheptel As IdentifiantCheptel) As RecensementOC
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        Return RecensementOC.LoadMaxAnnee(numeroCheptel, Annee.CurrentAnnee)
    End Function


    Public Shared Function LoadMaxAnnee(ByVal numeroCheptel As IdentifiantCheptel, ByVal limiteAnnee As Annee) As RecensementOC
        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If

        If limiteAnnee Is Nothing Then
            Throw New ArgumentNullException("limiteAnnee")
        End If

        Dim wrk As BelterexDataWorker = BelterexDataWorker.NewInstance()
        Dim dRow As System.Data.DataRow = wrk.GetDataRow(System.Data.CommandType.StoredProcedure, _
            "belterex.sp_get_V_RECENSEMENT_OC_MaxAnnee", _
            New SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
            New SqlParameter("@Cheptel", numeroCheptel.Numero), _
            New SqlParameter("@LimiteAnneeBDNI", limiteAnnee.Notation4Chiffres))
        ' Nothing is returned when no row comes back, matching Load and LoadMinAnnee, so callers
        ' must test the result before use.
        If Not dRow Is Nothing Then
            Return New RecensementOC(dRow, 1)
        End If

        Return Nothing
    End Function

#End Region

End Class
End Namespace
