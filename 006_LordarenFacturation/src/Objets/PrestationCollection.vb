' Loads Prestation objects from stored procedures into a typed collection and lets that collection
' be serialized. The public Shared Load overloads check their arguments and hand off to private
' loaders, choosing by whether they get an Organisme, a CategoriePrestation or an Organisme plus a
' date, and optionally a typeSpecial filter. Each loader follows the same sequence: create a
' worker, create an empty collection, hook up processing events, run one stored procedure into a
' DataTable, fill the collection, unhook the events, and return the collection. A loader returns
' Nothing instead of a collection when no table comes back.
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Objets

    ''' <summary>
    ''' Sealed, and both constructors are private, so instances come only from NewInstance, the Load
    ''' overloads or deserialization.
    ''' </summary>
    <Serializable()> Public NotInheritable Class PrestationCollection
        Inherits BaseUpdatableDataEntityCollection(Of Prestation)

        Private Sub New()

            MyBase.New()

        End Sub 'New

        ''' <summary>
        ''' The base class uses this worker for updates. Each read of the property builds a new
        ''' worker, so nothing is shared between calls or with the workers the loaders create.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property 'UpdateDataWorker

        ''' <summary>
        ''' Adds no state of its own: the collection holds only what the base class writes, so the
        ''' private deserialization constructor can hand straight back to the base.
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub 'GetObjectData

        ''' <summary>
        ''' Serialization calls this constructor by its signature. It must stay even though no code
        ''' here calls it.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub 'New


#Region " Shared methods "

        Public Shared Function NewInstance() As PrestationCollection

            Return New PrestationCollection

        End Function 'NewInstance

        ''' <summary>
        ''' Fills a new collection from items the caller already has, such as a LINQ query result,
        ''' without going to the database.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Prestation)) As PrestationCollection

            Dim _newCollection As PrestationCollection = NewInstance()
            _newCollection.InitializeCollection(queryResult)

            Return _newCollection

        End Function


        ''' <summary>
        ''' Both parameterless-filter overloads go to LoadAll. The handler is optional, and Nothing
        ''' means no caller callback is attached.
        ''' </summary>
        Public Shared Function Load() As PrestationCollection

            Return LoadAll(Nothing)

        End Function

        Public Shared Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection

            Return LoadAll(handler)

        End Function

        ''' <summary>
        ''' Every overload that takes an Organisme or CategoriePrestation rejects Nothing before any
        ''' worker is created, because the loaders read its identifier fields without checking.
        ''' typeSpecial is passed through as given and is not checked here.
        ''' </summary>
        Public Shared Function Load(ByVal orga As Organisme) As PrestationCollection
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))

            Return LoadOrganisme(orga, Nothing)

        End Function

        Public Shared Function Load(ByVal orga As Organisme, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))

            Return LoadOrganisme(orga, handler)

        End Function

        Public Shared Function Load(ByVal orga As Organisme, ByVal typeSpecial As String) As PrestationCollection
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))

            Return LoadOrganisme(orga, typeSpecial, Nothing)

        End Function

        Public Shared Function Load(ByVal orga As Organisme, ByVal typeSpecial As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))

            Return LoadOrganisme(orga, typeSpecial, handler)

        End Function

        ''' <summary>
        ''' Category loads take the organisme code from the category itself (cat.CodeOrganisme), so
        ''' the caller does not pass a separate Organisme.
        ''' </summary>
        Public Shared Function Load(ByVal cat As CategoriePrestation) As PrestationCollection
            If cat Is Nothing Then Throw New ArgumentNullException(NameOf(cat))

            Return LoadCategorie(cat, Nothing)

        End Function

        Public Shared Function Load(ByVal cat As CategoriePrestation, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection
            If cat Is Nothing Then Throw New ArgumentNullException(NameOf(cat))

            Return LoadCategorie(cat, handler)

        End Function

        Public Shared Function Load(ByVal cat As CategoriePrestation, ByVal typeSpecial As String) As PrestationCollection
            If cat Is Nothing Then Throw New ArgumentNullException(NameOf(cat))

            Return LoadCategorie(cat, typeSpecial, Nothing)

        End Function

        Public Shared Function Load(ByVal cat As CategoriePrestation, ByVal typeSpecial As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection
            If cat Is Nothing Then Throw New ArgumentNullException(NameOf(cat))

            Return LoadCategorie(cat, typeSpecial, handler)
        End Function

        ''' <summary>
        ''' In Visual Basic, comparing a Date to Nothing tests it against the default Date value. A
        ''' dtActif that was never assigned is therefore rejected here as if it were null, while any
        ''' other date goes through.
        ''' </summary>
        Public Shared Function Load(ByVal orga As Organisme, ByVal dtActif As Date) As PrestationCollection
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))
            If dtActif = Nothing Then Throw New ArgumentNullException(NameOf(dtActif))

            Return LoadOrganismeDt(orga, dtActif, Nothing)

        End Function

        Public Shared Function Load(ByVal orga As Organisme, ByVal dtActif As Date, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))
            If dtActif = Nothing Then Throw New ArgumentNullException(NameOf(dtActif))

            Return LoadOrganismeDt(orga, dtActif, handler)

        End Function

        Public Shared Function Load(ByVal orga As Organisme, ByVal dtActif As Date, ByVal typeSpecial As String) As PrestationCollection
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))
            If dtActif = Nothing Then Throw New ArgumentNullException(NameOf(dtActif))

            Return LoadOrganismeDt(orga, dtActif, typeSpecial, Nothing)

        End Function

        Public Shared Function Load(ByVal orga As Organisme, ByVal dtActif As Date, ByVal typeSpecial As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))
            If dtActif = Nothing Then Throw New ArgumentNullException(NameOf(dtActif))

            Return LoadOrganismeDt(orga, dtActif, typeSpecial, handler)

        End Function


        ''' <summary>
        ''' This is the pattern every private loader uses. The handler is both connected to the
        ''' worker's processing events and passed to GetDataTable, so the caller hears about
        ''' progress while the query runs.
        ''' </summary>
        Private Shared Function LoadAll(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection

            Dim _worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance

            Dim _newCollection As PrestationCollection = NewInstance()

            ' The events must be connected before GetDataTable, or the events raised during the
            ' query would not reach the collection and handler.
            ConnectDataProcessingEvents(_newCollection, _worker, handler)

            Dim dt As DataTable = _worker.GetDataTable(handler, _
             CommandType.StoredProcedure, _
             "dbo.sp_getcol_FAC_PRESTATIONS_All")

            ' When no table comes back, the caller receives Nothing rather than an empty
            ' collection, so callers of Load must check for Nothing before using the result.
            If dt Is Nothing Then
                _newCollection = Nothing
            Else
                ' Fills the collection from every row of the table. The two Boolean flags are the
                ' same in all loaders here.
                _newCollection.Fill(True, False, dt)
            End If

            ' Runs in both branches, so it is reached with a Nothing collection when no table came
            ' back. If GetDataTable throws, the exception goes straight to the caller and this
            ' step does not run.
            DisconnectDataProcessingEvents(_newCollection, _worker, handler)

            Return _newCollection

        End Function 'LoadAll

        Private Shared Function LoadOrganisme(ByVal orga As Organisme, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection

            Dim _worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance

            Dim _newCollection As PrestationCollection = NewInstance()

            ConnectDataProcessingEvents(_newCollection, _worker, handler)

            Dim dt As DataTable = _worker.GetDataTable(handler, _
             CommandType.StoredProcedure, _
             "dbo.sp_getcol_FAC_PRESTATIONS_Organisme", _
             New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme))

            If dt Is Nothing Then
                _newCollection = Nothing
            Else
                _newCollection.Fill(True, False, dt)
            End If

            DisconnectDataProcessingEvents(_newCollection, _worker, handler)

            Return _newCollection

        End Function 'LoadOrganisme

        ''' <summary>
        ''' The overload with typeSpecial uses a separate procedure name rather than an optional
        ''' parameter, so each filter combination maps to its own stored procedure.
        ''' </summary>
        Private Shared Function LoadOrganisme(ByVal orga As Organisme, ByVal typeSpecial As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection

            Dim _worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance

            Dim _newCollection As PrestationCollection = NewInstance()

            ConnectDataProcessingEvents(_newCollection, _worker, handler)

            Dim dt As DataTable = _worker.GetDataTable(handler, _
             CommandType.StoredProcedure, _
             "dbo.sp_getcol_FAC_PRESTATIONS_OrganismeTypeSpecial", _
             New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme), _
             New Microsoft.Data.SqlClient.SqlParameter("@TypeSpecial", typeSpecial))

            If dt Is Nothing Then
                _newCollection = Nothing
            Else
                _newCollection.Fill(True, False, dt)
            End If

            DisconnectDataProcessingEvents(_newCollection, _worker, handler)

            Return _newCollection

        End Function 'LoadOrganisme

        ''' <summary>
        ''' Category filter: two parameters, both read from cat, so a category from another
        ''' organisme queries that organisme's rows.
        ''' </summary>
        Private Shared Function LoadCategorie(ByVal cat As CategoriePrestation, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection

            Dim _worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance

            Dim _newCollection As PrestationCollection = NewInstance()

            ConnectDataProcessingEvents(_newCollection, _worker, handler)

            Dim dt As DataTable = _worker.GetDataTable(handler, _
             CommandType.StoredProcedure, _
             "dbo.sp_getcol_FAC_PRESTATIONS_OrganismeCategorie", _
             New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", cat.CodeOrganisme), _
             New Microsoft.Data.SqlClient.SqlParameter("@CdCategorie", cat.IdCategorie))

            If dt Is Nothing Then
                _newCollection = Nothing
            Else
                _newCollection.Fill(True, False, dt)
            End If

            DisconnectDataProcessingEvents(_newCollection, _worker, handler)

            Return _newCollection

        End Function 'LoadCategorie

        Private Shared Function LoadCategorie(ByVal cat As CategoriePrestation, ByVal typeSpecial As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection

            Dim _worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance

            Dim _newCollection As PrestationCollection = NewInstance()

            ConnectDataProcessingEvents(_newCollection, _worker, handler)

            Dim dt As DataTable = _worker.GetDataTable(handler, _
             CommandType.StoredProcedure, _
             "dbo.sp_getcol_FAC_PRESTATIONS_OrganismeCategorieTypeSpecial", _
             New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", cat.CodeOrganisme), _
             New Microsoft.Data.SqlClient.SqlParameter("@CdCategorie", cat.IdCategorie), _
             New Microsoft.Data.SqlClient.SqlParameter("@TypeSpecial", typeSpecial))

            If dt Is Nothing Then
                _newCollection = Nothing
            Else
                _newCollection.Fill(True, False, dt)
            End If

            DisconnectDataProcessingEvents(_newCollection, _worker, handler)

            Return _newCollection

        End Function 'LoadCategorie


        Private Shared Function LoadOrganismeDt(ByVal orga As Organisme, ByVal dtActif As Date, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection

            Dim _worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance

            Dim _newCollection As PrestationCollection = NewInstance()

            ConnectDataProcessingEvents(_newCollection, _worker, handler)

            ' Parameters are named, so @Dt coming before @CdOrganisme in this list only matters if
            ' the worker binds by position. Keep the names matching the procedure when adding
            ' more.
            Dim dt As DataTable = _worker.GetDataTable(handler, _
             CommandType.StoredProcedure, _
             "dbo.sp_getcol_FAC_PRESTATIONS_OrganismeDate", _
             New Microsoft.Data.SqlClient.SqlParameter("@Dt", dtActif), _
             New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme))

            If dt Is Nothing Then
                _newCollection = Nothing
            Else
                _newCollection.Fill(True, False, dt)
            End If

            DisconnectDataProcessingEvents(_newCollection, _worker, handler)

            Return _newCollection

        End Function 'LoadOrganismeDt

        ''' <summary>
        ''' Date-scoped load with the typeSpecial filter as well. It sends three named parameters to
        ''' the OrganismeDateTypeSpecial procedure.
        ''' </summary>
        Private Shared Function LoadOrganismeDt(ByVal orga As Organisme, ByVal dtActif As Date, ByVal typeSpecial As String, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As PrestationCollection

            Dim _worker As Lordaren.InterServices.Data.InterServicesDataWorker = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance

            Dim _newCollection As PrestationCollection = NewInstance()

            ConnectDataProcessingEvents(_newCollection, _worker, handler)

            Dim dt As DataTable = _worker.GetDataTable(handler, _
             CommandType.StoredProcedure, _
             "dbo.sp_getcol_FAC_PRESTATIONS_OrganismeDateTypeSpecial", _
             New Microsoft.Data.SqlClient.SqlParameter("@Dt", dtActif), _
             New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme), _
             New Microsoft.Data.SqlClient.SqlParameter("@TypeSpecial", typeSpecial))

            ' Same Nothing-on-no-table rule as the other loaders. Any change to this result
            ' handling should be made in all six loaders so the Load overloads keep behaving the
            ' same way.
            If dt Is Nothing Then
                _newCollection = Nothing
            Else
                _newCollection.Fill(True, False, dt)
            End If

            DisconnectDataProcessingEvents(_newCollection, _worker, handler)

            Return _newCollection

        End Function 'LoadOrganismeDt


#End Region

    End Class 'PrestationCollection

End Namespace 'Objets
