Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data
Imports System.Runtime.Serialization
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Data

Namespace Objets.ManifElevage
    ''' <summary>
    ''' Collection sérialisable d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class BovinPresenteCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of BovinPresente)

#Region " Constructeurs "

        ''' <summary>
        ''' Constructeur par défaut.
        ''' </summary>
        Private Sub New()
            ' The constructor is private, so instances come only from NewInstance or from
            ' deserialization.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur permettant la désérialisation.
        ''' </summary>
        ''' <param name="info">Informations relatives à la sérialisation.</param>
        ''' <param name="context">Contexte de la sérialisation.</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' The serialization infrastructure needs this constructor and calls it even though it
            ' is private.
            MyBase.New(info, context)

        End Sub

#End Region

#Region " Overrides "

        ''' <summary>
        ''' Retourne l'information nécessaire à la sérialisation de l'élément.
        ''' </summary>
        ''' <param name="info">Informations relatives à la sérialisation.</param>
        ''' <param name="context">Contexte de la sérialisation.</param>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' The class declares no fields, so the base class writes all of its state.
            ' SecurityCritical keeps this override at the same level as the ISerializable member
            ' it implements.
            MyBase.GetObjectData(info, context)

        End Sub

#End Region

#Region " Admin "

        ''' <summary>
        ''' Assure la création d'une nouvelle instance de la classe <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresenteCollection"/>.
        ''' </summary>
        ''' <returns>Retourne une nouvelle instance de la classe <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresenteCollection"/>.</returns>
        Public Shared Function NewInstance() As BovinPresenteCollection

            Return New BovinPresenteCollection

        End Function

        ''' <summary>
        ''' Assure la création d'une nouvelle instance de la classe <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresenteCollection"/>.
        ''' </summary>
        ''' <param name="queryResult">Jeu de données permettant le chargement de la collection.</param>
        ''' <returns>Retourne une nouvelle instance de la classe <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresenteCollection"/>.</returns>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of BovinPresente)) As BovinPresenteCollection

            Dim lst As BovinPresenteCollection = BovinPresenteCollection.NewInstance()
            ' The collection is created empty first and only then loaded from queryResult.
            lst.InitializeCollection(queryResult)
            Return lst

        End Function

#End Region

#Region " Load "

        ''' <summary>
        ''' Charge une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents pour une manifestation d'élevage donnée.
        ''' </summary>
        ''' <param name="evt">Evénement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal evt As Evenement) As BovinPresenteCollection

            ' evt is checked before IdEvenement is read. The integer overloads do not validate the
            ' identifier.
            If (evt Is Nothing) Then Throw New ArgumentNullException("evt")

            Return InternalLoad(evt.IdEvenement, Nothing)

        End Function

        ''' <summary>
        ''' Charge une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents pour une manifestation d'élevage donnée.
        ''' </summary>
        ''' <param name="evt">Evénement.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal evt As Evenement, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            If (evt Is Nothing) Then Throw New ArgumentNullException("evt")

            Return InternalLoad(evt.IdEvenement, handler)

        End Function

        ''' <summary>
        ''' Obtient la collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents pour une manifestation spécifiée via un identifiant.
        ''' </summary>
        ''' <param name="idEvenement">Identifiant de l'événement.</param>
        ''' <returns>Retourne une collection de classes <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal idEvenement As Integer) As BovinPresenteCollection

            ' No check is made on idEvenement; any integer reaches the stored procedure unchanged.
            Return InternalLoad(idEvenement, Nothing)

        End Function

        ''' <summary>
        ''' Obtient la collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents pour une manifestation spécifiée via un identifiant.
        ''' </summary>
        ''' <param name="idEvenement">Identifiant de l'événement.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection de classes <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal idEvenement As Integer, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            Return InternalLoad(idEvenement, handler)

        End Function

        ''' <summary>
        ''' Charge une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans une section.
        ''' </summary>
        ''' <param name="sect">Section.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal sect As Section) As BovinPresenteCollection

            Return InternalLoad(sect, Nothing)

        End Function

        ''' <summary>
        ''' Charge une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans une section.
        ''' </summary>
        ''' <param name="sect">Section.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal sect As Section, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            Return InternalLoad(sect, handler)

        End Function

        ''' <summary>
        ''' Charge une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans un groupe.
        ''' </summary>
        ''' <param name="grp">Groupe.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal grp As Groupe) As BovinPresenteCollection

            Return InternalLoad(grp, Nothing)

        End Function

        ''' <summary>
        ''' Charge une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans un groupe.
        ''' </summary>
        ''' <param name="grp">Groupe.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal grp As Groupe, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            Return InternalLoad(grp, handler)

        End Function

        ''' <summary>
        ''' Charge une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans un groupe et une section pour une manifestation d'élevage donnée.
        ''' </summary>
        ''' <param name="evt">Evénement.</param>
        ''' <param name="grp">Groupe.</param>
        ''' <param name="typeSel">Type de sélection des bovins présents.</param>
        ''' <param name="sect">Section.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal evt As Evenement, ByVal grp As Groupe, ByVal typeSel As TypeSelectionBovinPresente, ByVal sect As Section) As BovinPresenteCollection

            ' All null checks are left to InternalLoad, which throws for evt and grp but accepts a
            ' null sect.
            Return InternalLoad(evt, grp, typeSel, sect, Nothing)

        End Function

        ''' <summary>
        ''' Charge une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans un groupe et une section pour une manifestation d'élevage donnée.
        ''' </summary>
        ''' <param name="evt">Evénement.</param>
        ''' <param name="grp">Groupe.</param>
        ''' <param name="typeSel">Type de sélection des bovins présents.</param>
        ''' <param name="sect">Section.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Public Shared Function Load(ByVal evt As Evenement, ByVal grp As Groupe, ByVal typeSel As TypeSelectionBovinPresente, ByVal sect As Section, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            Return InternalLoad(evt, grp, typeSel, sect, handler)

        End Function

        ''' <summary>
        ''' Obtient la liste des objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans une manifestation donnée à partir de son identifiant.
        ''' </summary>
        ''' <param name="idEvenement">Identifiant de l'événement.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Private Shared Function InternalLoad(ByVal idEvenement As Integer, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            ' A new worker and a new collection are created on each call, so nothing is shared
            ' between two loads.
            Dim dataWorker As EdeDataWorker = EdeDataWorker.NewInstance
            Dim lst As BovinPresenteCollection = BovinPresenteCollection.NewInstance
            ' The handler is connected before the query so that it is attached while the table is
            ' read and the collection is filled.
            BaseDataEntityCollection(Of BovinPresente).ConnectDataProcessingEvents(lst, dataWorker, handler)

            Dim dt As DataTable = dataWorker.GetDataTable(handler, _
                CommandType.StoredProcedure, _
                "ede.sp_getcol_MANELV_BOVINS_Event", _
                New SqlParameter("@CdEvenement", idEvenement))
            ' A null table gives a null result, not an empty collection. Callers of every Load
            ' overload must therefore test the result for Nothing.
            If (dt Is Nothing) Then
                lst = Nothing
            Else
                lst.Fill(True, dt)
            End If

            ' This runs on both paths, including when lst has just been set to Nothing. Without it
            ' the handler would stay attached to the worker and the collection.
            BaseDataEntityCollection(Of BovinPresente).DisconnectDataProcessingEvents(lst, dataWorker, handler)
            Return lst

        End Function

        ''' <summary>
        ''' Obtient la liste des objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans une section.
        ''' </summary>
        ''' <param name="sect">Section.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Private Shared Function InternalLoad(ByVal sect As Section, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            ' The null check is made here rather than in the public Load(Section) overloads, which
            ' pass sect straight through.
            If (sect Is Nothing) Then Throw New ArgumentNullException("sect")

            Dim dataWorker As EdeDataWorker = EdeDataWorker.NewInstance
            Dim lst As BovinPresenteCollection = BovinPresenteCollection.NewInstance
            BaseDataEntityCollection(Of BovinPresente).ConnectDataProcessingEvents(lst, dataWorker, handler)

            Dim dt As DataTable = dataWorker.GetDataTable(handler, _
                CommandType.StoredProcedure, _
                "ede.sp_getcol_MANELV_BOVINS_Section", _
                New SqlParameter("@CdSection", sect.IdSection))
            ' Same rule as the event load: no table means a null collection, not an empty one.
            If (dt Is Nothing) Then
                lst = Nothing
            Else
                lst.Fill(True, dt)
            End If

            BaseDataEntityCollection(Of BovinPresente).DisconnectDataProcessingEvents(lst, dataWorker, handler)
            Return lst

        End Function

        ''' <summary>
        ''' Obtient la liste des objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> appartenant à un groupe donné.
        ''' </summary>
        ''' <param name="grp">Groupe.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Private Shared Function InternalLoad(ByVal grp As Groupe, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            ' The null check is made here rather than in the public Load(Groupe) overloads, which
            ' pass grp straight through.
            If (grp Is Nothing) Then Throw New ArgumentNullException("grp")

            Dim dataWorker As EdeDataWorker = EdeDataWorker.NewInstance
            Dim lst As BovinPresenteCollection = BovinPresenteCollection.NewInstance
            BaseDataEntityCollection(Of BovinPresente).ConnectDataProcessingEvents(lst, dataWorker, handler)

            Dim dt As DataTable = dataWorker.GetDataTable(handler, _
                CommandType.StoredProcedure, _
                "ede.sp_getcol_MANELV_BOVINS_Groupe", _
                New SqlParameter("@CdGroupe", grp.IdGroupe))
            ' Same rule: no table means a null collection, not an empty one.
            If (dt Is Nothing) Then
                lst = Nothing
            Else
                lst.Fill(True, dt)
            End If

            BaseDataEntityCollection(Of BovinPresente).DisconnectDataProcessingEvents(lst, dataWorker, handler)
            Return lst

        End Function

        ''' <summary>
        ''' Obtient une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/> présents dans un groupe donné et une section donnée pour une manifestation d'élevage donnée.
        ''' </summary>
        ''' <param name="evt">Manifestation d'élevage.</param>
        ''' <param name="grp">Groupe.</param>
        ''' <param name="typeSel">Type de sélection des bovins présents.</param>
        ''' <param name="sect">Section.</param>
        ''' <param name="handler">Gestionnaire d'événements permettant de suivre l'évolution du chargement.</param>
        ''' <returns>Retourne une collection d'objets <see cref="T:Lordaren.Elevage.Objets.ManifElevage.BovinPresente"/>.</returns>
        Private Shared Function InternalLoad(ByVal evt As Evenement, ByVal grp As Groupe, ByVal typeSel As TypeSelectionBovinPresente, ByVal sect As Section, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BovinPresenteCollection

            ' Only evt and grp are required. A null sect is valid and means no section filter.
            If (evt Is Nothing) Then Throw New ArgumentNullException("evt")
            If (grp Is Nothing) Then Throw New ArgumentNullException("grp")

            Dim dataWorker As EdeDataWorker = EdeDataWorker.NewInstance
            Dim lst As BovinPresenteCollection = BovinPresenteCollection.NewInstance
            BaseDataEntityCollection(Of BovinPresente).ConnectDataProcessingEvents(lst, dataWorker, handler)

            Dim filterRace As Boolean
            Dim raceSujet As String
            ' The race filter is off for the code "XX" or for a group covering every race.
            ' raceSujet then holds no race code, so filterRace must stay False whenever raceSujet
            ' is empty.
            If (grp.CodeRace = "XX" Or grp.IsAllGroup) Then
                filterRace = False
                raceSujet = String.Empty
            Else
                filterRace = True
                raceSujet = grp.CodeRace
            End If

            Dim filterSection As Boolean
            Dim idSection As Integer
            Dim filterNotsection As Boolean
            Select Case typeSel
                Case TypeSelectionBovinPresente.DansSection

                    filterNotsection = False
                    ' A null section, or one covering all sections, turns the section filter off.
                    ' idSection 0 then only fills the parameter and is never used as a filter.
                    If (sect Is Nothing OrElse sect.IsAllSection) Then
                        filterSection = False
                        idSection = 0
                    Else
                        filterSection = True
                        idSection = sect.IdSection
                    End If

                ' sect is not read for this selection type, so a null section is accepted here.
                Case TypeSelectionBovinPresente.HorsSection

                    filterNotsection = True
                    filterSection = False
                    idSection = 0

                ' Any selection type other than DansSection is treated exactly like HorsSection:
                ' only animals outside a section are requested, and sect is not read.
                Case Else

                    filterNotsection = True
                    filterSection = False
                    idSection = 0

            End Select

            ' All six parameters are sent on every call. Each flag goes with its value: FilterRace
            ' with RaceSujet, FilterSection with CdSection. FilterNotSection has no paired value.
            Dim dt As DataTable = dataWorker.GetDataTable(handler, _
                CommandType.StoredProcedure, _
                "ede.sp_getcol_MANELV_BOVINS_EventGroupeSection", _
                New SqlParameter("@CdEvenement", evt.IdEvenement), _
                New SqlParameter("@FilterRace", filterRace), _
                New SqlParameter("@RaceSujet", raceSujet), _
                New SqlParameter("@FilterSection", filterSection), _
                New SqlParameter("@CdSection", idSection), _
                New SqlParameter("@FilterNotSection", filterNotsection))
            ' Same rule: no table means a null collection, not an empty one.
            If (dt Is Nothing) Then
                lst = Nothing
            Else
                lst.Fill(True, dt)
            End If

            BaseDataEntityCollection(Of BovinPresente).DisconnectDataProcessingEvents(lst, dataWorker, handler)
            Return lst

        End Function

#End Region

    End Class

End Namespace
