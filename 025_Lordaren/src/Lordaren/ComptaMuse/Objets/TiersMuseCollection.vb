' Holds a serializable collection of TiersMuse entities and fills it for one comptabilité from the
' SQL Server stored procedure muse.sp_getcol_MS_TIE_AvecRemise. Both public load methods lead into
' one private loader. That loader creates a data worker, wires its processing events to the
' collection and the optional handler, reads a DataTable, fills the collection and then unwires
' the events. Instances come only from the shared NewInstance factories, because the constructors
' are private.
Imports System.Runtime.Serialization
Imports GallaTor.Common
Imports GallaTor.Data.SqlServer

Namespace Lordaren.ComptaMuse.Objets

    <Serializable()>
    Public NotInheritable Class TiersMuseCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of TiersMuse)

        Private Sub New()

        End Sub

        ''' <summary>
        ''' Deserialization constructor. It and GetObjectData pass straight through to the base
        ''' collection, so the base class decides what gets stored.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#Region "Shared - Constructors"

        Public Overloads Shared Function NewInstance() As TiersMuseCollection
            Return New TiersMuseCollection
        End Function

        ''' <summary>
        ''' Wraps an existing query result: the items go to InitializeCollection on a fresh empty
        ''' collection instead of being loaded from the database.
        ''' </summary>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of TiersMuse)) As TiersMuseCollection
            Dim col As TiersMuseCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

#End Region

#Region "Shared - Load Methods"

        Public Shared Function LoadAvecRemise(compta As InterServices.Objets.Comptabilite) As TiersMuseCollection
            Return InternalLoadAvecRemise(compta, Nothing)
        End Function

        ''' <summary>
        ''' Performs the same load as LoadAvecRemise, but lets the caller receive the worker's
        ''' processing events through the handler.
        ''' </summary>
        Public Shared Function Load(compta As InterServices.Objets.Comptabilite, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As TiersMuseCollection
            Return InternalLoadAvecRemise(compta, handler)
        End Function

        Private Shared Function InternalLoadAvecRemise(compta As InterServices.Objets.Comptabilite, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As TiersMuseCollection
            If compta Is Nothing Then Throw New ArgumentNullException("compta")

            'Créer un DBWorker pour travailler
            Dim worker As InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance()

            Dim col As TiersMuseCollection = TiersMuseCollection.NewInstance

            'Connecter les événements entre les différents objets
            ConnectDataProcessingEvents(col, worker, handler)

            'Charger les données
            Dim data As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "muse.sp_getcol_MS_TIE_AvecRemise",
                                                        New Microsoft.Data.SqlClient.SqlParameter("@CdComptabilite", compta.IdComptabilite))

            ' A Nothing DataTable makes the method return Nothing rather than an empty collection,
            ' so callers must test the result for Nothing.
            If data Is Nothing Then
                col = Nothing
            Else
                'Alimenter la collection avec les données
                col.Fill(True, data)
            End If

            'Déconnecter les événements entre les différents objets
            DisconnectDataProcessingEvents(col, worker, handler)

            Return col

        End Function

#End Region

    End Class

End Namespace
