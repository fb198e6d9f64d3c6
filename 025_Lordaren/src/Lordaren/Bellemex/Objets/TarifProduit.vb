' Holds one product price row: a unit price, a validity start date, an optional end date, and
' creation and modification audit data. Instances come only from a DataRow, through the shared
' Load overloads that call stored procedures via InterServicesDataWorker, or from deserialization.
' FillEntityFromDataRow maps the row columns to the private fields, and the fast serializer writes
' and reads those same fields in one fixed order. The audit properties turn the stored user codes
' into Acteur objects by calling Acteur.GetActeur on every access.
Imports System.Runtime.Serialization
Imports GallaTor
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Bellemex.Objets
''' <summary>
''' The entity is read-only: it exposes no setters, and its fields change only through row filling
''' or deserialization.
''' </summary>
<Serializable()> Public NotInheritable Class TarifProduit
    Inherits DataEntity
    Implements IBellemexUpdateInfo

#Region "Private attributes"

    ' ReSharper disable InconsistentNaming
    Private _TpId As String
    Private _TpProduit As String
    Private _TpPuHt As Decimal
    Private _TpDateDebutValidite As Date
    ''' <summary>
    ''' A null end date in the database leaves this at the Date default (Nothing, that is
    ''' 01/01/0001), which DateFinValidite returns as is.
    ''' </summary>
    Private _TpDateFinValidite As Date
    Private _TpCreId As String
    Private _TpCrDt As Date

    Private _TpModId As String
    Private _TpUpD As Date
    ' ReSharper restore InconsistentNaming

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Initializes a new instance of the TarifProduit class.
    ''' </summary>
    Private Sub New(dRow As DataRow, rowPosition As Integer)

        ' This constructor is private, so outside code obtains instances only through Load.
        MyBase.New(dRow, rowPosition)

    End Sub

#End Region

#Region "Serialization implementation"

    ''' <summary>
    ''' Initializes a new instance of the TarifProduit class for serialization.
    ''' </summary>
    Private Sub New(info As SerializationInfo, context As StreamingContext)

        MyBase.New(info, context)

    End Sub

    <Security.SecurityCritical()>
    Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Serializes the owned data members.
    ''' </summary>
    ''' <param name="writer">The writer to use for serialization</param>
    ''' <param name="context">The serialization context</param>
    Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)
        ' The write order here must match the read order in InternalDeserializeOwnedData field for
        ' field, or every later field is read from the wrong position in the stream.
        writer.WriteOptimized(_TpId)
        writer.WriteOptimized(_TpProduit)
        writer.WriteOptimized(_TpPuHt)
        writer.WriteOptimized(_TpDateDebutValidite)
        writer.WriteOptimized(_TpDateFinValidite)
        writer.WriteOptimized(_TpCreId)
        writer.WriteOptimized(_TpCrDt)
        writer.WriteOptimized(_TpModId)
        writer.WriteOptimized(_TpUpD)
    End Sub

    ''' <summary>
    ''' Deserializes the owned data members.
    ''' </summary>
    ''' <param name="reader">The reader to use for deserialization</param>
    ''' <param name="context">The serialization context</param>
    Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)
        With reader
            ' These reads mirror the writes one to one. Adding or moving a field requires the same
            ' change in both methods.
            _TpId = .ReadOptimizedString
            _TpProduit = .ReadOptimizedString
            _TpPuHt = .ReadOptimizedDecimal
            _TpDateDebutValidite = .ReadOptimizedDateTime
            _TpDateFinValidite = .ReadOptimizedDateTime
            _TpCreId = .ReadOptimizedString
            _TpCrDt = .ReadOptimizedDateTime
            _TpModId = .ReadOptimizedString
            _TpUpD = .ReadOptimizedDateTime
        End With
    End Sub

#End Region

#Region "Implementation of ObjetMetier members"

    Public Overrides ReadOnly Property TypeEntiteMetier As String
        Get
            Return "Tarif Produit BELLEMEX"
        End Get
    End Property

    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            ' The business identity is the trimmed TpId column, which is also the key registered
            ' as the primary key value.
            Return IdTarifProduit
        End Get
    End Property

#End Region

#Region "DataEntity implementation"

    Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)

        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        ' ToString on a DBNull column gives an empty string, so null text columns become "" rather
        ' than Nothing.
        _TpId = dRow("TpId").ToString().Trim()
        _TpProduit = dRow("TpProduit").ToString().Trim()
        ' CDec and CDate throw on DBNull, so TpPuHt, TpDateDebutValidite, TpCrDt and TpUpD must be
        ' non-null in the returned row.
        _TpPuHt = CDec(dRow("TpPuHt"))
        _TpDateDebutValidite = CDate(dRow("TpDateDebutValidite"))
        ' Only the end date is tested for null. An open-ended price therefore keeps the default
        ' Date value.
        _TpDateFinValidite = If(dRow.IsNull("TpDateFinValidite"), Nothing, CDate(dRow("TpDateFinValidite")))
        _TpCreId = dRow("TpCreId").ToString().Trim()
        _TpModId = dRow("TpModId").ToString().Trim()
        _TpCrDt = CDate(dRow("TpCrDt"))
        _TpUpD = CDate(dRow("TpUpD"))

        ' This must run after _TpId is assigned, since IdTarifProduit reads that field.
        MyBase.SetObjectDatabasePrimaryKeyValue(IdTarifProduit)

    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow As DataRow
        Get
            ' The row is reloaded by id through the same stored procedure as Load. An empty id
            ' yields Nothing.
            Return ReadData(IdTarifProduit)
        End Get
    End Property

#End Region

#Region "Implementation des membres de l'interface IBellemexUpdateInfo"

    Public ReadOnly Property DateCreation As Date Implements IBellemexUpdateInfo.DateCreation
        Get
            Return _TpCrDt
        End Get
    End Property

    Public ReadOnly Property CodeUserCreation As String Implements IBellemexUpdateInfo.CodeUserCreation
        Get
            Return _TpCreId
        End Get
    End Property

    Public ReadOnly Property ActeurCreation As Acteur Implements IBellemexUpdateInfo.ActeurCreation
        Get
            ' A new lookup runs on each access, and the result may be Nothing, as the null check
            ' in UserCreation allows.
            Return Objets.Acteur.GetActeur(_TpCreId)
        End Get
    End Property

    Public ReadOnly Property UserCreation As String Implements IBellemexUpdateInfo.UserCreation
        Get
            Dim res = Objets.Acteur.GetActeur(_TpCreId)
            ' If the user code resolves to no actor, an empty string is returned instead of
            ' Nothing.
            Return If(res Is Nothing, String.Empty, res.NomPrenom)
        End Get
    End Property

    Public ReadOnly Property DateModification As Date Implements IBellemexUpdateInfo.DateModification
        Get
            Return _TpUpD
        End Get
    End Property

    Public ReadOnly Property CodeUserModification As String Implements IBellemexUpdateInfo.CodeUserModification
        Get
            Return _TpModId
        End Get
    End Property

    Public ReadOnly Property ActeurModification As Acteur Implements IBellemexUpdateInfo.ActeurModification
        Get
            ' The modification actor is looked up from _TpModId in the same way as the creation
            ' actor.
            Return Objets.Acteur.GetActeur(_TpModId)
        End Get
    End Property

    Public ReadOnly Property UserModification As String Implements IBellemexUpdateInfo.UserModification
        Get
            Dim res = Objets.Acteur.GetActeur(_TpModId)
            Return If(res Is Nothing, String.Empty, res.NomPrenom)
        End Get
    End Property

#End Region

#Region "Public properties"

    Public ReadOnly Property IdTarifProduit As String
        Get
            Return _TpId
        End Get
    End Property

    Public ReadOnly Property CodeProduit As String
        Get
            Return _TpProduit
        End Get
    End Property

    Public ReadOnly Property PrixUnitaireHT As Decimal
        Get
            Return _TpPuHt
        End Get
    End Property

    Public ReadOnly Property DateDebutValidite As Date
        Get
            Return _TpDateDebutValidite
        End Get
    End Property

    Public ReadOnly Property DateFinValidite As Date
        Get
            ' The result is 01/01/0001 when the row had no end date, so callers comparing dates
            ' must treat that value as open-ended.
            Return _TpDateFinValidite
        End Get
    End Property

#End Region

#Region "Shared class data access methods"

    Private Shared Function ReadData(tpId As String) As DataRow

        ' A null or empty id skips the database call entirely.
        If String.IsNullOrEmpty(tpId) Then Return Nothing

        ' The stored procedure is expected to return a single row for the given id, or Nothing
        ' when none matches.
        Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure,
                          "octave.sp_get_TARIF_PRODUIT_Id",
                                              {
                                                      New SqlParameter("@TpId", tpId)
                                              })

    End Function

    ''' <summary>
    ''' The result is Nothing both for an empty id and for an id with no row. Otherwise the row is
    ''' wrapped with row position 1.
    ''' </summary>
    Public Shared Function Load(tpId As String) As TarifProduit

        Dim dRow = ReadData(tpId)
        If dRow Is Nothing Then Return Nothing
        Return New TarifProduit(dRow, 1)

    End Function

    ''' <summary>
    ''' Charge le tarif actif pour le produit passé en paramètre.
    ''' </summary>
    ''' <param name="dtActif">Date dans la période de validité de l'historique gérant le tarif.</param>
    ''' <param name="prd">Produit pour lequel on recherche la tarification.</param>
    ''' <returns>Instance d'objet dialoguant avec l'entité tarif active pour la date et le produit donnés ou <see langword="Nothing" /> si aucune ligne de donnée ne correspond à ces informations.</returns>
    Public Shared Function Load(dtActif As Date, prd As Produit) As TarifProduit

        ' A null product returns Nothing without querying.
        If prd Is Nothing Then Return Nothing

        ' The product is passed by its IdProduit, which matches the TpProduit column filled into
        ' CodeProduit.
        Dim dRow = InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure,
                                                                    "octave.sp_get_TARIF_PRODUIT_ActifCodeProduit",
                                                                    {
                                                                            New SqlParameter("@Dt", dtActif),
                                                                            New SqlParameter("@TpProduit", prd.IdProduit)
                                                                    })
        Return If(dRow Is Nothing, Nothing, New TarifProduit(dRow, 1))

    End Function

#End Region

End Class
End Namespace
