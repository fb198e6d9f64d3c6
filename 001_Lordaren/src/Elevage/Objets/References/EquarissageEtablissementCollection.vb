Imports GallaTor.Data
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.References
''' <summary>
''' Rendering establishments, read through stored procedures. The constructors are private, so
''' instances come only from NewInstance or Load.
''' </summary>
<Serializable()> _
Public NotInheritable Class EquarissageEtablissementCollection
    Inherits Lordaren.Elevage.Objets.BaseEdeUpdatableDataEntityCollection(Of EquarissageEtablissement)

#Region " Structures "

    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Méthodes "

#Region " Chargements "

    Public Shared Function NewInstance() As EquarissageEtablissementCollection
        Return New EquarissageEtablissementCollection()
    End Function

    Public Shared Function NewInstance(ByVal queryResult As Generic.IEnumerable(Of EquarissageEtablissement)) As EquarissageEtablissementCollection
        Dim coll As EquarissageEtablissementCollection = NewInstance()
        coll.InitializeCollection(queryResult)
        Return coll
    End Function

    Public Shared Function Load() As EquarissageEtablissementCollection
        Return InternalLoad(Nothing)
    End Function

    Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EquarissageEtablissementCollection
        Return InternalLoad(handler)
    End Function

    Public Shared Function Load(ByVal dtActif As Date) As EquarissageEtablissementCollection
        Return InternalLoad(dtActif, Nothing)
    End Function

    Public Shared Function Load(ByVal dtActif As Date, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EquarissageEtablissementCollection
        Return InternalLoad(dtActif, handler)
    End Function

    Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EquarissageEtablissementCollection
        Dim coll As EquarissageEtablissementCollection

        ' création du Worker de Data
        Dim itemDataWorker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
        ' The collection is created before the events are connected, because the data events are
        ' wired onto this instance.
        coll = NewInstance()

        ' connexion des évènements de Data au processus de chargement des Entités liées...
        ConnectDataProcessingEvents(coll, itemDataWorker, handler)

        'appel de la méthode de lecture des données...
        Dim dt As DataTable = itemDataWorker.GetDataTable(handler, CommandType.StoredProcedure, _
                                                          "ref.sp_getcol_EQUA_ETABLISSEMENT_All")
        ' No table from the worker gives Nothing, not an empty collection, so callers of every
        ' Load overload must test for Nothing.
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

    Private Shared Function InternalLoad(ByVal dtActif As Date, _
                                        ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EquarissageEtablissementCollection
        ' Date is a value type, so this compares against the default Date (01/01/0001 00:00:00).
        ' That value is rejected instead of being passed as @DtActif.
        If dtActif = Nothing Then Throw New ArgumentNullException("dtActif")

        Dim coll As EquarissageEtablissementCollection

        ' création du Worker de Data
        Dim itemDataWorker As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
        coll = NewInstance()

        ' connexion des évènements de Data au processus de chargement des Entités liées...
        ConnectDataProcessingEvents(coll, itemDataWorker, handler)

        'appel de la méthode de lecture des données...
        Dim dt As DataTable = itemDataWorker.GetDataTable(handler, CommandType.StoredProcedure, _
                                                          "ref.sp_getcol_EQUA_ETABLISSEMENT_DtActif", _
                                                          New SqlParameter("@DtActif", dtActif))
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
