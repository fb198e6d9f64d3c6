Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Objets

    ''' <summary>
    ''' Définition de la collection <see cref="SecteurTva" />
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class SecteurTvaCollection
        Inherits BaseUpdatableDataEntityCollection(Of SecteurTva)

#Region "Constructors"

        ''' <summary>
        ''' Constructor overload.
        ''' </summary>
        Private Sub New()
            ' Private, so instances are only made through NewInstance or the Load methods.
            MyBase.New()
        End Sub

#End Region

#Region "Instance core functionality"

        ''' <summary>
        ''' Retrieve the object update worker instance.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
            Get
                ' Each read asks for a worker through NewInstance.
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

#End Region

#Region " Custom serialisation en Binary "

        ''' <summary>
        ''' Deserialisation constructor used by the binary formatter. It may stay private because
        ''' the formatter reaches it by reflection.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Populates a <see cref="SerializationInfo"></see> with the data needed to serialize the target object.
        ''' </summary>
        ''' <param name="info">The <see cref="SerializationInfo"></see> to populate with data.</param>
        ''' <param name="context">The destination (see <see cref="StreamingContext"></see>) for this serialization.</param>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' This class adds no state of its own, so the base class writes everything.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "Constructeurs partagés/statiques"

        ''' <summary>
        ''' Retrieve a new instance of the object.
        ''' </summary>
        Public Shared Function NewInstance() As SecteurTvaCollection
            Return New SecteurTvaCollection
        End Function

        ''' <summary>
        ''' Wraps the result of a query over SecteurTva items into a new collection of the same
        ''' type.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of SecteurTva)) As SecteurTvaCollection
            Dim newSecteurTvaCollection As SecteurTvaCollection = SecteurTvaCollection.NewInstance
            newSecteurTvaCollection.InitializeCollection(queryResult)
            Return newSecteurTvaCollection
        End Function

#End Region

#Region "  Data access  "

        ''' <summary>
        ''' Chargement des données
        ''' </summary>
        Public Shared Function Load() As SecteurTvaCollection
            ' Passes Nothing as handler; use the handler overloads to follow the load.
            Return SecteurTvaCollection.LoadAll(Nothing)
        End Function

        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurTvaCollection
            Return SecteurTvaCollection.LoadAll(handler)
        End Function

        Public Shared Function Load(ByVal dtActif As Date) As SecteurTvaCollection
            Return SecteurTvaCollection.LoadActif(dtActif, Nothing)
        End Function

        Public Shared Function Load(ByVal dtActif As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurTvaCollection
            Return SecteurTvaCollection.LoadActif(dtActif, handler)
        End Function

        Public Shared Function Load(ByVal dtActif As Date, ByVal compta As Comptabilite) As SecteurTvaCollection
            Return SecteurTvaCollection.LoadActifCompta(dtActif, compta, Nothing)
        End Function

        Public Shared Function Load(ByVal dtActif As Date, ByVal compta As Comptabilite, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurTvaCollection
            Return SecteurTvaCollection.LoadActifCompta(dtActif, compta, handler)
        End Function
#End Region

#Region "  Méthodes privées  "

        ''' <summary>
        ''' Chargement de la collection complète
        ''' </summary>
        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurTvaCollection
            Dim dbWrk As InterServicesDataWorker = Nothing
            Dim sectTvaColl As SecteurTvaCollection = Nothing
            Dim dataTbl As DataTable = Nothing

            dbWrk = InterServicesDataWorker.NewInstance
            sectTvaColl = SecteurTvaCollection.NewInstance
            SecteurTvaCollection.ConnectDataProcessingEvents(sectTvaColl, dbWrk, handler)
            ' The worker events are connected before this query and disconnected after it, so the
            ' handler follows only this load.
            dataTbl = dbWrk.GetDataTable(handler, CommandType.StoredProcedure _
                                         , "dbo.sp_getcol_FAC_SECTEUR_TVA_All")
            ' Nothing comes back only when the worker returns no table. Callers of every Load
            ' overload must check for Nothing before use.
            If dataTbl Is Nothing Then
                sectTvaColl = Nothing
            Else
                sectTvaColl.Fill(True, False, dataTbl)
            End If
            SecteurTvaCollection.DisconnectDataProcessingEvents(sectTvaColl, dbWrk, handler)

            Return sectTvaColl
        End Function

        ''' <summary>
        ''' Chargement des informations du secteur à une date d'effet donnée.
        ''' </summary>
        ''' <param name="dtActif">Date permettant de déterminer la validité ou pas de l'information</param>
        ''' <returns>Collection de <see cref="SecteurTva" /></returns>
        Private Shared Function LoadActif(ByVal dtActif As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurTvaCollection
            Dim dbWrk As InterServicesDataWorker = Nothing
            Dim sectTvaColl As SecteurTvaCollection = Nothing
            Dim dataTbl As DataTable = Nothing
            Dim arrSqlParams As SqlParameter() = Nothing

            dbWrk = InterServicesDataWorker.NewInstance
            sectTvaColl = SecteurTvaCollection.NewInstance
            SecteurTvaCollection.ConnectDataProcessingEvents(sectTvaColl, dbWrk, handler)
            ' The date travels as @Dt, with its SQL type taken from the Date value. The procedure
            ' decides which sectors are active on that date.
            arrSqlParams = New SqlParameter() _
                                   {New SqlParameter("@Dt", dtActif)}
            dataTbl = dbWrk.GetDataTable(handler, CommandType.StoredProcedure _
                                         , "dbo.sp_getcol_FAC_SECTEUR_TVA_Actif" _
                                         , arrSqlParams)
            If dataTbl Is Nothing Then
                sectTvaColl = Nothing
            Else
                sectTvaColl.Fill(True, False, dataTbl)
            End If
            SecteurTvaCollection.DisconnectDataProcessingEvents(sectTvaColl, dbWrk, handler)

            Return sectTvaColl
        End Function

        ''' <summary>
        ''' Chargement des informations du secteur à une date d'effet donnée et pour la comptabilité telle que reçue.
        ''' </summary>
        ''' <param name="dtActif">Date permettant de déterminer la validité ou pas de l'information</param>
        ''' <param name="compta">L'objet <see cref="Comptabilite" /> concerné.</param>
        ''' <returns>Collection de <see cref="SecteurTva" /></returns>
        ''' <exception cref="ArgumentNullException"></exception>
        Private Shared Function LoadActifCompta(ByVal dtActif As Date _
                                                , ByVal compta As Comptabilite _
                                                , ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurTvaCollection
            ' Checked here because compta is read on the next line.
            If (compta Is Nothing) Then Throw New ArgumentNullException("compta")
            ' Only the ledger identifier goes to the database, and this call resolves to the
            ' String overload below.
            Return SecteurTvaCollection.LoadActifCompta(dtActif, compta.IdComptabilite, handler)
        End Function

        ''' <summary>
        ''' Chargement des informations du secteur à une date d'effet donnée et pour la comptabilité telle que reçue.
        ''' </summary>
        ''' <param name="dtActif">Date permettant de déterminer la validité ou pas de l'information</param>
        ''' <param name="cdCompta">Identifiant Lordaren de la compta.</param>
        ''' <returns>Collection de <see cref="SecteurTva" /></returns>
        Private Shared Function LoadActifCompta(ByVal dtActif As Date _
                                                , ByVal cdCompta As String _
                                                , ByVal handler As EventHandler(Of DataProcessingEventArgs)) As SecteurTvaCollection
            Dim dbWrk As InterServicesDataWorker = Nothing
            Dim sectTvaColl As SecteurTvaCollection = Nothing
            Dim dataTbl As DataTable = Nothing
            Dim arrSqlParams As SqlParameter() = Nothing

            ' This is the same sequence as LoadAll and LoadActif, so a change to the load steps
            ' belongs in all three methods.
            dbWrk = InterServicesDataWorker.NewInstance
            sectTvaColl = SecteurTvaCollection.NewInstance
            SecteurTvaCollection.ConnectDataProcessingEvents(sectTvaColl, dbWrk, handler)
            arrSqlParams = New SqlParameter() _
                                   {New SqlParameter("@Dt", dtActif) _
                                    , New SqlParameter("@CdComptabilite", cdCompta)}
            dataTbl = dbWrk.GetDataTable(handler, CommandType.StoredProcedure _
                                         , "dbo.sp_getcol_FAC_SECTEUR_TVA_ActifComptabilite" _
                                         , arrSqlParams)
            If dataTbl Is Nothing Then
                sectTvaColl = Nothing
            Else
                sectTvaColl.Fill(True, False, dataTbl)
            End If
            SecteurTvaCollection.DisconnectDataProcessingEvents(sectTvaColl, dbWrk, handler)

            Return sectTvaColl
        End Function

#End Region

    End Class

End Namespace
