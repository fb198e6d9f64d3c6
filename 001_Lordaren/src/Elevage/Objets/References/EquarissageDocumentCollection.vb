' Builds typed collections of EquarissageDocument from stored procedures: all documents, those of
' one establishment, or those of one establishment active on a given date. The public Load
' overloads only forward to three private InternalLoad functions, passing Nothing when no progress
' handler is supplied. Each InternalLoad follows the same sequence: create a data worker and an
' empty collection, connect the data-processing events between them and the handler, fetch a
' DataTable, fill the collection from it, disconnect the events and return. The constructors are
' private, so code outside the class gets instances only through NewInstance or Load.
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Data
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.References
    ''' <summary>
    ''' Liste d'objets métier EquarissageDocument généré par CodeSmith 5.0.1 ORM Edition.
    ''' </summary>
    ''' <remarks>Créé le 11/02/2021</remarks>
    <Serializable> _
    Public NotInheritable Class EquarissageDocumentCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of EquarissageDocument)

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur pour la désérialization.
        ''' </summary>
        ''' <param name="info">Données de sérialization contenant l'état de la collection (objets et informations de Tracking)</param>
        ''' <param name="context">Contexte de la sérialization</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                        ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Adds no state of its own; the whole collection state is restored by the base.
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Sérialise la collection dans le SerializationInfo passé en paramètre.
        ''' </summary>
        ''' <param name="info">Données de la sérialization qui seront complétées par les informations de l'objet.</param>
        ''' <param name="context">Contexte de sérialization.</param>
        ''' <remarks></remarks>
        <Security.SecurityCritical> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                       ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Adds nothing to info beyond what the base writes.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Constructeur statique
        ''' </summary>
        ''' <returns>Nouvel objet EquarissageDocumentCollection.</returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function NewInstance() As EquarissageDocumentCollection
            Return New EquarissageDocumentCollection()
        End Function

        Public Overloads Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of EquarissageDocument)) As EquarissageDocumentCollection
            ' Starts from an empty collection and lets the base's InitializeCollection take the
            ' items from the query result.
            Dim returnedValue As EquarissageDocumentCollection = NewInstance()

            returnedValue.InitializeCollection(queryResult)

            Return returnedValue
        End Function

        ' ****************************************************************************************
        '
        '                       CHARGEMENT DE LA COLLECTION
        '
        ' ****************************************************************************************
        Public Overloads Shared Function Load() As EquarissageDocumentCollection
            ' Nothing is passed as the handler, which InternalLoad accepts.
            Return EquarissageDocumentCollection.InternalLoad(Nothing)
        End Function

        Public Overloads Shared Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageDocumentCollection
            Return EquarissageDocumentCollection.InternalLoad(handler)
        End Function

        Public Overloads Shared Function Load(ByVal etab As EquarissageEtablissement) As EquarissageDocumentCollection
            ' Same as the handler overload with Nothing; etab must not be Nothing, or InternalLoad
            ' throws ArgumentNullException.
            Return EquarissageDocumentCollection.InternalLoad(etab, Nothing)
        End Function

        Public Overloads Shared Function Load(ByVal etab As EquarissageEtablissement, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageDocumentCollection
            Return EquarissageDocumentCollection.InternalLoad(etab, handler)
        End Function

        Public Overloads Shared Function Load(ByVal etab As EquarissageEtablissement, ByVal dtActif As Date) As EquarissageDocumentCollection
            ' dtActif must be a real date: Date.MinValue, which is also what Nothing becomes for a
            ' Date in Visual Basic, makes InternalLoad throw.
            Return EquarissageDocumentCollection.InternalLoad(etab, dtActif, Nothing)
        End Function

        Public Overloads Shared Function Load(ByVal etab As EquarissageEtablissement, ByVal dtActif As Date, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EquarissageDocumentCollection
            Return EquarissageDocumentCollection.InternalLoad(etab, dtActif, handler)
        End Function

        ''' <summary>
        '''     Chargement de TOUTES les lignes de la table associées à l'entité "EquarissageDocument".
        '''</summary>
        '''<param name="handler">Handler d'évènement du processus de chargement (null accepté).</param>
        '''<remarks></remarks>
        Private Shared Function InternalLoad( _
                                            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs) _
                                            ) As EquarissageDocumentCollection
            Dim dwh As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim cols As EquarissageDocumentCollection = EquarissageDocumentCollection.NewInstance()

            ' The events are connected before the query so the handler is attached while
            ' GetDataTable runs; the same handler is also passed to GetDataTable directly.
            BaseDataEntityCollection(Of EquarissageDocument).ConnectDataProcessingEvents(cols, dwh, handler)

            ' Loads every document row with no filter.
            Dim dt As DataTable = dwh.GetDataTable(handler, CommandType.StoredProcedure, "ref.sp_getcol_EQUA_DOCUMENT_All")

            ' A Nothing table makes the method return Nothing rather than an empty collection, so
            ' callers must test the result for Nothing.
            If dt Is Nothing Then
                cols = Nothing
            Else
                cols.Fill(True, dt)
            End If

            ' Disconnecting mirrors the connect call with the same three arguments.
            BaseDataEntityCollection(Of EquarissageDocument).DisconnectDataProcessingEvents(cols, dwh, handler)

            Return cols
        End Function

        ''' <summary>
        '''     Chargement des documents d'une établissement d'équarissage.
        '''</summary>
        '''<param name="etab">Etablissement d'équarissage dont on va récupérer les documents.</param>
        '''<remarks></remarks>
        Private Shared Function InternalLoad( _
                                            ByVal etab As EquarissageEtablissement, _
                                            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs) _
                                            ) As EquarissageDocumentCollection
            ' Checked before any worker is created, so a missing establishment fails without
            ' reaching the database.
            If (etab Is Nothing) Then Throw New ArgumentNullException("etab")

            Dim dwh As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim cols As EquarissageDocumentCollection = EquarissageDocumentCollection.NewInstance()

            BaseDataEntityCollection(Of EquarissageDocument).ConnectDataProcessingEvents(cols, dwh, handler)

            ' Only etab.IdEtablissementEquarissage is used, sent as @CdEtabEquarissage; no other
            ' field of the establishment takes part in the query.
            Dim dt As DataTable = dwh.GetDataTable(handler, CommandType.StoredProcedure, _
                                                   "ref.sp_getcol_EQUA_DOCUMENT_Etab", _
                                                   New SqlParameter("@CdEtabEquarissage", etab.IdEtablissementEquarissage))

            ' Same rule as the unfiltered load: no table means Nothing is returned.
            If dt Is Nothing Then
                cols = Nothing
            Else
                cols.Fill(True, dt)
            End If

            ' Disconnects with the same arguments used when connecting.
            BaseDataEntityCollection(Of EquarissageDocument).DisconnectDataProcessingEvents(cols, dwh, handler)

            Return cols
        End Function

        ''' <summary>
        '''     Chargement des documents d'une établissement d'équarissage actif à une date donnée.
        '''</summary>
        '''<param name="etab">Etablissement d'équarissage dont on va récupérer les documents actifs.</param>
        '''<param name="dtActif">Date pour laquelle déterminer les documents actifs.</param>
        '''<remarks></remarks>
        Private Shared Function InternalLoad( _
                                            ByVal etab As EquarissageEtablissement, _
                                            ByVal dtActif As Date, _
                                            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs) _
                                            ) As EquarissageDocumentCollection
            ' A Date cannot be Nothing, so an unset date arrives as Date.MinValue and is rejected
            ' with ArgumentNullException. This test comes before the establishment test, so when
            ' both are missing the date error is the one thrown.
            If (dtActif = Date.MinValue) Then Throw New ArgumentNullException("dtActif")
            If (etab Is Nothing) Then Throw New ArgumentNullException("etab")

            Dim dwh As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim cols As EquarissageDocumentCollection = EquarissageDocumentCollection.NewInstance()

            BaseDataEntityCollection(Of EquarissageDocument).ConnectDataProcessingEvents(cols, dwh, handler)

            ' Both the establishment code and the reference date are sent;
            ' ref.sp_getcol_EQUA_DOCUMENT_EtabDtActif decides which documents count as active on
            ' dtActif.
            Dim dt As DataTable = dwh.GetDataTable(handler, CommandType.StoredProcedure, _
                                                   "ref.sp_getcol_EQUA_DOCUMENT_EtabDtActif", _
                                                    New SqlParameter("@CdEtabEquarissage", etab.IdEtablissementEquarissage), _
                                                    New SqlParameter("@DtActif", dtActif))

            ' As in the other loads, a Nothing table gives a Nothing result, not an empty
            ' collection.
            If dt Is Nothing Then
                cols = Nothing
            Else
                cols.Fill(True, dt)
            End If

            ' The events are disconnected with the same arguments used when connecting.
            BaseDataEntityCollection(Of EquarissageDocument).DisconnectDataProcessingEvents(cols, dwh, handler)

            Return cols
        End Function
    End Class
End Namespace
