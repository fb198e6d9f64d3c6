' Holds Element entities. A collection is built empty, from an existing sequence, or from the rows
' returned by the stored procedure progs.sp_getcol_MAJIC_ELEMENTS. Both Load overloads go through
' InternalLoad. InternalLoad creates a data worker and an empty collection, connects the
' processing events to the optional handler, fetches a DataTable, fills the collection from it,
' and then disconnects the events. If the fetch gives no table, Load returns Nothing instead of an
' empty collection, so callers must test the result.
Imports System.Runtime.Serialization

Imports GallaTor.Error
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.UI
Imports GallaTor.UI.Sys

Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient

Namespace MajIC

    ''' <summary>Collection d'éléments MAJIC</summary>
    <Serializable()> _
    Public NotInheritable Class ElementCollection
        Inherits BaseBelterexUpdatableDataEntityCollection(Of Element)

#Region " Constructeur(s) "

        ''' <summary>Constructeur par défaut</summary>
        Private Sub New()
            ' The constructor is private, so instances come only from NewInstance or the Load
            ' methods.
            MyBase.New()
        End Sub

        ''' <summary>Constructeur de désérialisation</summary>
        Private Sub New _
            (ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " GetObjectData "

        ''' <summary>Sérialisation</summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData _
         (ByVal info As System.Runtime.Serialization.SerializationInfo, _
          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " New "

        ''' <summary>Générer une nouvelle collection vide.</summary>
        Public Shared Shadows Function NewInstance() As ElementCollection
            Return New ElementCollection
        End Function

        ''' <summary>Créer une nouvelle collection à partir d'une autre ensemble de données existante.</summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of Element)) As ElementCollection
            Dim coll As ElementCollection = ElementCollection.NewInstance()
            ' Starts from an empty collection and then adds the given items, so both factories
            ' share one construction path.
            coll.InitializeCollection(queryResult)
            Return (coll)
        End Function


#End Region

#Region " Load "

        ''' <summary>Créer et charger une collection de toutes les Eléments enregistés</summary>
        Public Shared Function Load() As ElementCollection
            ' With no handler, the load runs without a progress callback.
            Return InternalLoad(Nothing)
        End Function

        Public Shared Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ElementCollection
            Return InternalLoad(handler)
        End Function

        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ElementCollection

            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim coll As ElementCollection = ElementCollection.NewInstance()
            ' Connected before the fetch so that events raised while GetDataTable runs can reach
            ' the handler.
            ElementCollection.ConnectDataProcessingEvents(coll, dataWorker, handler)
            Dim dt As DataTable = dataWorker.GetDataTable _
                (handler, CommandType.StoredProcedure, "progs.sp_getcol_MAJIC_ELEMENTS")
            ''Si erreur lors du chargement
            If (dt Is Nothing) Then
                ' A failed read yields Nothing. A query with no rows instead gives an empty
                ' DataTable and so an empty collection.
                coll = Nothing
            Else
                'Chargement de la collection à partir du datatable 
                coll.Fill(True, dt)
            End If
            ' Runs on both branches and undoes the connection made before the fetch.
            ElementCollection.DisconnectDataProcessingEvents(coll, dataWorker, handler)
            Return (coll)

        End Function

#End Region

    End Class


End Namespace
