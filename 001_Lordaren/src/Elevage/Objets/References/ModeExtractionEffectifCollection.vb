' Holds the full list of extraction-mode entities, read through one stored procedure that takes no
' parameters. Both Load overloads go through InternalLoad, which creates a data worker, connects
' the collection's data-processing events to it and to the optional handler, fills the collection
' from the returned table, and then disconnects them. The NewInstance overloads build empty or
' pre-filled collections from entities already in memory, without any database access.
Imports GallaTor.Data

Namespace Elevage.Objets.References

    <Serializable()> _
    Public NotInheritable Class ModeExtractionEffectifCollection
        Inherits Lordaren.Elevage.Objets.BaseEdeUpdatableDataEntityCollection(Of ModeExtractionEffectif)

#Region " Structures "

        ''' <summary>
        ''' Private, so instances come only from NewInstance or Load.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                        ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, _
                                           ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes "

#Region " Chargements "

        Public Shared Function NewInstance() As ModeExtractionEffectifCollection
            Return New ModeExtractionEffectifCollection()
        End Function

        ''' <summary>
        ''' Wraps entities already in memory, for example the result of a query over another
        ''' collection, without touching the database.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of ModeExtractionEffectif)) As ModeExtractionEffectifCollection
            Dim coll As ModeExtractionEffectifCollection = NewInstance()
            coll.InitializeCollection(queryResult)
            Return coll
        End Function

        ''' <summary>
        ''' No progress handler is attached; InternalLoad receives Nothing.
        ''' </summary>
        Public Shared Function Load() As ModeExtractionEffectifCollection
            Return InternalLoad(Nothing)
        End Function

        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ModeExtractionEffectifCollection
            Return InternalLoad(handler)
        End Function

        ''' <summary>
        ''' The connect step happens before the read and the disconnect step after the fill, so
        ''' events raised while reading and filling reach the handler.
        ''' </summary>
        Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ModeExtractionEffectifCollection
            Dim coll As ModeExtractionEffectifCollection

            ' création du Worker de Data
            Dim itemDataWorker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
            coll = NewInstance()

            ' connexion des évènements de Data au processus de chargement des Entités liées...
            ConnectDataProcessingEvents(coll, itemDataWorker, handler)

            'appel de la méthode de lecture des données...
            Dim dt As DataTable = itemDataWorker.GetDataTable(handler, CommandType.StoredProcedure, _
                                                              "ref.sp_getcol_EFF_MODEEXTRACTION")
            ' A missing table yields Nothing, while an empty table yields an empty collection.
            ' Callers have to handle both cases.
            If dt Is Nothing Then
                coll = Nothing
            Else
                ' Remplissage de la collection depuis le DataTable
                coll.Fill(True, dt)
            End If

            ' déconnexion des évènements de Data au processus de chargement des Entités liées...
            DisconnectDataProcessingEvents(coll, itemDataWorker, handler)

            Return coll
        End Function

#End Region

#End Region

    End Class


End Namespace
