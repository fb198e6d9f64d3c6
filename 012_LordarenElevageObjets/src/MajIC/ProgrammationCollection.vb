Option Strict On
Option Explicit On

Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.MajIC

Namespace MajIC
''' <summary>
''' Collection of Programmation steps, filled from one of three stored procedures: by element, by
''' programme, or by programme and user.
''' </summary>
<Serializable()> _
Public NotInheritable Class ProgrammationCollection
    Inherits BaseBelterexUpdatableDataEntityCollection(Of Programmation)

#Region " Constructors "

    ''' <summary>
    ''' Kept private so that instances are only made through NewInstance or the Load overloads.
    ''' </summary>
    Private Sub New()
        ' Protection du constructeur par défaut
    End Sub

#Region " Constructeurs protégés requis pour la sérialisation binaire "

    ''' <summary>
    ''' Deserialization constructor; the base class restores the whole state.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Delegates all restoring to the base collection, since this class declares no fields of
        ' its own; a field added here would also have to be written in GetObjectData and read back
        ' here to survive binary serialization.
        MyBase.New(info, context)

    End Sub

    ''' <summary>
    ''' Only forwards to the base GetObjectData, so the serialized form is exactly what the base
    ''' class writes; the attribute marks the override as security-critical code.
    ''' </summary>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

    End Sub

#End Region

#End Region

#Region " Methods "

    ''' <summary>
    ''' Shadows hides the base factory so callers get a ProgrammationCollection back; every other
    ''' factory and loader in this class builds its collection through this method, the one route to
    ''' the private constructor.
    ''' </summary>
    Public Shared Shadows Function NewInstance() As ProgrammationCollection
        Return New ProgrammationCollection()
    End Function

    ''' <summary>
    ''' Builds a new collection from query results through InitializeCollection, not from the
    ''' database.
    ''' </summary>
    Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of Programmation)) As ProgrammationCollection
        ' The empty collection is created first, then the base InitializeCollection takes the
        ' query results; no data worker or stored procedure is involved.
        Dim c As ProgrammationCollection = ProgrammationCollection.NewInstance()
        c.InitializeCollection(queryResult)
        Return c
    End Function

    ''' <summary>
    ''' The Element overloads do no null check of their own; InternalLoad throws
    ''' ArgumentNullException for a null elem before any worker or collection is created.
    ''' </summary>
    Public Shared Function Load(ByVal elem As Element) As ProgrammationCollection
        Return InternalLoad(elem, Nothing)
    End Function
    Public Shared Function Load(ByVal elem As Element, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProgrammationCollection
        Return InternalLoad(elem, handler)
    End Function

    ''' <summary>
    ''' Checked here because IdProgramme is read from refProg. The string overloads pass the id on
    ''' unchecked.
    ''' </summary>
    Public Shared Function Load(ByVal refProg As RefProgramme, ByVal bWithNX As Boolean) As ProgrammationCollection
        ' The check has to come before refProg.IdProgramme is read, or a null refProg would
        ' surface as a NullReferenceException instead of an ArgumentNullException naming the
        ' parameter.
        If (refProg Is Nothing) Then
            Throw New ArgumentNullException("refProg")
        End If
        Return InternalLoad(refProg.IdProgramme, bWithNX, Nothing)
    End Function
    ''' <summary>
    ''' Same as the two-argument overload but forwards handler, which is wired to this load's
    ''' collection and worker only.
    ''' </summary>
    Public Shared Function Load(ByVal refProg As RefProgramme, ByVal bWithNX As Boolean, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProgrammationCollection
        If (refProg Is Nothing) Then
            Throw New ArgumentNullException("refProg")
        End If
        Return InternalLoad(refProg.IdProgramme, bWithNX, handler)
    End Function
    Public Shared Function Load(ByVal sIdProg As String, ByVal bWithNX As Boolean) As ProgrammationCollection
        Return InternalLoad(sIdProg, bWithNX, Nothing)
    End Function
    Public Shared Function Load(ByVal sIdProg As String, ByVal bWithNX As Boolean, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProgrammationCollection
        Return InternalLoad(sIdProg, bWithNX, handler)
    End Function

    Public Shared Function Load(ByVal refProg As RefProgramme, ByVal sUtilisateur As String, ByVal bWithNX As Boolean) As ProgrammationCollection
        If (refProg Is Nothing) Then
            Throw New ArgumentNullException("refProg")
        End If
        Return InternalLoad(refProg.IdProgramme, sUtilisateur, bWithNX, Nothing)
    End Function
    Public Shared Function Load(ByVal refProg As RefProgramme, ByVal sUtilisateur As String, ByVal bWithNX As Boolean, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProgrammationCollection
        If (refProg Is Nothing) Then
            Throw New ArgumentNullException("refProg")
        End If
        Return InternalLoad(refProg.IdProgramme, sUtilisateur, bWithNX, handler)
    End Function
    ''' <summary>
    ''' Neither sIdProg nor sUtilisateur is checked before they become procedure parameters.
    ''' </summary>
    Public Shared Function Load(ByVal sIdProg As String, ByVal sUtilisateur As String, ByVal bWithNX As Boolean) As ProgrammationCollection
        Return InternalLoad(sIdProg, sUtilisateur, bWithNX, Nothing)
    End Function
    Public Shared Function Load(ByVal sIdProg As String, ByVal sUtilisateur As String, ByVal bWithNX As Boolean, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProgrammationCollection
        Return InternalLoad(sIdProg, sUtilisateur, bWithNX, handler)
    End Function

    ''' <summary>
    ''' The handler is connected before the query and disconnected after it, so it only receives
    ''' events raised during this load. Returns Nothing, not an empty collection, when no table
    ''' comes back.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal elem As Element, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProgrammationCollection
        ' Keeping the guard here lets both Element overloads share it, and it runs before the
        ' worker and collection are created.
        If (elem Is Nothing) Then
            Throw New ArgumentNullException("elem")
        End If
        ' Each call builds its own worker and collection.
        Dim data As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim c As ProgrammationCollection = ProgrammationCollection.NewInstance
        ' Wiring comes before GetDataTable so events raised while the query runs can reach the
        ' handler; the handler is also handed to GetDataTable directly.
        GallaTor.Objets.Core.BaseDataEntityCollection(Of Programmation).ConnectDataProcessingEvents(c, data, handler)
        ' The element's IdElement is the only filter, sent as @CdElement to the element procedure.
        Dim dt As DataTable = data.GetDataTable(handler, _
                                                CommandType.StoredProcedure, _
                                                "progs.sp_getcol_MAJIC_PROG_Element", _
                                                New Microsoft.Data.SqlClient.SqlParameter("@CdElement", elem.IdElement))
        ' A missing table and an empty table differ: only the first gives Nothing, while a table
        ' with zero rows still goes through Fill.
        If (dt Is Nothing) Then
            c = Nothing
        Else
            ' Fill loads the collection from the rows of dt; every loader in these files passes
            ' True in the same way.
            c.Fill(True, dt)
        End If
        GallaTor.Objets.Core.BaseDataEntityCollection(Of Programmation).DisconnectDataProcessingEvents(c, data, handler)
        ' The result is either the filled collection or Nothing, never a partly filled one from
        ' another branch.
        Return c
    End Function

    Private Shared Function InternalLoad(ByVal sIdProg As String, ByVal bWithNX As Boolean, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProgrammationCollection
        Dim data As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim c As ProgrammationCollection = ProgrammationCollection.NewInstance
        GallaTor.Objets.Core.BaseDataEntityCollection(Of Programmation).ConnectDataProcessingEvents(c, data, handler)
        ' sIdProg and bWithNX go to the programme procedure as @CdProg and @WithNX; with
        ' CommandType.StoredProcedure, SqlClient matches parameters by name, not position.
        Dim dt As DataTable = data.GetDataTable(handler, _
                                                CommandType.StoredProcedure, _
                                                "progs.sp_getcol_MAJIC_PROG_Programme", _
                                                New Microsoft.Data.SqlClient.SqlParameter("@CdProg", sIdProg), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@WithNX", bWithNX))
        ' With no table, callers get Nothing and must test for it.
        If (dt Is Nothing) Then
            c = Nothing
        Else
            ' Same Fill call as the element load, so both paths build Programmation items from
            ' rows the same way.
            c.Fill(True, dt)
        End If
        GallaTor.Objets.Core.BaseDataEntityCollection(Of Programmation).DisconnectDataProcessingEvents(c, data, handler)
        Return c
    End Function

    Private Shared Function InternalLoad(ByVal sIdProg As String, ByVal sUtilisateur As String, ByVal bWithNX As Boolean, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ProgrammationCollection
        Dim data As BelterexDataWorker = BelterexDataWorker.NewInstance
        Dim c As ProgrammationCollection = ProgrammationCollection.NewInstance
        GallaTor.Objets.Core.BaseDataEntityCollection(Of Programmation).ConnectDataProcessingEvents(c, data, handler)
        Dim dt As DataTable = data.GetDataTable(handler, _
                                                CommandType.StoredProcedure, _
                                                "progs.sp_getcol_MAJIC_PROG_ProgrammeUtilisateur", _
                                                New Microsoft.Data.SqlClient.SqlParameter("@CdProg", sIdProg), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@NomUtil", sUtilisateur), _
                                                New Microsoft.Data.SqlClient.SqlParameter("@WithNX", bWithNX))
        ' A missing table gives Nothing, exactly as in the other two loaders.
        If (dt Is Nothing) Then
            c = Nothing
        Else
            c.Fill(True, dt)
        End If
        GallaTor.Objets.Core.BaseDataEntityCollection(Of Programmation).DisconnectDataProcessingEvents(c, data, handler)
        Return c
    End Function
#End Region

End Class
End Namespace
