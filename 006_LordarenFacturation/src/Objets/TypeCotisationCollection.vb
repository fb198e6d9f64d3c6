' Loads and wraps sets of cotisation types, either all of them or filtered by campaign, species
' code, organisme and providing organisme. Each public Load overload forwards to one of four
' private loaders, passing Nothing when no progress handler is given. Three loaders run a stored
' procedure in the same order. They create a fresh InterServicesDataWorker and an empty
' collection, attach the handler, and query with the campaign's Notation2Chiffres and other codes.
' They then fill from the DataTable and detach the handler. The campaign-and-organisme loader
' reuses LoadAll and filters in memory. A Nothing DataTable makes any loader return Nothing.
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security

Namespace Objets
    ''' <summary>
    ''' Serializable through the base collection; the serialization constructor and GetObjectData
    ''' below only delegate to it.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class TypeCotisationCollection
        Inherits BaseUpdatableDataEntityCollection(Of TypeCotisation)

#Region "Constructeurs d'instance"
        ''' <summary>
        ''' Private, so instances come only from NewInstance or one of the Load functions.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region


#Region "Membres d'interface ISerializable"

        ''' <summary>
        ''' Writes nothing beyond what the base collection serializes.
        ''' </summary>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "Propriétés publiques"
        ''' <summary>
        ''' True when at least one selected item has EstUtilise set to False. With no selection, or
        ''' when every selected item is in use, Any returns False. For example, two selected items
        ''' where one is in use and one is not give True.
        ''' </summary>
        Public ReadOnly Property SelectedItemsCanBeDeleted() As Boolean
            Get
                Return (From typeCotis In SelectedItems _
                       Where Not typeCotis.EstUtilise).Any
            End Get
        End Property
#End Region

#Region "Membres de BaseDataEntityCollection"

        ''' <summary>
        ''' A new InterServicesDataWorker is created on each read of this property.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property
#End Region

#Region "NewInstance"
        Public Shared Shadows Function NewInstance() As TypeCotisationCollection
            Return New TypeCotisationCollection
        End Function

        ''' <summary>
        ''' Wraps an in-memory sequence without touching the database. LoadCampagneOrga uses it to
        ''' turn its LINQ filter into a collection.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of TypeCotisation)) As TypeCotisationCollection
            Dim col As TypeCotisationCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function
#End Region

#Region "LOAD"
        ''' <summary>
        ''' Loads every cotisation type with no filter and no handler.
        ''' </summary>
        Public Shared Overloads Function Load() As TypeCotisationCollection
            Return LoadAll(Nothing)
        End Function

        Public Shared Overloads Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            Return LoadAll(handler)
        End Function

        ''' <summary>
        ''' Filters by campaign and organisme; see LoadCampagneOrga for the in-memory filtering.
        ''' </summary>
        Public Shared Overloads Function Load(ByVal campagne As Annee, ByVal orga As Organisme) As TypeCotisationCollection
            Return LoadCampagneOrga(campagne, orga, Nothing)
        End Function

        Public Shared Overloads Function Load(ByVal campagne As Annee, ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            Return LoadCampagneOrga(campagne, orga, handler)
        End Function

        Public Shared Overloads Function Load(ByVal cdEspece As String, ByVal campagne As Annee) As TypeCotisationCollection
            Return LoadCampagneEspece(cdEspece, campagne, Nothing)
        End Function

        Public Shared Overloads Function Load(ByVal cdEspece As String, ByVal campagne As Annee, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            Return LoadCampagneEspece(cdEspece, campagne, handler)
        End Function

        Public Shared Overloads Function Load(ByVal cdEspece As String, ByVal campagne As Annee, ByVal orga As Organisme) As TypeCotisationCollection
            Return LoadCampagneEspeceOrga(cdEspece, campagne, orga, Nothing)
        End Function

        Public Shared Overloads Function Load(ByVal cdEspece As String, ByVal campagne As Annee, ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            Return LoadCampagneEspeceOrga(cdEspece, campagne, orga, handler)
        End Function

        Public Shared Overloads Function Load(ByVal cdEspece As String, ByVal campagne As Annee, ByVal orga As Organisme, ByVal orgaPrest As Organisme) As TypeCotisationCollection
            Return LoadCampagneEspeceOrgaPrest(cdEspece, campagne, orga, orgaPrest, Nothing)
        End Function

        Public Shared Overloads Function Load(ByVal cdEspece As String, ByVal campagne As Annee, ByVal orga As Organisme, ByVal orgaPrest As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            Return LoadCampagneEspeceOrgaPrest(cdEspece, campagne, orga, orgaPrest, handler)
        End Function

        ''' <summary>
        ''' Overloads without a species code pass "%" in place of cdEspece to the prest loader.
        ''' </summary>
        Public Shared Overloads Function Load(ByVal campagne As Annee, ByVal orga As Organisme, ByVal orgaPrest As Organisme) As TypeCotisationCollection
            Return LoadCampagneEspeceOrgaPrest("%", campagne, orga, orgaPrest, Nothing)
        End Function

        Public Shared Overloads Function Load(ByVal campagne As Annee, ByVal orga As Organisme, ByVal orgaPrest As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            Return LoadCampagneEspeceOrgaPrest("%", campagne, orga, orgaPrest, handler)
        End Function

        ''' <summary>
        ''' Runs the unfiltered stored procedure with no parameters. Returns Nothing if the worker
        ''' gives back no DataTable, otherwise a filled collection.
        ''' </summary>
        Private Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance

            Dim col As TypeCotisationCollection = NewInstance()

            ' The handler is attached before GetDataTable so that events raised while reading and
            ' filling reach it, and it is detached after the fill.
            BaseDataEntityCollection(Of TypeCotisation).ConnectDataProcessingEvents(col, wkr, handler)

            Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TYPE_COTISATION_All")
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dt)
            End If

            BaseDataEntityCollection(Of TypeCotisation).DisconnectDataProcessingEvents(col, wkr, handler)

            Return col
        End Function

        ''' <summary>
        ''' Unlike the other filtered loaders, this one calls no specific procedure. It loads all
        ''' types through LoadAll and keeps those whose CodeCampagne equals the campaign's
        ''' Notation2Chiffres and whose CodeOrganisme equals the organisme's IdOrganisme.
        ''' </summary>
        Private Shared Function LoadCampagneOrga(ByVal campagne As Annee, ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            ' Both arguments are dereferenced in the filter, so a missing one is rejected up front
            ' with ArgumentNullException.
            If campagne Is Nothing Then Throw New ArgumentNullException("campagne")
            If orga Is Nothing Then Throw New ArgumentNullException("orga")

            Dim colTypeCotis As TypeCotisationCollection = LoadAll(handler)
            ' Passes on LoadAll's failure as Nothing rather than an empty collection.
            If colTypeCotis Is Nothing Then Return Nothing
            ' The handler was already attached and detached inside LoadAll, so the filtered copy
            ' built here has no handler wiring. If nothing matches, the result is an empty
            ' collection, not Nothing.
            Return NewInstance((From tycot As TypeCotisation In colTypeCotis Where tycot.CodeCampagne = campagne.Notation2Chiffres And tycot.CodeOrganisme = orga.IdOrganisme Select tycot))

        End Function

        Private Shared Function LoadCampagneEspece(ByVal cdEspece As String, ByVal campagne As Annee, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            If campagne Is Nothing Then Throw New ArgumentNullException("campagne")

            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance

            Dim col As TypeCotisationCollection = NewInstance()

            BaseDataEntityCollection(Of TypeCotisation).ConnectDataProcessingEvents(col, wkr, handler)

            ' Parameters are @CdCampagne, from Notation2Chiffres, and @Espece.
            Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TYPE_COTISATION_CampagneEspece", _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@CdCampagne", campagne.Notation2Chiffres), _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@Espece", cdEspece))
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dt)
            End If

            BaseDataEntityCollection(Of TypeCotisation).DisconnectDataProcessingEvents(col, wkr, handler)

            Return col
        End Function

        ''' <summary>
        ''' Campaign and organisme are both mandatory here, while cdEspece is passed through
        ''' unchecked.
        ''' </summary>
        Private Shared Function LoadCampagneEspeceOrga(ByVal cdEspece As String, ByVal campagne As Annee, ByVal orga As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            If campagne Is Nothing Then Throw New ArgumentNullException("campagne")
            If orga Is Nothing Then Throw New ArgumentNullException("orga")

            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance

            Dim col As TypeCotisationCollection = NewInstance()

            BaseDataEntityCollection(Of TypeCotisation).ConnectDataProcessingEvents(col, wkr, handler)

            ' Adds @CdOrganisme, from the organisme's IdOrganisme, to the campaign and species
            ' parameters.
            Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TYPE_COTISATION_CampagneEspeceOrganisme", _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@CdCampagne", campagne.Notation2Chiffres), _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@Espece", cdEspece), _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme))
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dt)
            End If

            BaseDataEntityCollection(Of TypeCotisation).DisconnectDataProcessingEvents(col, wkr, handler)

            Return col

        End Function

        ''' <summary>
        ''' The most general loader: only campaign and providing organisme are required. A missing
        ''' organisme is replaced by "%", and the species-less public overloads also send "%" for
        ''' cdEspece.
        ''' </summary>
        Private Shared Function LoadCampagneEspeceOrgaPrest(ByVal cdEspece As String, ByVal campagne As Annee, ByVal orga As Organisme, ByVal orgaPrest As Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeCotisationCollection
            If campagne Is Nothing Then Throw New ArgumentNullException("campagne")
            If orgaPrest Is Nothing Then Throw New ArgumentNullException("orgaPrest")


            ' cdorga holds the value sent as @CdOrganisme. It is either the organisme's
            ' IdOrganisme or "%" when no organisme was given.
            Dim cdorga As String
            Dim wkr As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            ' A Nothing organisme is allowed here, unlike in LoadCampagneEspeceOrga, which throws
            ' for it.
            If orga Is Nothing Then
                cdorga = "%"
            Else
                cdorga = orga.IdOrganisme
            End If
            Dim col As TypeCotisationCollection = NewInstance()

            BaseDataEntityCollection(Of TypeCotisation).ConnectDataProcessingEvents(col, wkr, handler)

            ' Four parameters are sent: @CdCampagne, @Espece, @CdOrganisme and @CdOrganismePrest,
            ' the last one taken from the providing organisme's IdOrganisme.
            Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_TYPE_COTISATION_CampagneEspeceOrganismePrest", _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@CdCampagne", campagne.Notation2Chiffres), _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@Espece", cdEspece), _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", cdorga), _
                                                       New Microsoft.Data.SqlClient.SqlParameter("@CdOrganismePrest", orgaPrest.IdOrganisme))
            ' As in the other loaders, a Nothing table turns the result into Nothing before the
            ' handler is detached.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, False, dt)
            End If

            BaseDataEntityCollection(Of TypeCotisation).DisconnectDataProcessingEvents(col, wkr, handler)

            Return col

        End Function
#End Region
    End Class
End Namespace
