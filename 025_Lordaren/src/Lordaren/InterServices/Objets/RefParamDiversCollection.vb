' Loads the whole global parameter table into a collection of RefParamDivers through
' sp_getcol_REF_PARAM_All. Both Load overloads go through Load_All. Load_All wires the optional
' progress handler to the worker and the collection for the duration of the query, then fills from
' the returned DataTable. It returns Nothing when no table comes back. RefParamDiversDictionary
' builds its entries from this result.
#Region " Imports "

Imports Microsoft.Data.SqlClient
Imports Lordaren.InterServices.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core

#End Region

Namespace Lordaren.InterServices.Objets

  <Serializable()> _
  Public NotInheritable Class RefParamDiversCollection
    Inherits BaseDataEntityCollection(Of RefParamDivers)

#Region " Constructors "

    Private Sub New()
      MyBase.New()

    End Sub

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    Public Shared Function NewInstance() As RefParamDiversCollection
      Return New RefParamDiversCollection
    End Function

    ''' <summary>
    ''' Wraps an existing sequence of parameters in a new collection without any database access.
    ''' </summary>
    Public Shared Function NewInstance( _
       ByVal queryResult As IEnumerable(Of RefParamDivers)) _
            As RefParamDiversCollection

      Dim col As RefParamDiversCollection = NewInstance()
      col.InitializeCollection(queryResult)
      Return col

    End Function

#End Region

#Region "Methods"

    Public Shared Function Load() As RefParamDiversCollection
      Return Load_All(Nothing)
    End Function

    Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefParamDiversCollection
      Return Load_All(handler)
    End Function

    Private Shared Function Load_All(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefParamDiversCollection
      Dim dao As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As RefParamDiversCollection = RefParamDiversCollection.NewInstance()

      BaseDataEntityCollection(Of RefParamDivers).ConnectDataProcessingEvents(col, dao, handler)
      Dim dt As DataTable = dao.GetDataTable(handler, CommandType.StoredProcedure, _
            "dbo.sp_getcol_REF_PARAM_All")

      ' RefParamDiversDictionary tests for this Nothing to detect a failed load.
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If

      BaseDataEntityCollection(Of RefParamDivers).DisconnectDataProcessingEvents(col, dao, handler)

      Return col

    End Function

#End Region

  End Class

End Namespace
