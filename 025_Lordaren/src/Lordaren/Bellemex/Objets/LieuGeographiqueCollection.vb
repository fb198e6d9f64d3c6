' Holds a set of geographic place entities loaded either for one company or for one establishment.
' The public Load overloads only forward, with or without a progress handler, to one of two
' InternalLoad methods. Each InternalLoad creates a data worker and an empty collection, connects
' the handler to both around a single stored-procedure call, fills the collection from the
' returned table, then disconnects the handler. A Nothing owner or a Nothing table gives Nothing
' instead of an empty collection.
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Data.Sql
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Bellemex.Objets

    ''' <summary>
    ''' Collection de lieux géographiques.
    ''' </summary>
    ''' <remarks>Créé le 02/11/2021.</remarks>
    <Serializable()> _
    Public NotInheritable Class LieuGeographiqueCollection
        Inherits BaseDataEntityCollection(Of LieuGeographique)

        ''' <summary>
        ''' Private, so instances come only from NewInstance or from the Load methods.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#Region " Fonctions de sérialisation "

        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

        ' Cette méthode est OBLIGATOIRE afin de pouvoir instancier l'objet.
        Public Overloads Shared Function NewInstance() As LieuGeographiqueCollection
            Return New LieuGeographiqueCollection()
        End Function

        ' Cette méthode est alternative.
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of LieuGeographique)) As LieuGeographiqueCollection
            ' Builds an empty instance first, then initializes it from an existing query result,
            ' with no database access.
            Dim newColl = NewInstance()
            newColl.InitializeCollection(queryResult)
            Return newColl
        End Function

#Region " Charge une collection de lieux géographiques "

        Public Overloads Shared Function Load(ent As EntrepriseBellemex) As LieuGeographiqueCollection
            Return InternalLoad(ent, Nothing)
        End Function

        Public Overloads Shared Function Load(ent As EntrepriseBellemex, handler As EventHandler(Of DataProcessingEventArgs)) As LieuGeographiqueCollection
            Return InternalLoad(ent, handler)
        End Function

        Public Overloads Shared Function Load(etab As Etablissement) As LieuGeographiqueCollection
            Return InternalLoad(etab, Nothing)
        End Function

        Public Overloads Shared Function Load(etab As Etablissement, handler As EventHandler(Of DataProcessingEventArgs)) As LieuGeographiqueCollection
            Return InternalLoad(etab, handler)
        End Function

        ''' <summary>
        ''' Filters by the company's ExternalTableId, not by an entity Id.
        ''' </summary>
        Private Overloads Shared Function InternalLoad(ent As EntrepriseBellemex, handler As EventHandler(Of DataProcessingEventArgs)) As LieuGeographiqueCollection
            If ent Is Nothing Then Return Nothing
            '
            Dim dw = InterServicesDataWorker.NewInstance()
            Dim coll = NewInstance()
            '
            ConnectDataProcessingEvents(coll, dw, handler)
            '
            Dim dt As DataTable
            ' The handler is passed to the query as well as connected through
            ' ConnectDataProcessingEvents, so progress reporting covers the data fetch.
            dt = dw.GetDataTable(handler, CommandType.StoredProcedure, "octave.sp_getcol_LIEUGEOGRAPHIQUE_EntId", _
                    New SqlParameter("@LgEntId", ent.ExternalTableId))
            ' A Nothing table means the result is Nothing rather than an empty collection; callers
            ' must check for both cases.
            If dt Is Nothing Then
                coll = Nothing
            Else
                coll.Fill(True, dt)
            End If
            '
            DisconnectDataProcessingEvents(coll, dw, handler)
            '
            Return coll
        End Function

        ''' <summary>
        ''' Same sequence as the company overload, but filtered by the establishment's Id.
        ''' </summary>
        Private Overloads Shared Function InternalLoad(etab As Etablissement, handler As EventHandler(Of DataProcessingEventArgs)) As LieuGeographiqueCollection
            If etab Is Nothing Then Return Nothing
            '
            Dim dw = InterServicesDataWorker.NewInstance()
            Dim coll = NewInstance()
            '
            ConnectDataProcessingEvents(coll, dw, handler)
            '
            Dim dt As DataTable
            dt = dw.GetDataTable(handler, CommandType.StoredProcedure, "octave.sp_getcol_LIEUGEOGRAPHIQUE_EtaId", _
                    New SqlParameter("@LgEtaId", etab.Id))
            ' As above, a Nothing table makes the method return Nothing.
            If dt Is Nothing Then
                coll = Nothing
            Else
                coll.Fill(True, dt)
            End If
            '
            DisconnectDataProcessingEvents(coll, dw, handler)
            '
            Return coll
        End Function

#End Region

    End Class

End Namespace
