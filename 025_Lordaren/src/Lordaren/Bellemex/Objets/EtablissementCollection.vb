Namespace Lordaren.Bellemex.Objets

    ''' <summary>
    ''' Classe implémentant la collection des établissements.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public NotInheritable Class EtablissementCollection
        Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of Etablissement)

#Region " Constructeurs "

#Region " Constructeurs par defaut "

        Private Sub New()
            ' Nothing to do
        End Sub

#End Region

#Region " Constructeur de sérialisation "

        ''' <summary>
        ''' Constructeur de sérialisation.
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#End Region

#Region " Methodes de sérialisation "

        ''' <summary>
        ''' Sérialise les données complémentaires.
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Methodes generees du framework DataEntityCollection "

        ''' <summary>
        ''' Returns a new instance of the collection.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function NewInstance() As EtablissementCollection
            Return New EtablissementCollection()
        End Function

        ''' <summary>
        ''' Returns a new instance of the collection.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Etablissement)) As EtablissementCollection
            ' The collection is created empty, then filled from the query result passed in.
            Dim theInstance As EtablissementCollection = NewInstance()
            theInstance.InitializeCollection(queryResult)
            Return theInstance
        End Function

#End Region

#Region " Methodes generees des fonctions "

#Region " Fonctions de base "

#Region " Load "

        ''' <summary>
        ''' Charge les localisations d'une entreprise.
        ''' </summary>
        ''' <param name="ent">Entrepise</param>
        ''' <returns>Collection des établissements</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal ent As EntrepriseBellemex) As EtablissementCollection
            ' This overload passes no event handler, so the load runs without progress
            ' notifications.
            Return InternalLoad(ent, Nothing)
        End Function

        ''' <summary>
        ''' Charge les établissements d'une entreprise.
        ''' </summary>
        ''' <param name="ent">Entreprise</param>
        ''' <param name="handler">Handler d'événement</param>
        ''' <returns>Collection des établissements</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function Load(ByVal ent As EntrepriseBellemex, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EtablissementCollection
            Return InternalLoad(ent, handler)
        End Function

        ''' <summary>
        ''' Charge les établissements d'une entreprise.
        ''' </summary>
        ''' <param name="handler">Handler d'événement</param>
        ''' <returns>Collection des établissements</returns>
        ''' <remarks></remarks>
        Private Overloads Shared Function InternalLoad(ByVal ent As EntrepriseBellemex, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EtablissementCollection
            ' A null company returns Nothing rather than an empty collection, and no query is
            ' made.
            If ent Is Nothing Then Return Nothing

            Dim dataWorker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            Dim theInstance As EtablissementCollection = NewInstance()

            ' Data-processing events are connected before the query so that the handler receives
            ' progress from GetDataTable and Fill. The handler is also passed directly to
            ' GetDataTable.
            ConnectDataProcessingEvents(theInstance, dataWorker, handler)

            ' Establishments are selected by the company's ExternalTableId, which is matched
            ' against LocEntId.
            Dim dataTable As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "octave.sp_getcol_LOCATION_EntId", New Microsoft.Data.SqlClient.SqlParameter("@LocEntId", ent.ExternalTableId))
            ' If no table comes back, the method returns Nothing, not an empty collection. Callers
            ' must distinguish Nothing from a collection with zero items.
            If dataTable Is Nothing Then
                theInstance = Nothing
            Else
                theInstance.Fill(True, dataTable)
            End If

            ' Events are disconnected after the fill, including when theInstance has been set to
            ' Nothing, so the data worker keeps no subscription to the handler.
            DisconnectDataProcessingEvents(theInstance, dataWorker, handler)

            Return theInstance

        End Function

#End Region

#End Region

#End Region

    End Class

End Namespace
