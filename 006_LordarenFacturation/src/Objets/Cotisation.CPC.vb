' Loads cotisations from the database into a bindable, serializable collection, and saves changes
' back through the base type. Each public Load overload forwards to one private loader. That
' loader checks its arguments, creates an InterServicesDataWorker and connects the optional
' progress handler to both the collection and the worker. It then runs one stored procedure, fills
' the collection from the returned DataTable and disconnects the handler. Tri-state filters become
' a pair of Test and Est (or Avec) bits before they are sent. A private flag, set only inside the
' four-argument Fill, makes each element load its related objects while it is checked, and the
' fast serializer carries that flag.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.UIWorkers


Namespace Objets

    ''' <summary>
    ''' Sealed, and both constructors are private, so instances come only from the shared factory
    ''' and loader members or from deserialization. Every loader returns Nothing, not an empty
    ''' collection, when the worker hands back no DataTable, and some return Nothing before any
    ''' query when an identifier is zero or negative.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class CotisationCollection : Inherits BaseUpdatableDataEntityCollection(Of Cotisation)

#Region "   Déclarations statiques"

        ''' <summary>
        ''' Gives an empty collection with no database access; the loaders below call this or New
        ''' directly before filling.
        ''' </summary>
        Public Shared Function NewInstance() As CotisationCollection
            Return New CotisationCollection
        End Function

        ''' <summary>
        ''' Builds the collection from an in-memory sequence through the base InitializeCollection,
        ''' so no worker, procedure or handler is involved.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of Cotisation)) As CotisationCollection
            Dim col = CotisationCollection.NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        'Chargement pour un tiers
        Public Shared Function Load(ti As Lordaren.InterServices.Objets.Tiers, bForceLoadRelatedElements As Boolean) As CotisationCollection
            ' Checked here because the Tiers is dereferenced for its NumeroTiers before LoadTiers
            ' can run its own check on the identifier.
            If ti Is Nothing Then Throw New ArgumentNullException("ti")
            'que Tiers avec une cotisation
            Return LoadTiers(ti.NumeroTiers, bForceLoadRelatedElements, Nothing)
        End Function
        ''' <summary>
        ''' Same as the overload above, but the handler receives progress events from both the
        ''' worker and the collection during the load.
        ''' </summary>
        Public Shared Function Load(ti As Lordaren.InterServices.Objets.Tiers, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            If ti Is Nothing Then Throw New ArgumentNullException("ti")
            'que Tiers avec une cotisation
            Return LoadTiers(ti.NumeroTiers, bForceLoadRelatedElements, handler)
        End Function
        ''' <summary>
        ''' Overloads taking the identifier directly rely on LoadTiers to reject a Nothing
        ''' identifier.
        ''' </summary>
        Public Shared Function Load(numeroTiers As Lordaren.InterServices.Objets.IdentifiantTiers, bForceLoadRelatedElements As Boolean) As CotisationCollection
            'que Tiers avec une cotisation
            Return LoadTiers(numeroTiers, bForceLoadRelatedElements, Nothing)
        End Function
        ''' <summary>
        ''' Passes the handler through unchanged; Nothing is accepted for it, as the handler-less
        ''' overloads show.
        ''' </summary>
        Public Shared Function Load(numeroTiers As Lordaren.InterServices.Objets.IdentifiantTiers, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            'que Tiers avec une cotisation
            Return LoadTiers(numeroTiers, bForceLoadRelatedElements, handler)
        End Function

        'Chargement pour un bordereau 
        Public Shared Function Load(bord As Bordereau) As CotisationCollection
            ' Bordereau loads take no bForceLoadRelatedElements argument, and LoadBord uses the
            ' three-argument Fill, so this path never preloads related elements.
            Return LoadBord(bord, Nothing)
        End Function
        ''' <summary>
        ''' A Nothing bordereau throws in LoadBord, and one with IdBordereau of zero or less returns
        ''' Nothing without a query.
        ''' </summary>
        Public Shared Function Load(bord As Bordereau, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            Return LoadBord(bord, handler)
        End Function

        ' chargement de Stats généraux
        Public Shared Function Load(orga As Lordaren.InterServices.Objets.Organisme, an As Annee, bForceLoadRelatedElements As Boolean) As CotisationCollection
            ' Both the organisme and the year are mandatory; LoadOrgaAnnee throws
            ' ArgumentNullException for either one.
            Return LoadOrgaAnnee(orga, an, bForceLoadRelatedElements, Nothing)
        End Function
        ''' <summary>
        ''' The handler form of the organisme and year load; it behaves identically apart from the
        ''' progress events.
        ''' </summary>
        Public Shared Function Load(orga As Lordaren.InterServices.Objets.Organisme, an As Annee, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            Return LoadOrgaAnnee(orga, an, bForceLoadRelatedElements, handler)
        End Function

        'Chargement pour un type de cotisation
        Public Shared Function Load(typCotis As TypeCotisation, bForceLoadRelatedElements As Boolean) As CotisationCollection
            ' LoadTypeCot returns Nothing without querying when IdTypeCotisation is zero or
            ' negative.
            Return LoadTypeCot(typCotis, bForceLoadRelatedElements, Nothing)
        End Function
        ''' <summary>
        ''' The handler form of the type load, with the same guards in LoadTypeCot.
        ''' </summary>
        Public Shared Function Load(typCotis As TypeCotisation, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            Return LoadTypeCot(typCotis, bForceLoadRelatedElements, handler)
        End Function

        'Chargement pour un bordereau 
        Public Shared Function Load(bord As BordereauTransDetteAtm, bForceLoadRelatedElements As Boolean) As CotisationCollection
            ' Loads by the IdBordereauTransDetteAtm of the transfer bordereau; zero or negative
            ' returns Nothing without a query.
            Return LoadTransDetteAtm(bord, bForceLoadRelatedElements, Nothing)
        End Function
        ''' <summary>
        ''' The handler form of the transfer bordereau load; bForceLoadRelatedElements is honoured
        ''' on this path, unlike the Bordereau overloads.
        ''' </summary>
        Public Shared Function Load(bord As BordereauTransDetteAtm, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            Return LoadTransDetteAtm(bord, bForceLoadRelatedElements, handler)
        End Function

        'Chargement pour la liste des cotisations en fonction 
        'des parametres
        Public Shared Function Load(an As Annee,
                                           typCotis As TypeCotisation,
                                           dept As GallaTor.Objets.References.Departement,
                                           annule As TriState,
                                           miseFact As TriState,
                                           demandeFact As TriState,
                                           paye As TriState,
                                           bAdhHcp As Boolean,
                                           bAdhCpl As Boolean,
                                           bAdhCpv As Boolean,
                                           bAdhCplv As Boolean
                                           ) As CotisationCollection
            ' Each TriState is reduced in LoadMultiSelect. TriState.UseDefault (-2) disables that
            ' filter, and TriState.False (0) asks for rows where the state is false. Any other
            ' value, such as TriState.True (-1), asks for rows where it is true. The four adherent
            ' Booleans reach the procedure unchanged.
            Return LoadMultiSelect(an, typCotis, dept, annule, miseFact, demandeFact, paye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, Nothing)
        End Function
        Public Shared Function Load(an As Annee,
                             typCotis As TypeCotisation,
                             dept As GallaTor.Objets.References.Departement,
                             annule As TriState,
                             miseFact As TriState,
                             demandeFact As TriState,
                             paye As TriState,
                             bAdhHcp As Boolean,
                             bAdhCpl As Boolean,
                             bAdhCpv As Boolean,
                             bAdhCplv As Boolean,
                             handler As EventHandler(Of DataProcessingEventArgs)
                             ) As CotisationCollection
            ' This overload needs a TypeCotisation; LoadMultiSelect throws ArgumentNullException
            ' when typCotis is Nothing.
            Return LoadMultiSelect(an, typCotis, dept, annule, miseFact, demandeFact, paye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, handler)
        End Function
        Public Shared Function Load(an As Annee,
                             dept As GallaTor.Objets.References.Departement,
                             annule As TriState,
                             miseFact As TriState,
                             demandeFact As TriState,
                             paye As TriState,
                             bAdhHcp As Boolean,
                             bAdhCpl As Boolean,
                             bAdhCpv As Boolean,
                             bAdhCplv As Boolean
                             ) As CotisationCollection
            ' Uses the same TriState reduction as the typed overloads; only the year is checked
            ' for Nothing on this path.
            Return LoadMultiSelect(an, dept, annule, miseFact, demandeFact, paye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, Nothing)
        End Function
        ''' <summary>
        ''' The handler form of the untyped multi-select load.
        ''' </summary>
        Public Shared Function Load(an As Annee,
                     dept As GallaTor.Objets.References.Departement,
                     annule As TriState,
                     miseFact As TriState,
                     demandeFact As TriState,
                     paye As TriState,
                     bAdhHcp As Boolean,
                     bAdhCpl As Boolean,
                     bAdhCpv As Boolean,
                     bAdhCplv As Boolean,
                     handler As EventHandler(Of DataProcessingEventArgs)
                     ) As CotisationCollection
            ' The handler is connected to both the worker and the new collection before the query
            ' and disconnected after the fill.
            Return LoadMultiSelect(an, dept, annule, miseFact, demandeFact, paye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, handler)
        End Function

        'Chargement pour l'édition de masse
        Public Shared Function LoadForEdition(maxRecords As Integer, codeModele As Integer, typCot As TypeCotisation, dept As GallaTor.Objets.References.Departement, mode As Lordaren.Facturation.UIWorkers.ModeRechercheMasse) As CotisationCollection
            ' Without explicit adherent flags, all four are sent as True to the edition procedure.
            Return LoadForEdition_Query(maxRecords, codeModele, typCot, dept, mode, True, True, True, True, Nothing)
        End Function
        ''' <summary>
        ''' The handler form of the default-flag edition load; the four adherent flags are still all
        ''' True.
        ''' </summary>
        Public Shared Function LoadForEdition(maxRecords As Integer, codeModele As Integer, typCot As TypeCotisation, dept As GallaTor.Objets.References.Departement, mode As Lordaren.Facturation.UIWorkers.ModeRechercheMasse, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            Return LoadForEdition_Query(maxRecords, codeModele, typCot, dept, mode, True, True, True, True, handler)
        End Function
        ''' <summary>
        ''' These overloads take the adherent flags in the order Cpl, Cpv, Hcp, Cplv, while the Load
        ''' overloads start with Hcp. Positional callers must follow each signature, or a different
        ''' adherent filter is sent.
        ''' </summary>
        Public Shared Function LoadForEdition(maxRecords As Integer, codeModele As Integer, typCot As TypeCotisation, dept As GallaTor.Objets.References.Departement, mode As Lordaren.Facturation.UIWorkers.ModeRechercheMasse, bAdhCpl As Boolean, bAdhCpv As Boolean, bAdhHcp As Boolean, bAdhCplv As Boolean) As CotisationCollection
            Return LoadForEdition_Query(maxRecords, codeModele, typCot, dept, mode, bAdhCpl, bAdhCpv, bAdhHcp, bAdhCplv, Nothing)
        End Function
        ''' <summary>
        ''' The handler form with explicit adherent flags, forwarded in the same order they are
        ''' declared.
        ''' </summary>
        Public Shared Function LoadForEdition(maxRecords As Integer, codeModele As Integer, typCot As TypeCotisation, dept As GallaTor.Objets.References.Departement, mode As Lordaren.Facturation.UIWorkers.ModeRechercheMasse, bAdhCpl As Boolean, bAdhCpv As Boolean, bAdhHcp As Boolean, bAdhCplv As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            Return LoadForEdition_Query(maxRecords, codeModele, typCot, dept, mode, bAdhCpl, bAdhCpv, bAdhHcp, bAdhCplv, handler)
        End Function

        'Chargement pour le transfert de dette cvo
        Public Shared Function LoadForTransfertDetteCvo(typCotis As TypeCotisation, hasTitre As TriState, bForceLoadRelatedElements As Boolean) As CotisationCollection
            ' hasTitre follows the same rule as the other TriState filters: -2 ignores the title,
            ' 0 asks for none, and any other value asks for one.
            Return InternalLoadForTransfertDetteCvo(typCotis, hasTitre, bForceLoadRelatedElements, Nothing)
        End Function
        Public Shared Function LoadForTransfertDetteCvo(typCotis As TypeCotisation, hasTitre As TriState, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            ' The handler form of the CVO debt transfer load; the type must have a positive
            ' IdTypeCotisation or the result is Nothing.
            Return InternalLoadForTransfertDetteCvo(typCotis, hasTitre, bForceLoadRelatedElements, handler)
        End Function

        'chargement pour  verif cotisations avec editions issues des mvts bovin
        Public Shared Function LoadForVerif(typCotis As TypeCotisation, ckFactAnnule As TriState, ckFactMvt As TriState,
                                            ckMvtPapier As TriState, ckMvtElec As TriState) As CotisationCollection
            ' Each of the four TriState checks becomes its own Test/Avec pair in
            ' InternalLoadForVerif, and the result is filled without preloading related elements.
            Return InternalLoadForVerif(typCotis, ckFactAnnule, ckFactMvt, ckMvtPapier, ckMvtElec, Nothing)
        End Function
        Public Shared Function LoadForVerif(typCotis As TypeCotisation, ckFactAnnule As TriState, ckFactMvt As TriState,
                                            ckMvtPapier As TriState, ckMvtElec As TriState, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            ' The handler form of the verification load, with the same conversion of the four
            ' checks.
            Return InternalLoadForVerif(typCotis, ckFactAnnule, ckFactMvt, ckMvtPapier, ckMvtElec, handler)
        End Function

        ''' <summary>
        ''' Sends both parts of the identifier, Numero and TypeTiers, so the same number under
        ''' another TypeTiers is a different query. The result is Nothing when the worker returns no
        ''' table, so callers must tell Nothing apart from an empty collection.
        ''' </summary>
        Private Shared Function LoadTiers(numeroTiers As Lordaren.InterServices.Objets.IdentifiantTiers, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")

            ' A fresh worker is created for each load and is not kept after the method returns.
            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim col As New CotisationCollection
            ' The handler is attached before the query so that events raised by the worker in
            ' GetDataTable and by the collection in Fill both reach it; the Disconnect call below
            ' undoes this.
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            ' Parameters are matched by name because the command type is StoredProcedure, so their
            ' order in the call does not matter.
            Dim dTable As DataTable = worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION_Tiers", _
                    New Microsoft.Data.SqlClient.SqlParameter("@NumeroTiers", numeroTiers.Numero), _
                    New Microsoft.Data.SqlClient.SqlParameter("@TypeTiers", numeroTiers.TypeTiers))
            If dTable Is Nothing Then
                col = Nothing
            Else
                ' The first True clears the collection before loading and the False leaves
                ' bAutoValidateOnElementLoading off. The last argument turns on related-element
                ' loading for the length of this fill only.
                col.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            ' Runs on both branches, after the table is read and after the fill, so the handler
            ' does not stay attached to the worker.
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function
        Private Shared Function LoadBord(bord As Bordereau, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            If bord Is Nothing Then Throw New ArgumentNullException("bord")
            ' An IdBordereau of zero or less returns before any worker is created or handler
            ' connected, so the handler sees no events at all.
            If bord.IdBordereau <= 0 Then Return Nothing

            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim col As New CotisationCollection
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            ' The bordereau is identified only by its IdBordereau sent as @CdBordereau.
            Dim dTable As DataTable = worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION_Bordereau", _
                    New Microsoft.Data.SqlClient.SqlParameter("@CdBordereau", bord.IdBordereau))
            If dTable Is Nothing Then
                col = Nothing
            Else
                ' Three-argument Fill, whose override clears the preload flag, so elements arrive
                ' without related data.
                col.Fill(True, False, dTable)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function
        Private Shared Function LoadOrgaAnnee(orga As Lordaren.InterServices.Objets.Organisme, an As Annee, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            If orga Is Nothing Then Throw New ArgumentNullException("orga")
            ' Checked separately from orga so the exception names the argument that was missing.
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim col As New CotisationCollection
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            ' The year goes as its two-digit notation, the same form the multi-select procedure
            ' receives as @Annee.
            Dim dTable As DataTable = worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION_OrganismeAnnee", _
                    New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme), _
                     New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", an.Notation2Chiffres))
            If dTable Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function
        Private Shared Function LoadTypeCot(typCotis As TypeCotisation, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")
            ' Zero or negative identifiers return Nothing rather than throwing, unlike a Nothing
            ' type.
            If typCotis.IdTypeCotisation <= 0 Then Return Nothing

            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim col As New CotisationCollection
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            Dim dTable As DataTable = worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION_TypeCotisation", _
                                                          New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", typCotis.IdTypeCotisation))
            If dTable Is Nothing Then
                col = Nothing
            Else
                ' Related elements are loaded per element during the fill only when
                ' bForceLoadRelatedElements is True.
                col.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function
        Private Shared Function LoadTransDetteAtm(bord As BordereauTransDetteAtm, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            If bord Is Nothing Then Throw New ArgumentNullException("bord")
            ' The transfer bordereau must carry a positive IdBordereauTransDetteAtm; otherwise the
            ' result is Nothing and no handler event is raised.
            If bord.IdBordereauTransDetteAtm <= 0 Then Return Nothing

            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim col As New CotisationCollection
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            Dim dTable As DataTable = worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION_TransfertDetteATM", _
                    New Microsoft.Data.SqlClient.SqlParameter("@CdTransfertDetteAtm", bord.IdBordereauTransDetteAtm))
            If dTable Is Nothing Then
                col = Nothing
            Else
                ' Honours the preload choice through the four-argument Fill.
                col.Fill(True, False, dTable, bForceLoadRelatedElements)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function
        ' method for all multi-select options
        Private Shared Function dTableLoad(an As Annee,
                                           typCot As TypeCotisation,
                                           dept As GallaTor.Objets.References.Departement,
                                           bTestAnnule As Boolean,
                                           bEstAnnule As Boolean,
                                           bTestMiseFact As Boolean,
                                           bEstMiseFact As Boolean,
                                           bTestDemandeFact As Boolean,
                                           bEstDemandeFact As Boolean,
                                           bTestPaye As Boolean,
                                           bEstPaye As Boolean,
                                           bAdhHcp As Boolean,
                                           bAdhCpl As Boolean,
                                           bAdhCpv As Boolean,
                                           bAdhCplv As Boolean,
                                           worker As GallaTor.Data.DBWorker,
                                           handler As EventHandler(Of DataProcessingEventArgs)
                                           ) As DataTable
            ' Shared by both LoadMultiSelect overloads and only runs the procedure; it does not
            ' touch any collection. The caller supplies the worker and has already connected the
            ' handler to it.
            If an Is Nothing Then Throw New ArgumentNullException("an")
            ' Nothing becomes -1, the value the untyped LoadMultiSelect overload relies on for
            ' @CdTypeCotisation.
            Dim iCdTypCot As Int32 = If(typCot Is Nothing, -1, typCot.IdTypeCotisation)

            Dim dept_Stmt As String
            ' Only the two named Departement values narrow the filter, to "67%" and "68%"; every
            ' other value, including the default, sends "%". LoadForEdition_Query repeats this
            ' mapping, so the two must be kept the same.
            If dept = GallaTor.Objets.References.Departement.DalteRio Then
                dept_Stmt = "67%"
            ElseIf dept = GallaTor.Objets.References.Departement.HautRhin Then
                dept_Stmt = "68%"
            Else
                dept_Stmt = "%"
            End If

            ' Each Test bit says whether a state is filtered at all, and the Est bit beside it
            ' gives the value wanted when it is.
            Return worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION",
                   New Microsoft.Data.SqlClient.SqlParameter("@Annee", an.Notation2Chiffres),
                   New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", iCdTypCot),
                   New Microsoft.Data.SqlClient.SqlParameter("@Departement", dept_Stmt),
                   New Microsoft.Data.SqlClient.SqlParameter("@TestMiseEnFact", bTestMiseFact),
                   New Microsoft.Data.SqlClient.SqlParameter("@EstMiseEnFact", bEstMiseFact),
                   New Microsoft.Data.SqlClient.SqlParameter("@TestDemandeFact", bTestDemandeFact),
                   New Microsoft.Data.SqlClient.SqlParameter("@EstDemandeFact", bEstDemandeFact),
                   New Microsoft.Data.SqlClient.SqlParameter("@TestAnnule", bTestAnnule),
                   New Microsoft.Data.SqlClient.SqlParameter("@EstAnnule", bEstAnnule),
                   New Microsoft.Data.SqlClient.SqlParameter("@TestPaye", bTestPaye),
                   New Microsoft.Data.SqlClient.SqlParameter("@EstPaye", bEstPaye),
                   New Microsoft.Data.SqlClient.SqlParameter("@AdhHCP", bAdhHcp),
                   New Microsoft.Data.SqlClient.SqlParameter("@AdhCPL", bAdhCpl),
                   New Microsoft.Data.SqlClient.SqlParameter("@AdhCPV", bAdhCpv),
                   New Microsoft.Data.SqlClient.SqlParameter("@AdhCPLV", bAdhCplv)
                                                 )
        End Function
        ''' <summary>
        ''' Requires both year and type, then maps each TriState to a Test/Est pair before calling
        ''' dTableLoad. For example, annule = UseDefault (-2) gives Test False, Est False, so
        ''' cancellation is ignored. paye = False (0) gives Test True, Est False, and miseFact =
        ''' True (-1) gives Test True, Est True.
        ''' </summary>
        Private Shared Function LoadMultiSelect(an As Annee,
                                           typCotis As TypeCotisation,
                                           dept As GallaTor.Objets.References.Departement,
                                           annule As TriState,
                                           miseFact As TriState,
                                           demandeFact As TriState,
                                           paye As TriState,
                                           bAdhHcp As Boolean,
                                           bAdhCpl As Boolean,
                                           bAdhCpv As Boolean,
                                           bAdhCplv As Boolean,
                                           handler As EventHandler(Of DataProcessingEventArgs)
                                           ) As CotisationCollection
            Dim col As CotisationCollection

            ' Checked before any worker is created, so a missing argument raises no handler
            ' events.
            If an Is Nothing Then Throw New ArgumentNullException("an")
            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")

            Dim bTestMiseFact As Boolean
            Dim bEstMiseFact As Boolean
            ' The comparison is numeric, so a TriState cast from an Integer such as 1 behaves like
            ' TriState.True, while only exactly 0 means false.
            If miseFact = -2 Then
                bTestMiseFact = False
                bEstMiseFact = False
            Else
                bTestMiseFact = True
                bEstMiseFact = If(miseFact = 0, False, True)
            End If

            Dim bTestDemandeFact As Boolean
            Dim bEstDemandeFact As Boolean
            If demandeFact = -2 Then
                bTestDemandeFact = False
                bEstDemandeFact = False
            Else
                bTestDemandeFact = True
                bEstDemandeFact = If(demandeFact = 0, False, True)
            End If

            Dim bTestAnnule As Boolean
            Dim bEstAnnule As Boolean
            If annule = -2 Then
                bTestAnnule = False
                bEstAnnule = False
            Else
                bTestAnnule = True
                bEstAnnule = If(annule = 0, False, True)
            End If

            Dim bTestPaye As Boolean
            Dim bEstPaye As Boolean
            If paye = -2 Then
                bTestPaye = False
                bEstPaye = False
            Else
                bTestPaye = True
                bEstPaye = If(paye = 0, False, True)
            End If

            ' Created only after all arguments are checked and converted.
            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()

            col = CotisationCollection.NewInstance
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            ' The conversions above run in the order MiseFact, DemandeFact, Annule, Paye, but
            ' dTableLoad takes Annule first. Keep the argument order here in line with its
            ' signature.
            Dim dTable As DataTable = dTableLoad(an, typCotis, dept, bTestAnnule, bEstAnnule, bTestMiseFact, bEstMiseFact, bTestDemandeFact, bEstDemandeFact,
                                                       bTestPaye, bEstPaye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, worker, handler)
            If dTable Is Nothing Then
                col = Nothing
            Else
                ' No preload option on this path, so elements are filled without their related
                ' objects.
                col.Fill(True, False, dTable)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function
        Private Shared Function LoadMultiSelect(an As Annee,
                                            dept As GallaTor.Objets.References.Departement,
                                            annule As TriState,
                                            miseFact As TriState,
                                            demandeFact As TriState,
                                            paye As TriState,
                                            bAdhHcp As Boolean,
                                            bAdhCpl As Boolean,
                                            bAdhCpv As Boolean,
                                            bAdhCplv As Boolean,
                                            handler As EventHandler(Of DataProcessingEventArgs)
                                            ) As CotisationCollection
            Dim col As CotisationCollection

            ' Only the year is mandatory in this overload.
            If an Is Nothing Then Throw New ArgumentNullException("an")

            Dim bTestMiseFact As Boolean
            Dim bEstMiseFact As Boolean
            If miseFact = -2 Then
                bTestMiseFact = False
                bEstMiseFact = False
            Else
                bTestMiseFact = True
                bEstMiseFact = If(miseFact = 0, False, True)
            End If

            Dim bTestDemandeFact As Boolean
            Dim bEstDemandeFact As Boolean
            If demandeFact = -2 Then
                bTestDemandeFact = False
                bEstDemandeFact = False
            Else
                bTestDemandeFact = True
                bEstDemandeFact = If(demandeFact = 0, False, True)
            End If

            Dim bTestAnnule As Boolean
            Dim bEstAnnule As Boolean
            If annule = -2 Then
                bTestAnnule = False
                bEstAnnule = False
            Else
                bTestAnnule = True
                bEstAnnule = If(annule = 0, False, True)
            End If

            Dim bTestPaye As Boolean
            Dim bEstPaye As Boolean
            If paye = -2 Then
                bTestPaye = False
                bEstPaye = False
            Else
                bTestPaye = True
                bEstPaye = If(paye = 0, False, True)
            End If

            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()

            col = CotisationCollection.NewInstance
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            ' The Nothing in second position is the type argument of dTableLoad.
            Dim dTable As DataTable = dTableLoad(an, Nothing, dept, bTestAnnule, bEstAnnule, bTestMiseFact, bEstMiseFact, bTestDemandeFact, bEstDemandeFact,
                                                       bTestPaye, bEstPaye, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, worker, handler)
            If dTable Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dTable)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function

        Private Shared Function LoadForEdition_Query(maxRecords As Integer, codeModele As Integer, typCot As TypeCotisation, dept As GallaTor.Objets.References.Departement, mode As Lordaren.Facturation.UIWorkers.ModeRechercheMasse, bAdhCpl As Boolean, bAdhCpv As Boolean, bAdhHcp As Boolean, bAdhCplv As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection

            ' Required because both the year and the type parameters are read from it.
            If typCot Is Nothing Then Throw New ArgumentNullException("typCot")
            Dim stmtDept As String

            Dim maxTiersParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim codeModeleParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim codeAnneeParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim stmtDeptParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim bAdhCplParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim bAdhCpvParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim bAdhHcpParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim bAdhCplvParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim typCotParameter As Microsoft.Data.SqlClient.SqlParameter
            Dim modeParameter As Microsoft.Data.SqlClient.SqlParameter

            ' @CdAnnee is declared Char(2) and @Departement VarChar(3); the longest department
            ' value, "67%", is exactly three characters.
            maxTiersParameter = New Microsoft.Data.SqlClient.SqlParameter("@MaxTiers", System.Data.SqlDbType.Int)
            ' codeModele is sent under the name @idEdit.
            codeModeleParameter = New Microsoft.Data.SqlClient.SqlParameter("@idEdit", System.Data.SqlDbType.Int)
            codeAnneeParameter = New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", System.Data.SqlDbType.Char, 2)
            stmtDeptParameter = New Microsoft.Data.SqlClient.SqlParameter("@Departement", System.Data.SqlDbType.VarChar, 3)
            bAdhCplParameter = New Microsoft.Data.SqlClient.SqlParameter("@AdhCPL", System.Data.SqlDbType.Bit)
            bAdhCpvParameter = New Microsoft.Data.SqlClient.SqlParameter("@AdhCPV", System.Data.SqlDbType.Bit)
            bAdhHcpParameter = New Microsoft.Data.SqlClient.SqlParameter("@AdhHCP", System.Data.SqlDbType.Bit)
            bAdhCplvParameter = New Microsoft.Data.SqlClient.SqlParameter("@AdhCPLV", System.Data.SqlDbType.Bit)
            typCotParameter = New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", System.Data.SqlDbType.Int)
            modeParameter = New Microsoft.Data.SqlClient.SqlParameter("@Mode", System.Data.SqlDbType.Int)


            ' Same department mapping as in dTableLoad: two named values give "67%" or "68%", and
            ' anything else gives "%".
            If dept = GallaTor.Objets.References.Departement.DalteRio Then
                stmtDept = "67%"
            ElseIf dept = GallaTor.Objets.References.Departement.HautRhin Then
                stmtDept = "68%"
            Else
                stmtDept = "%"
            End If

            ' maxRecords is sent as @MaxTiers as given, with no range check here.
            maxTiersParameter.Value = maxRecords
            codeModeleParameter.Value = codeModele
            ' CodeCampagne must fit the two characters declared for @CdAnnee.
            codeAnneeParameter.Value = typCot.CodeCampagne
            stmtDeptParameter.Value = stmtDept
            bAdhCplParameter.Value = bAdhCpl
            bAdhCpvParameter.Value = bAdhCpv
            bAdhHcpParameter.Value = bAdhHcp
            bAdhCplvParameter.Value = bAdhCplv
            typCotParameter.Value = typCot.IdTypeCotisation
            ' The enum travels as its Integer value, so renumbering ModeRechercheMasse changes
            ' what the procedure receives.
            modeParameter.Value = CInt(mode)

            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()

            ' The collection is created and the handler connected only after all parameters are
            ' prepared.
            Dim col = CotisationCollection.NewInstance
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            Dim _dtable As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_cherche_edit_masse_cotisation", {maxTiersParameter, codeModeleParameter, codeAnneeParameter, stmtDeptParameter,
                                                                                                                                           bAdhCplParameter, bAdhCpvParameter, bAdhHcpParameter, bAdhCplvParameter, typCotParameter, modeParameter})
            If _dtable Is Nothing Then
                col = Nothing
            Else
                ' No preload option for edition loads; elements are filled without related data.
                col.Fill(True, False, _dtable)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function

        Private Shared Function InternalLoadForTransfertDetteCvo(typCotis As TypeCotisation, hasTitre As TriState, bForceLoadRelatedElements As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")
            ' Zero or negative type identifiers return Nothing before the title filter is
            ' converted.
            If typCotis.IdTypeCotisation <= 0 Then Return Nothing

            Dim bTestTitre As Boolean
            Dim bEstTitre As Boolean
            ' -2 (UseDefault) turns the title filter off; 0 asks for rows without a title; any
            ' other value asks for rows with one.
            If hasTitre = -2 Then
                bTestTitre = False
                bEstTitre = False
            Else
                bTestTitre = True
                bEstTitre = If(hasTitre = 0, False, True)
            End If

            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim col As New CotisationCollection
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            ' The type identifier and the Test/Est title pair are the only inputs this procedure
            ' receives.
            Dim _dtable As DataTable = worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "dbo.sp_getcol_FAC_COMPL_COTISATION_EncoursForTransfertDetteATM", _
                                                  New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", typCotis.IdTypeCotisation),
                                                  New Microsoft.Data.SqlClient.SqlParameter("@TestTitre", bTestTitre),
                                                  New Microsoft.Data.SqlClient.SqlParameter("@EstTitre", bEstTitre)
                                                  )
            If _dtable Is Nothing Then
                col = Nothing
            Else
                ' Honours the preload choice, unlike the verification and multi-select paths.
                col.Fill(True, False, _dtable, bForceLoadRelatedElements)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function

        Private Shared Function InternalLoadForVerif(typCotis As TypeCotisation, ckFactAnnule As TriState, ckFactMvt As TriState,
                                                     ckMvtPapier As TriState, ckMvtElec As TriState, handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCollection
            ' Same guards as the other type-based loaders: Nothing throws, while zero or less
            ' returns Nothing.
            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")
            If typCotis.IdTypeCotisation <= 0 Then Return Nothing

            'FactAnnule boolean
            Dim bTestFactAnnule As Boolean
            Dim bEstFactAnnule As Boolean
            ' Each of the four checks below follows the same rule: -2 gives Test False and Avec
            ' False, 0 gives Test True and Avec False, any other value gives Test True and Avec
            ' True.
            If ckFactAnnule = -2 Then
                bTestFactAnnule = False
                bEstFactAnnule = False
            Else
                bTestFactAnnule = True
                bEstFactAnnule = If(ckFactAnnule = 0, False, True)
            End If

            'FactMvt boolean
            Dim bTestFactMvt As Boolean
            Dim bEstFactMvt As Boolean
            If ckFactMvt = -2 Then
                bTestFactMvt = False
                bEstFactMvt = False
            Else
                bTestFactMvt = True
                bEstFactMvt = If(ckFactMvt = 0, False, True)
            End If

            'MvtPapier boolean
            Dim bTestMvtPapier As Boolean
            Dim bEstMvtPapier As Boolean
            If ckMvtPapier = -2 Then
                bTestMvtPapier = False
                bEstMvtPapier = False
            Else
                bTestMvtPapier = True
                bEstMvtPapier = If(ckMvtPapier = 0, False, True)
            End If

            'MvtElec boolean
            Dim bTestMvtElec As Boolean
            Dim bEstMvtElec As Boolean
            If ckMvtElec = -2 Then
                bTestMvtElec = False
                bEstMvtElec = False
            Else
                bTestMvtElec = True
                bEstMvtElec = If(ckMvtElec = 0, False, True)
            End If

            Dim worker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance()
            Dim col As New CotisationCollection
            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).ConnectDataProcessingEvents(col, worker, handler)

            ' This procedure names the wanted-value bits with the Avec prefix where the other
            ' loaders use Est; the meaning of each Test/Avec pair is the same.
            Dim _dtable As DataTable = worker.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "dbo.sp_verif_cotisation_bovine_extraite_MvtBovins", _
                                                  New Microsoft.Data.SqlClient.SqlParameter("@CdTypeCotisation", typCotis.IdTypeCotisation),
                                                  New Microsoft.Data.SqlClient.SqlParameter("@TestFactAnnule", bTestFactAnnule),
                                                  New Microsoft.Data.SqlClient.SqlParameter("@AvecFactAnnule", bEstFactAnnule),
                                                  New Microsoft.Data.SqlClient.SqlParameter("@TestFactMvt", bTestFactMvt), 'FactMvt (-2, 0, 1)
                                                  New Microsoft.Data.SqlClient.SqlParameter("@AvecFactMvt", bEstFactMvt),
                                                  New Microsoft.Data.SqlClient.SqlParameter("@TestMvtPapier", bTestMvtPapier), 'Mvt papier (-2, 0, 1)
                                                  New Microsoft.Data.SqlClient.SqlParameter("@AvecMvtPapier", bEstMvtPapier),
                                                  New Microsoft.Data.SqlClient.SqlParameter("@TestMvtElec", bTestMvtElec),
                                                  New Microsoft.Data.SqlClient.SqlParameter("@AvecMvtElec", bEstMvtElec)
                                                  )
            If _dtable Is Nothing Then
                col = Nothing
            Else
                ' Filled without preloading related elements.
                col.Fill(True, False, _dtable)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of Cotisation).DisconnectDataProcessingEvents(col, worker, handler)

            Return col
        End Function

#End Region   ' Déclarations statiques

#Region "   Serializing Data"

        ''' <summary>
        ''' Private so that creation goes through NewInstance or the loaders; New is still used
        ''' directly inside this class.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Constructor called by the runtime formatter during deserialization; it leaves all
        ''' restoring to the base type.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Delegates to the base type and adds nothing of its own to the SerializationInfo.
        ''' </summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data first, then the preload flag. Outside the four-argument Fill the
        ''' flag is False, so that is what is normally written.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            'Call MyBase to save the specifics of all the base classes.
            'Then add to the writer anything more that this class needs.
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.Write(_ForceLoadRelatedElements)
        End Sub
        ''' <summary>
        ''' Must read in the same order InternalSerializeOwnedData writes: base data first, then one
        ''' Boolean. A field added to one method but not the other misaligns every read that
        ''' follows.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            'Call MyBase to read the specifics of all the base classes.
            'Then read from the reader anything more that this class needs.
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                Me._ForceLoadRelatedElements = .ReadBoolean
            End With
        End Sub

#End Region   ' Serializing Data

#Region "   Update Data"

        ''' <summary>
        ''' Returns a new worker on every access rather than caching one, so each update uses its
        ''' own worker.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker As GallaTor.Data.DBWorker
            Get
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

#End Region   ' Update Data

#Region "   Public Properties and Methods"

        ''' <summary>
        ''' Overrides the base three-argument Fill to clear the preload flag first. This is why
        ''' every loader that calls Fill with three arguments fills elements without their related
        ''' objects.
        ''' </summary>
        Public Overrides Sub Fill(ByVal bClearCollectionBefore As Boolean, _
                                  ByVal bAutoValidateOnElementLoading As Boolean, _
                                  ByVal dTable As System.Data.DataTable)
            Me._ForceLoadRelatedElements = False
            MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)
        End Sub
        ''' <summary>
        ''' The four-argument form is the only place that turns the preload flag on.
        ''' </summary>
        Public Overloads Sub Fill(ByVal bClearCollectionBefore As Boolean, _
                                  ByVal bAutoValidateOnElementLoading As Boolean, _
                                  ByVal dTable As System.Data.DataTable, _
                                  ByVal bForceLoadRelatedElements As Boolean)
            ' Set before the base Fill so that CheckElementLoading sees it for each element
            ' loaded.
            Me._ForceLoadRelatedElements = bForceLoadRelatedElements
            MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)
            ' Cleared again so that later additions or fills do not preload by accident.
            Me._ForceLoadRelatedElements = False
        End Sub

        ''' <summary>
        ''' While the flag is on, the element loads all its related objects before the base check
        ''' runs and supplies the return value.
        ''' </summary>
        Protected Overrides Function CheckElementLoading(ByVal element As Cotisation) As Boolean
            If element Is Nothing Then Throw New ArgumentNullException("element")

            If Me._ForceLoadRelatedElements Then element.LoadAllRelated()

            Return MyBase.CheckElementLoading(element)
        End Function

        ''' <summary>
        ''' Every list change raises PropertyChanged for the two computed properties below so bound
        ''' views read them again. Their names are passed as strings and must match the property
        ''' names.
        ''' </summary>
        Protected Overrides Sub OnListChanged(ByVal e As System.ComponentModel.ListChangedEventArgs)
            MyBase.OnListChanged(e)
            Me.OnPropertyChanged("SelectedItemsCanBeDeleted")
            Me.OnPropertyChanged("TotauxArticles")
        End Sub

        Public ReadOnly Property SelectedItemsCanBeDeleted() As Boolean
            Get
                ' True when at least one selected cotisation is neither validated nor has
                ' editions, so one deletable item among several others is enough; an empty
                ' selection gives False.
                Return Me.SelectedItems.Select(Function(cotis) cotis).Where(Function(cotis) (Not (cotis.CotisationValidee)) And (Not (cotis.HasEditions))).Any
            End Get
        End Property

        Public ReadOnly Property TotauxArticles As TotalArticleCotisationCollection
            Get
                ' Builds a new totals collection from the current items on every read instead of
                ' caching it; OnListChanged announces changes so readers fetch a new one.
                Return TotalArticleCotisationCollection.NewInstance(Me)
            End Get
        End Property

        ''' <summary>
        ''' Loads related objects for items already in the collection, for callers who filled it
        ''' without preloading. It does the same per-item work that CheckElementLoading does when
        ''' the flag is on.
        ''' </summary>
        Public Sub ForceLoadItemsRelatedElements()
            For Each cotis In Me.Items
                cotis.LoadAllRelated()
            Next
        End Sub

#End Region   ' Public Properties and Methods

#Region "   Private Properties and Methods"

        ''' <summary>
        ''' True only while the four-argument Fill runs with preloading requested;
        ''' CheckElementLoading reads it and the fast serializer writes and reads it.
        ''' </summary>
        Private _ForceLoadRelatedElements As Boolean

#End Region   ' Private Properties and Methods

    End Class

End Namespace
