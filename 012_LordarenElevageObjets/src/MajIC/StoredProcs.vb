' Lists the database stored procedures whose names follow a prefix convention, each as a pair of a
' display name and a procedure name qualified with belterex. Every Load function passes its own
' fixed prefix to QueryProcs, which runs one text query and adds one StoredProcs per result row.
' StoredProcs values cannot change after construction, and its constructor is only reachable
' inside the assembly, through the collection's Add.
Option Strict On
Option Explicit On

Imports System.Collections.ObjectModel
Imports GallaTor.Extensions

Imports GallaTor.Data.SqlServer

Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.MajIC


Namespace MajIC
Public NotInheritable Class StoredProcs

#Region " Attributes "

    Private _Name As String
    Private _ProcedureName As String

#End Region

#Region " Constructors "

    Private Sub New()
        ' hide default ctor
        _Name = String.Empty
        _ProcedureName = String.Empty
    End Sub
    Friend Sub New(ByVal name As String, ByVal procName As String)
        _Name = name
        _ProcedureName = procName
    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property

    Public ReadOnly Property ProcedureName() As String
        Get
            Return _ProcedureName
        End Get
    End Property

#End Region

End Class


Public NotInheritable Class StoredProcsCollection
    Inherits Collection(Of StoredProcs)

#Region " Constructors "

    ''' <summary>
    ''' Because this constructor is private, instances of the collection are only created by
    ''' QueryProcs.
    ''' </summary>
    Private Sub New()
        ' hide default ctor
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Wraps the pair in a StoredProcs so callers never build the item themselves.
    ''' </summary>
    Public Overloads Sub Add(ByVal name As String, ByVal procName As String)
        Dim item As New StoredProcs(name, procName)
        MyBase.Add(item)
    End Sub
    ''' <summary>
    ''' The Load functions differ only in the prefix they pass to QueryProcs.
    ''' </summary>
    Public Shared Function LoadProcsTableBefore() As StoredProcsCollection
        Return QueryProcs("SPTBBE")
    End Function
    Public Shared Function LoadProcsTableCharge() As StoredProcsCollection
        Return QueryProcs("SPTBCH")
    End Function

    Public Shared Function LoadProcsTableAfter() As StoredProcsCollection
        Return QueryProcs("SPTBAF")
    End Function
    Public Shared Function LoadProcsGlobalBefore() As StoredProcsCollection
        Return QueryProcs("SPGLBE")
    End Function
    Public Shared Function LoadProcsGlobalAfter() As StoredProcsCollection
        Return QueryProcs("SPGLAF")
    End Function

    ''' <summary>
    ''' Lists procedures named sp_&lt;prefix&gt;_..., qualified as belterex.&lt;name&gt;, plus a
    ''' "[Non défini]" entry sorted among them by name. For example, prefix SPTBBE lists sp_SPTBBE_x
    ''' as belterex.sp_SPTBBE_x.
    ''' </summary>
    Private Shared Function QueryProcs(ByVal prefix As String) As StoredProcsCollection
        Const SQL_SELECT_BY_PREFIX As String = _
        "SELECT name, ('belterex.' + name) AS spname FROM sysobjects WHERE ((type='P') and (name like 'sp_{0}_%')) " & _
        "UNION " & _
        "SELECT '[Non défini]' as name, null AS spname " & _
        "ORDER BY name ASC;"

        Dim sqlWorker As SqlServerWorker = BelterexDataWorker.NewInstance
        Dim col As StoredProcsCollection = New StoredProcsCollection
        ' Puts the prefix in place of {0}; for example, SPTBCH gives the pattern 'sp_SPTBCH_%'.
        Dim sSQL As String = SQL_SELECT_BY_PREFIX.ToFormatInvariant(prefix)
        Dim dt As DataTable = sqlWorker.GetDataTable(Nothing, CommandType.Text, sSQL)
        ' A failed read returns Nothing instead of an empty collection, so every Load function can
        ' return Nothing and callers must check for it.
        If (dt Is Nothing) Then
            col = Nothing
        Else
            For Each dataRow As DataRow In dt.Rows
                ' The "[Non défini]" row has a null spname, which ToString turns into an empty
                ' string, so that entry's ProcedureName is empty.
                col.Add(dataRow("name").ToString(), dataRow("spname").ToString())
            Next
        End If
        Return col
    End Function

#End Region

End Class
End Namespace
