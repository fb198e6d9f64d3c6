' Process-wide cache of global parameters keyed by CodeRef, created by the first NewInstance call
' and filled from RefParamDiversCollection.Load. Lookups and ReloadFromDatabase lock the instance
' itself, while _Mylock guards only its creation.
Imports System.Runtime.Serialization
Imports GallaTor.Data

Namespace Lordaren.InterServices.Objets
  <Serializable()> _
  Public NotInheritable Class RefParamDiversDictionary
    Inherits Dictionary(Of String, RefParamDivers)

    ''' <summary>
    ''' Stays Nothing if the constructor throws, so the next NewInstance call tries the load again.
    ''' </summary>
    Private Shared _Instance As RefParamDiversDictionary

    Private Shared ReadOnly _Mylock As New Object

    Private Sub New()
      MyBase.New()

      Dim rows As System.Collections.IEnumerable = RefParamDiversCollection.Load
      ' A failed first load aborts construction, unlike ReloadFromDatabase, which keeps the old
      ' entries. A duplicate CodeRef makes Add throw.
      If rows Is Nothing Then Throw New InvalidOperationException("Une erreur s'est produite dans le chargement des paramètres globaux.")
      For Each rd As RefParamDivers In rows
        Me.Add(rd.CodeRef, rd)
      Next
    End Sub

#Region " Constructor "

    Private Sub New(ByVal serializationInfo As SerializationInfo, ByVal streamingContext As StreamingContext)
      MyBase.New(serializationInfo, streamingContext)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region "Methods"

    Public Sub ReloadFromDatabase()
      ' Cleared before adding so rows deleted from the table also disappear here.
      Dim rows As System.Collections.IEnumerable = RefParamDiversCollection.Load
      ' A failed reload leaves the current entries untouched; the load runs before the lock, so
      ' readers are blocked only during the swap.
      If rows Is Nothing Then Return
      ' Readers look up under the same lock (RefParamDivers.GrabDicEntry), so none sees a half-filled cache.
      SyncLock Me
        Me.Clear()

        For Each rd As RefParamDivers In rows
          Me.Add(rd.CodeRef, rd)
        Next
      End SyncLock

    End Sub

#End Region

#Region "Factory"

    Public Shared Function NewInstance() As RefParamDiversDictionary
      SyncLock _Mylock
        If _Instance Is Nothing Then
          _Instance = New RefParamDiversDictionary
        End If
      End SyncLock

      Return _Instance
    End Function

#End Region

  End Class
End Namespace
