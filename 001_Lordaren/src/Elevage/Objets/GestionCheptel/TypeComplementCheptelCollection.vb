Option Explicit On
Option Infer Off

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Data
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security

Namespace Elevage.Objets.GestionCheptel

    '''<summary>
    ''' Représente une collection de types de compléments du cheptel.
    '''</summary>
    <Serializable()> _
    Public NotInheritable Class TypeComplementCheptelCollection
        Inherits BaseEdeLordarenUpdatableDataEntityCollection(Of TypeComplementCheptel)

#Region " Private Constructor "

        ''' <summary>
        ''' Private, so collections are only created through NewInstance or the Load methods.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

#End Region

#Region " IDeserializationCallback & ISerializable Implementations "

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region " Shared "

        '''<summary>
        ''' Instancie et retourne une collection de types de compléments du cheptel.
        '''</summary>
        '''<returns>Collection de types de compléments.</returns>
        Public Shared Function NewInstance() As TypeComplementCheptelCollection

            Return New TypeComplementCheptelCollection()

        End Function

        '''<summary>
        ''' Instancie et retourne une collection de types de compléments du cheptel.
        '''</summary>
        ''' <param name="queryResult">Le résultat de la requête de chargement des données.</param>
        '''<returns>Collection de types de compléments.</returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of TypeComplementCheptel)) As TypeComplementCheptelCollection

            Dim b As TypeComplementCheptelCollection = TypeComplementCheptelCollection.NewInstance()
            b.InitializeCollection(queryResult)
            Return b

        End Function

        '''<summary>
        ''' Charge tous les types de compléments.
        '''</summary>
        '''<returns>Instance ainsi chargée contenant tous les types de compléments cheptel.</returns>
        Public Shared Function Load() As TypeComplementCheptelCollection

            ' Loads the types of every organisation, with no filter.
            Return LoadAll(Nothing)

        End Function

        '''<summary>
        ''' Charge tous les types de compléments.
        '''</summary>
        ''' <param name="handler">Le gestionnaire d'événements pouvant intervenir pendant le traitement des données.</param>
        '''<returns>Instance ainsi chargée contenant tous les types de compléments cheptel.</returns>
        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeComplementCheptelCollection

            Return LoadAll(handler)

        End Function

        '''<summary>
        ''' Charge tous les types de compléments par organisme.
        '''</summary>
        ''' <param name="orga">L'organisme d'appartenance des types de compléments.</param>
        '''<returns>Instance ainsi chargée contenant tous les types de compléments cheptel.</returns>
        Public Shared Function LoadOrganisme(ByVal orga As Organisme) As TypeComplementCheptelCollection

            Return Load_Organisme(orga, Nothing)

        End Function

        '''<summary>
        ''' Charge tous les types de compléments par organisme.
        '''</summary>
        ''' <param name="orga">L'organisme d'appartenance des types de compléments.</param>
        ''' <param name="handler">Le gestionnaire d'événements pouvant intervenir pendant le traitement des données.</param>
        '''<returns>Instance ainsi chargée contenant tous les types de compléments cheptel.</returns>
        Public Shared Function LoadOrganisme(ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeComplementCheptelCollection

            Return Load_Organisme(orga, handler)

        End Function

#End Region

#Region " Private "

        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeComplementCheptelCollection

            ' Récupération du worker
            Dim edeWk As EdeDataWorker = EdeDataWorker.NewInstance()

            ' Récupération de la collection
            Dim c As TypeComplementCheptelCollection = TypeComplementCheptelCollection.NewInstance()
            ' The handler is attached before the query so it receives processing events during
            ' loading, and it is detached afterwards.
            ConnectDataProcessingEvents(c, edeWk, handler)

            Dim dt As DataTable = edeWk.GetDataTable(handler, _
                                    CommandType.StoredProcedure, _
                                    "ref.sp_getcol_CHEP_TYPE_COMPLEMENT_All")

            ' A missing table yields Nothing, not an empty collection; callers must test for
            ' Nothing.
            If dt Is Nothing Then

                c = Nothing

            Else

                c.Fill(True, False, dt)

            End If

            DisconnectDataProcessingEvents(c, edeWk, handler)

            Return c

        End Function

        Private Shared Function Load_Organisme(ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeComplementCheptelCollection

            ' Fails before any worker is created or any query is run.
            If orga Is Nothing Then Throw New ArgumentNullException("orga")

            ' Récupération du worker
            Dim edeWk As EdeDataWorker = EdeDataWorker.NewInstance()

            ' Récupération de la collection
            Dim c As TypeComplementCheptelCollection = TypeComplementCheptelCollection.NewInstance()
            ConnectDataProcessingEvents(c, edeWk, handler)

            Dim dt As DataTable = edeWk.GetDataTable(handler, _
                                    CommandType.StoredProcedure, _
                                    "ref.sp_getcol_CHEP_TYPE_COMPLEMENT_Organisme", _
                                    New SqlParameter("@CdOrganisme", orga.IdOrganisme))

            If dt Is Nothing Then

                c = Nothing

            Else

                c.Fill(True, False, dt)

            End If

            DisconnectDataProcessingEvents(c, edeWk, handler)

            Return c

        End Function

#End Region

    End Class

End Namespace
