Option Explicit On
Option Strict On
Option Infer Off

#Region " Imports "
Imports Microsoft.Data.SqlClient
Imports GallaTor.Extensions.Runtime.Serialization
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Belterex
#End Region

Namespace Elevage.Objets.GestionCheptel
    ''' <summary>
    ''' Collection de complements de cheptel
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ComplementCheptelCollection
        Inherits BaseEdeLordarenUpdatableDataEntityCollection(Of ComplementCheptel)

#Region " Interfaces "
#Region " Constructeurs "
        ''' <summary>
        ''' Crée une nouvelle collection de complements du cheptel.
        ''' </summary>
        ''' <remarks>
        ''' Cette usine est utilisée pour initialiser une collection vide de complements du cheptel.
        ''' </remarks>
        Private Sub New()
            ' The constructor is private, so instances come only from NewInstance or the Load
            ' overloads.
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Crée et charge une collection de complements du cheptel depuis des informations de sérialisation.
        ''' </summary>
        ''' <param name="info">Information de sérialisation.</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' State comes entirely from the base collection's deserialisation.
            MyBase.New(info, context)

        End Sub

#End Region

#Region " Sérialisation "
        ''' <summary>
        ''' Renvoie les données nécessaires à la sérialisation du membre.
        ''' </summary>
        ''' <param name="info">Les informations de sérialisation.</param>
        ''' <param name="context">Le contexte de sérialisation.</param>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            ' No field is added beyond what the base collection writes.
            MyBase.GetObjectData(info, context)

        End Sub
#End Region

#End Region

#Region " Interfaces : Chargement "
        ''' <summary>
        ''' Construit une nouvelle instance de cette classe de collection.
        ''' </summary>
        ''' <returns>Une nouvelle instance de cette collection.</returns>
        Public Overloads Shared Function NewInstance() As ComplementCheptelCollection
            ' This returns an empty collection that is not tied to any query.
            Return New ComplementCheptelCollection()

        End Function

        ''' <summary>
        ''' Construit une nouvelle instance de cette classe de collection et
        ''' l'initialise avec les données fournies.
        ''' </summary>
        ''' <param name="queryResult">
        ''' Les éléments devant initialiser cette collection.
        ''' </param>
        ''' <returns>
        ''' Une instance de cette collection, initialisée avec <paramref name="queryResult"/>.
        ''' </returns>
        ''' <exception cref="T:System.ArgumentNullException">
        ''' Si <paramref name="queryResult"/> est à <c>null</c> (<c>Nothing</c> en Visual Basic).
        ''' </exception>
        Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of ComplementCheptel)) As ComplementCheptelCollection
            Dim col As ComplementCheptelCollection = ComplementCheptelCollection.NewInstance()
            ' The collection is filled from the given items, not from the database.
            col.InitializeCollection(queryResult)

            Return col

        End Function

        ''' <summary>
        ''' Charge les complements suivant le numero du cheptel.
        ''' </summary>
        ''' <param name="chept">chept cheptel</param>
        ''' <returns>la collection ou <c>null</c>.  </returns>
        Public Overloads Shared Function Load(ByVal chept As Cheptel) As ComplementCheptelCollection
            ' The public overloads throw on a null argument, while LoadCheptel itself returns
            ' Nothing for a null number.
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")
            Return LoadCheptel(chept.NumeroCheptel, Nothing)

        End Function

        ''' <summary>
        ''' Charge les complements suivant le numero du cheptel.
        ''' </summary>
        ''' <param name="chept">chept cheptel</param>
        ''' <returns>la collection ou <c>null</c>.  </returns>
        Public Overloads Shared Function Load(ByVal chept As Cheptel, _
                                                   ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ComplementCheptelCollection
            If (chept Is Nothing) Then Throw New ArgumentNullException("chept")
            Return LoadCheptel(chept.NumeroCheptel, handler)

        End Function

        ''' <summary>
        ''' Charge tous les complements suivant le numero cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">numero du cheptel</param>
        ''' <returns>la collection ou <c>null</c>.  </returns>
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As ComplementCheptelCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadCheptel(numeroCheptel, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les complements suivant le numero cheptel
        ''' </summary>
        ''' <param name="numeroCheptel">numero du cheptel</param>
        ''' <returns>la collection ou <c>null</c>.  </returns>
        Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                              ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ComplementCheptelCollection
            If (numeroCheptel Is Nothing) Then Throw New ArgumentNullException("numeroCheptel")
            Return LoadCheptel(numeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Charge tous les complements
        ''' </summary>
        ''' <returns>la collection ou <c>null</c>.  </returns>
        Public Overloads Shared Function Load(ByVal bOnlyActif As Boolean) As ComplementCheptelCollection
            ' bOnlyActif goes straight to the procedure as @OnlyActif. The filtering is done
            ' there, not in this class.
            Return LoadAll(bOnlyActif, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les complements
        ''' </summary>
        ''' <returns>la collection ou <c>null</c>.  </returns>
        Public Overloads Shared Function Load(ByVal bOnlyActif As Boolean, _
                                              ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ComplementCheptelCollection
            Return LoadAll(bOnlyActif, handler)

        End Function

        ''' <summary>
        ''' Charge tous les complements suivant le type de complement et une date
        ''' </summary>
        ''' <param name="typCompl">typeCompl</param>
        ''' <param name="dtRech">date de recherche</param>
        ''' <returns>la collection ou <c>null</c>.  </returns>
        Public Overloads Shared Function Load(ByVal typCompl As TypeComplementCheptel, _
                                              ByVal dtRech As Date) As ComplementCheptelCollection
            ' Only the type is checked. The search date is passed as given, Date.MinValue
            ' included, unlike the single-record loaders, which reject it.
            If (typCompl Is Nothing) Then Throw New ArgumentNullException("typCompl")

            Return LoadTypeDate(typCompl, dtRech, Nothing)
        End Function

        ''' <summary>
        ''' Charge tous les complements suivant le type de complement et une date
        ''' </summary>
        ''' <param name="typCompl">typeCompl</param>
        ''' <param name="dtRech">date de recherche</param>
        ''' <returns>la collection ou <c>null</c>.  </returns>
        Public Overloads Shared Function Load(ByVal typCompl As TypeComplementCheptel, _
                                              ByVal dtRech As Date, _
                                              ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ComplementCheptelCollection
            If (typCompl Is Nothing) Then Throw New ArgumentNullException("typCompl")

            Return LoadTypeDate(typCompl, dtRech, handler)

        End Function

        ''' <summary>
        ''' Chargement des complements pour un cheptel.
        ''' </summary>
        ''' <param name="numeroCheptel">le numero du cheptel à charger.</param>
        ''' <remarks>
        '''   Cette méthode est réservée aux membres de cette classe.
        ''' </remarks>
        Private Shared Function LoadCheptel(ByVal numeroCheptel As IdentifiantCheptel, _
                                             ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ComplementCheptelCollection
            ' This returns Nothing rather than throwing. The public overloads have already
            ' rejected a null number.
            If (numeroCheptel Is Nothing) Then Return Nothing


            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As ComplementCheptelCollection = NewInstance()
            ' The handler is attached to the collection and the worker before the query, so it
            ' receives the processing events of both during the load.
            ConnectDataProcessingEvents(col, worker, handler)

            Dim dt As DataTable
            ' The handler is also passed to GetDataTable itself.
            dt = worker.GetDataTable(handler, _
                                     CommandType.StoredProcedure, _
                                    "ede.sp_getcol_CHEP_COMPLEMENTS_Cheptel", _
                                     New SqlParameter("@Cheptel", CType(numeroCheptel, Lordaren.InterServices.Objets.IdentifiantTiers).Numero))
            ' A missing table gives a Nothing result, not an empty collection, so callers must
            ' test for Nothing.
            If (dt Is Nothing) Then
                col = Nothing

            Else
                col.Fill(True, False, dt)

            End If

            ' Every connection made above is undone here before returning, so the handler is not
            ' kept by the worker or the collection.
            DisconnectDataProcessingEvents(col, worker, handler)

            Return col

        End Function


        ''' <summary>
        ''' Chargement de tous les complements
        ''' </summary>
        ''' <remarks>
        '''   Cette méthode est réservée aux membres de cette classe.
        ''' </remarks>
        Private Shared Function LoadAll(ByVal bOnlyActif As Boolean, _
                              ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ComplementCheptelCollection

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As ComplementCheptelCollection = NewInstance()
            ConnectDataProcessingEvents(col, worker, handler)

            Dim dt As DataTable
            ' The query differs from LoadCheptel, but the connect, fill and disconnect steps
            ' around it are the same.
            dt = worker.GetDataTable(handler, _
                                     CommandType.StoredProcedure, _
                                    "ede.sp_getcol_CHEP_COMPLEMENTS", _
                                    New SqlParameter("@OnlyActif", bOnlyActif))
            ' A missing table gives Nothing, as in LoadCheptel.
            If (dt Is Nothing) Then
                col = Nothing

            Else
                col.Fill(True, False, dt)

            End If

            DisconnectDataProcessingEvents(col, worker, handler)

            Return col

        End Function

        ''' <summary>
        ''' Chargement de tous les complements suivant le type de complements et une date
        ''' </summary>
        ''' <remarks>
        '''   Cette méthode est réservée aux membres de cette classe.
        ''' </remarks>
        ''' <param name="typCompl">typeCompl du complements</param>
        ''' <param name="dtRech">date de recherche du complements</param>
        Private Shared Function LoadTypeDate(ByVal typCompl As TypeComplementCheptel, _
                                             ByVal dtRech As Date, _
                                             ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As ComplementCheptelCollection

            Dim worker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As ComplementCheptelCollection = NewInstance()
            ConnectDataProcessingEvents(col, worker, handler)

            Dim dt As DataTable
            ' The type is sent as its body code and type code, with the search date, matching the
            ' key used by ComplementCheptel.Load.
            dt = worker.GetDataTable(handler, _
                                     CommandType.StoredProcedure, _
                                    "ede.sp_getcol_CHEP_COMPLEMENTS_OrgaTypeDt", _
                                     New SqlParameter("@CdOrganisme", typCompl.CodeOrganisme), _
                                     New SqlParameter("@CdTypeComplement", typCompl.IdTypeComplement), _
                                     New SqlParameter("@DtRecherche", dtRech))
            ' A missing table gives Nothing, as in the other loaders.
            If (dt Is Nothing) Then
                col = Nothing

            Else
                col.Fill(True, False, dt)

            End If

            DisconnectDataProcessingEvents(col, worker, handler)

            Return col

        End Function
#End Region


    End Class
End Namespace
