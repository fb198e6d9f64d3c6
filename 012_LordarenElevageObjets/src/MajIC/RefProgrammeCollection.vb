Option Strict On
Option Explicit On

Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.MajIC

Namespace MajIC
''' <summary>
''' Collection of all reference programmes, loaded from progs.sp_getcol_MAJIC_PROG_REF.
''' </summary>
<Serializable()> _
Public NotInheritable Class RefProgrammeCollection
    Inherits BaseBelterexUpdatableDataEntityCollection(Of RefProgramme)

#Region " Constructors "

    ''' <summary>
    ''' Private so that instances come only from NewInstance or Load.
    ''' </summary>
    Private Sub New()
        ' Protection du constructeur par défaut
    End Sub

#Region " Constructeurs protégés requis pour la sérialisation binaire "

    ''' <summary>
    ''' Deserialization constructor; the base collection restores all state, as this class declares
    ''' no fields of its own.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

    End Sub

    ''' <summary>
    ''' Only forwards to the base GetObjectData, so the serialized form is whatever the base writes.
    ''' </summary>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

    End Sub

#End Region

#End Region

#Region " Methods "

    ''' <summary>
    ''' Shadows the base factory to return the concrete type; NewInstance(queryResult) and
    ''' InternalLoad both create their collection through it.
    ''' </summary>
    Public Shared Shadows Function NewInstance() As RefProgrammeCollection
        Return New RefProgrammeCollection()
    End Function

    Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of RefProgramme)) As RefProgrammeCollection
        Dim c As RefProgrammeCollection = RefProgrammeCollection.NewInstance()
        c.InitializeCollection(queryResult)
        Return c
    End Function

    ''' <summary>
    ''' There is no filter: the procedure is called without parameters, so the result is every row
    ''' it returns.
    ''' </summary>
    Public Shared Function Load() As RefProgrammeCollection
        Return InternalLoad(Nothing)
    End Function

    Public Shared Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As RefProgrammeCollection
        Return InternalLoad(handler)
    End Function

    ''' <summary>
    ''' Returns Nothing instead of an empty collection when no table comes back. Load() without
    ''' arguments passes no handler.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As RefProgrammeCollection
        Dim data As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim c As RefProgrammeCollection = RefProgrammeCollection.NewInstance
        ' Connected before GetDataTable so events raised during the query can reach the handler,
        ' which GetDataTable also receives.
        GallaTor.Objets.Core.BaseDataEntityCollection(Of RefProgramme).ConnectDataProcessingEvents(c, data, handler)
        Dim dt As DataTable = data.GetDataTable(handler, _
                                                CommandType.StoredProcedure, _
                                                "progs.sp_getcol_MAJIC_PROG_REF")
        ' A missing table gives Nothing, while a table with zero rows still goes through Fill.
        If (dt Is Nothing) Then
            c = Nothing
        Else
            c.Fill(True, dt)
        End If
        GallaTor.Objets.Core.BaseDataEntityCollection(Of RefProgramme).DisconnectDataProcessingEvents(c, data, handler)
        Return c
    End Function

#End Region

End Class
End Namespace
