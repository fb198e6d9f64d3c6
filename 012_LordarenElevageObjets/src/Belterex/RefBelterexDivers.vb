' Turns rows returned by stored procedures into reference entries identified by a code and a
' value, and groups them into a serializable collection. An entry fills itself from a DataRow and
' can re-read its own row by querying with its current code and value. The collection loads every
' entry for one code, optionally wiring a processing-event handler around the query. A private
' dictionary keyed by value lets a filtered load pick out only the requested values, in the order
' the caller asked for them. Serialization members only pass through to the base classes.
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Namespace Belterex
  <Serializable()> _
  Public NotInheritable Class RefBelterexDivers
    Inherits BaseRefDivers
    Implements ICopyable(Of RefBelterexDivers)

#Region " Constructeurs "
    Public Sub New()
    End Sub
    
    Private Sub New(dRow As DataRow, rowPosition As Integer)
      MyBase.New(dRow, rowPosition)
    End Sub

    Public Sub New(codeRef As String, valRef As String, libRef As String)
      MyBase.New(codeRef, valRef, libRef)
    End Sub

    ''' <summary>
    ''' Deserialization constructor for the ISerializable pattern; the serializer reaches it by
    ''' reflection, so it can stay private.
    ''' </summary>
    Private Sub New(info As SerializationInfo, context As StreamingContext)
      MyBase.New(info, context)
    End Sub
#End Region ' Constructeurs

#Region " Sérialisation "
    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub
#End Region ' Sérialisation

#Region " Implémentations de IDuplicable "
    Public Shadows Function Copy() As RefBelterexDivers Implements ICopyable(Of RefBelterexDivers).Copy
      ' Shadows exposes a copy typed as RefBelterexDivers. DirectCast throws if CopyCore returns
      ' any other type.
      Return DirectCast(MyBase.CopyCore(), RefBelterexDivers)
    End Function
#End Region ' Implémentations de IDuplicable

#Region " Implémentation spécifique des classes abstraites "
    ''' <summary>
    ''' Reads the columns CodeRef, ValRef, LibRef and Ordre by name, so a result set missing any of
    ''' them throws here.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
      If dRow Is Nothing Then
        Throw New ArgumentNullException("dRow")
      End If

      Me.SetCodeRef(dRow("CodeRef").ToString())
      Me.SetValeurRef(dRow("ValRef").ToString())
      Me.SetLibelleRef(dRow("LibRef").ToString())

      ' A NULL Ordre becomes 0, so afterwards a null order and an explicit zero look the same; a
      ' non-numeric value makes CInt throw.
      If Not dRow.IsNull("Ordre") Then
        Me.SetOrdre(CInt(dRow("Ordre")))
      Else
        Me.SetOrdre(0)
      End If
    End Sub

    ''' <summary>
    ''' The reload key is the current CodeRef and ValRef pair, so changing either before a reload
    ''' fetches a different row, or none.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        Return ReadData(Me.CodeRef, Me.ValRef)
      End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Références diverses (BELTEREX)"
      End Get
    End Property

    Private Shared Function ReadData(codeRef As String, valRef As String) As DataRow
      Return BelterexDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_REF_BELTEREX_DIVERS", _
                                    New SqlParameter("@CodeRef", codeRef), _
                                    New SqlParameter("@ValRef", valRef))
    End Function
#End Region ' Implémentation spécifique des classes abstraites
  End Class

  <Serializable()> _
  Public NotInheritable Class RefBelterexDiversCollection
    Inherits BaseDataEntityCollection(Of RefBelterexDivers)

#Region " Constructeurs "
    ''' <summary>
    ''' Private, so callers outside the class create instances only through NewInstance or Load.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Sub New(info As SerializationInfo, context As StreamingContext)
      MyBase.New(info, context)
    End Sub
#End Region ' Constructeurs

#Region " Sérialisation "
    <SecurityCritical()> _
    Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub
#End Region ' Sérialisation

#Region " Implémentation spécifique des classes abstraites "
    Public Overloads Shared Function NewInstance() As RefBelterexDiversCollection
      Return New RefBelterexDiversCollection()
    End Function

    Public Overloads Shared Function NewInstance(queryResult As IEnumerable(Of RefBelterexDivers)) As RefBelterexDiversCollection
      Dim instance As RefBelterexDiversCollection = NewInstance()
      instance.InitializeCollection(queryResult)
      Return instance
    End Function
#End Region ' Implémentation spécifique des classes abstraites

#Region " Chargement des entités "
    ''' <summary>
    ''' Keyed by ValRef. Two entries sharing a ValRef make Add throw ArgumentException, and a
    ''' Nothing ValRef makes it throw ArgumentNullException.
    ''' </summary>
    <Serializable()> _
    Private NotInheritable Class RefBelterexDiversDictionary
      Inherits Dictionary(Of String, RefBelterexDivers)

      Private Sub New()
      End Sub

      Public Sub New(queryResult As IEnumerable(Of RefBelterexDivers))
        For Each item As RefBelterexDivers In queryResult
          MyBase.Add(item.ValRef, item)
        Next
      End Sub

      Private Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
      End Sub

      <SecurityCritical()> _
      Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
        MyBase.GetObjectData(info, context)
      End Sub

      ''' <summary>
      ''' Passes on Nothing from the collection load, so "no table returned" stays distinct from an
      ''' empty dictionary.
      ''' </summary>
      Public Overloads Shared Function Load(codeRef As String) As RefBelterexDiversDictionary
        Dim col As RefBelterexDiversCollection = RefBelterexDiversCollection.Load(codeRef)
        If col Is Nothing Then
          Return Nothing
        End If
        Return New RefBelterexDiversDictionary(col)
      End Function
    End Class

    ''' <summary>
    ''' A call with only a code binds to this overload rather than the ParamArray one, because VB
    ''' prefers the overload that needs no expansion.
    ''' </summary>
    Public Overloads Shared Function Load(codeRef As String) As RefBelterexDiversCollection
      Return InternalLoad(codeRef, Nothing)
    End Function

    Public Overloads Shared Function Load(codeRef As String, handler As EventHandler(Of DataProcessingEventArgs)) As RefBelterexDiversCollection
      Return InternalLoad(codeRef, handler)
    End Function

    ''' <summary>
    ''' Returns Nothing for a null or empty value list, or when the code has no entries. Otherwise
    ''' it keeps the requested order and silently drops unknown values. For example, asking for "B",
    ''' "X", "A" when A and B exist gives [B, A]. A value listed twice is added twice, as the same
    ''' object.
    ''' </summary>
    Public Overloads Shared Function Load(codeRef As String, ParamArray sOnlyValRef As String()) As RefBelterexDiversCollection
      If sOnlyValRef Is Nothing Then
        Return Nothing
      End If

      If sOnlyValRef.Length = 0 Then
        Return Nothing
      End If

      ' Loads all entries for the code in one query and then filters in memory, whatever the
      ' number of requested values.
      Dim dic As RefBelterexDiversDictionary = RefBelterexDiversDictionary.Load(codeRef)
      If dic Is Nothing OrElse dic.Count = 0 Then
        Return Nothing
      End If

      Dim col As RefBelterexDiversCollection = RefBelterexDiversCollection.NewInstance()

      For Each Item As String In sOnlyValRef
        If dic.ContainsKey(Item) Then
          col.Add(dic(Item))
        End If
      Next

      Return col

    End Function

    Private Shared Function InternalLoad(codeRef As String, handler As EventHandler(Of DataProcessingEventArgs)) As RefBelterexDiversCollection
      Dim worker As BelterexDataWorker = BelterexDataWorker.NewInstance()
      Dim instance As RefBelterexDiversCollection = NewInstance()

      ' Connected before GetDataTable so that events raised during the query reach the handler,
      ' which may be Nothing.
      ConnectDataProcessingEvents(instance, worker, handler)
      Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_REF_BELTEREX_DIVERS", _
                                                    New SqlParameter("@CodeRef", codeRef))
      ' A missing table yields Nothing rather than an empty collection, so callers of every Load
      ' overload must test for Nothing.
      If dt Is Nothing Then
        instance = Nothing
      Else
        instance.Fill(True, dt)
      End If
      ' Runs on both paths, so the handler is unhooked after the query even when no table came
      ' back.
      DisconnectDataProcessingEvents(instance, worker, handler)

      Return instance
    End Function

#End Region ' Chargement des entités
  End Class
End Namespace
