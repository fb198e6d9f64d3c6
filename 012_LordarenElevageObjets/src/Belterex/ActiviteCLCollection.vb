' Loads collections of CL agent activities for a sector, filtered in one of several ways: all
' activities of its controller, a date range, or a year-month string, each optionally narrowed by
' activity type. Every public Load checks its arguments, takes the controller number from the
' sector and forwards to the InternalLoad overload with the same filters. The handler argument is
' Nothing when the caller gives none. Each InternalLoad follows the same order: create a data
' worker and an empty collection, connect the progress events, run the stored procedure, fill the
' collection from the returned table, then disconnect the events. When no table comes back,
' Nothing is returned instead of an empty collection.
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.SqlServer
Imports Lordaren.Belterex.Data
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Belterex

    ''' <summary>
    ''' Strongly typed collection of ActiviteCL entities; construction goes through NewInstance or
    ''' Load.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ActiviteCLCollection
        Inherits BaseDataEntityCollection(Of ActiviteCL)

        ''' <summary>
        ''' Private, so instances come only from the shared factory methods.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Adds nothing to the base serialization.
        ''' </summary>
        <Security.SecurityCritical>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Shadows the base factory so that callers receive the concrete ActiviteCLCollection type.
        ''' </summary>
        Public Shared Shadows Function NewInstance() As ActiviteCLCollection
            Return New ActiviteCLCollection()
        End Function

        ''' <summary>
        ''' Wraps an existing sequence, such as a LINQ query over another collection, into a new
        ''' collection through InitializeCollection.
        ''' </summary>
        Public Shared Shadows Function NewInstance(queryResult As IEnumerable(Of ActiviteCL)) As ActiviteCLCollection
            Dim col = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        ''' <summary>
        ''' Uses only the sector's controller number; the sector object itself is not passed on.
        ''' </summary>
        Public Shared Function Load(sect As Secteur) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            Return InternalLoad(sect.NumeroControleur, Nothing)
        End Function

        ''' <summary>
        ''' The handler is forwarded both to the event wiring and to GetDataTable, so the caller can
        ''' follow the processing of the query.
        ''' </summary>
        Public Shared Function Load(sect As Secteur, handler As System.EventHandler(Of DataProcessingEventArgs)) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            Return InternalLoad(sect.NumeroControleur, handler)
        End Function

        Public Shared Function Load(sect As Secteur, dtDebut As Date, dtFin As Date) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            ' A Date cannot be Nothing, so this compares with the default Date value, 01/01/0001
            ' 00:00:00. Passing that value is rejected with ArgumentNullException; any other date,
            ' including an end earlier than the start, is accepted.
            If dtDebut = Nothing Then Throw New ArgumentNullException("dtDebut")
            If dtFin = Nothing Then Throw New ArgumentNullException("dtFin")
            Return InternalLoad(sect.NumeroControleur, dtDebut, dtFin, Nothing)
        End Function

        Public Shared Function Load(sect As Secteur, dtDebut As Date, dtFin As Date, handler As System.EventHandler(Of DataProcessingEventArgs)) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            If dtDebut = Nothing Then Throw New ArgumentNullException("dtDebut")
            If dtFin = Nothing Then Throw New ArgumentNullException("dtFin")
            Return InternalLoad(sect.NumeroControleur, dtDebut, dtFin, handler)
        End Function

        ''' <summary>
        ''' Adds an activity-type filter to the date range. The type string is passed unchecked, so
        ''' Nothing or empty values go to the database as they are.
        ''' </summary>
        Public Shared Function Load(sect As Secteur, dtDebut As Date, dtFin As Date, typeActivite As String) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            If dtDebut = Nothing Then Throw New ArgumentNullException("dtDebut")
            If dtFin = Nothing Then Throw New ArgumentNullException("dtFin")
            Return InternalLoad(sect.NumeroControleur, dtDebut, dtFin, typeActivite, Nothing)
        End Function

        Public Shared Function Load(sect As Secteur, dtDebut As Date, dtFin As Date, typeActivite As String, handler As System.EventHandler(Of DataProcessingEventArgs)) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            If dtDebut = Nothing Then Throw New ArgumentNullException("dtDebut")
            If dtFin = Nothing Then Throw New ArgumentNullException("dtFin")
            Return InternalLoad(sect.NumeroControleur, dtDebut, dtFin, typeActivite, handler)
        End Function

        ''' <summary>
        ''' The year-month string is passed unchecked and must match the format the stored procedure
        ''' expects; no date validation happens here.
        ''' </summary>
        Public Shared Function Load(sect As Secteur, anneeMois As String) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            Return InternalLoad(sect.NumeroControleur, anneeMois, Nothing)
        End Function

        Public Shared Function Load(sect As Secteur, anneeMois As String, handler As System.EventHandler(Of DataProcessingEventArgs)) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            Return InternalLoad(sect.NumeroControleur, anneeMois, handler)
        End Function

        ''' <summary>
        ''' Combines the year-month and type filters.
        ''' </summary>
        Public Shared Function Load(sect As Secteur, anneeMois As String, typeActivite As String) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            Return InternalLoad(sect.NumeroControleur, anneeMois, typeActivite, Nothing)
        End Function

        Public Shared Function Load(sect As Secteur, anneeMois As String, typeActivite As String, handler As System.EventHandler(Of DataProcessingEventArgs)) As ActiviteCLCollection
            If sect Is Nothing Then Throw New ArgumentNullException("sect")
            Return InternalLoad(sect.NumeroControleur, anneeMois, typeActivite, handler)
        End Function

        ''' <summary>
        ''' Méthode interne de chargement
        ''' </summary>
        Private Shared Function InternalLoad(ByVal numeroControleur As String,
                                             ByVal handler As System.EventHandler(Of DataProcessingEventArgs)) _
                                             As ActiviteCLCollection

            ' Selects every activity of one controller through
            ' belterex.sp_getcol_CL_ACTIVITE_Controleur.
            Dim dw = BelterexDataWorker.NewInstance()
            Dim col = NewInstance()
            ' Events are connected before the query so that the handler sees progress raised
            ' during GetDataTable.
            ConnectDataProcessingEvents(col, dw, handler)
            Dim dt = dw.GetDataTable(handler,
                                     CommandType.StoredProcedure,
                                     "belterex.sp_getcol_CL_ACTIVITE_Controleur",
                                     New SqlClient.SqlParameter("@Controleur", numeroControleur))
            ' A Nothing table makes the method return Nothing, so callers must distinguish that
            ' from an empty collection.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If
            ' Undoes the wiring of ConnectDataProcessingEvents so that the data worker keeps no
            ' handler attached after the load.
            DisconnectDataProcessingEvents(col, dw, handler)

            Return col

        End Function

        ''' <summary>
        ''' Méthode interne de chargement
        ''' </summary>
        Private Shared Function InternalLoad(ByVal numeroControleur As String,
                                             ByVal dtDebut As Date,
                                             ByVal dtFin As Date,
                                             ByVal handler As System.EventHandler(Of DataProcessingEventArgs)) _
                                             As ActiviteCLCollection

            ' Activities of one controller between dtDebut and dtFin, through
            ' belterex.sp_getcol_CL_ACTIVITE_ControleurPeriode.
            Dim dw = BelterexDataWorker.NewInstance()
            Dim col = NewInstance()
            ConnectDataProcessingEvents(col, dw, handler)
            Dim dt = dw.GetDataTable(handler,
                                     CommandType.StoredProcedure,
                                     "belterex.sp_getcol_CL_ACTIVITE_ControleurPeriode",
                                     New SqlClient.SqlParameter("@Controleur", numeroControleur),
                                     New SqlClient.SqlParameter("@DtDebut", dtDebut),
                                     New SqlClient.SqlParameter("@DtFin", dtFin))
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(col, dw, handler)

            Return col

        End Function

        ''' <summary>
        ''' Méthode interne de chargement
        ''' </summary>
        Private Shared Function InternalLoad(ByVal numeroControleur As String,
                                             ByVal dtDebut As Date,
                                             ByVal dtFin As Date,
                                             ByVal typeActivite As String,
                                             ByVal handler As System.EventHandler(Of DataProcessingEventArgs)) _
                                             As ActiviteCLCollection

            ' Same sequence as the period overload, calling
            ' belterex.sp_getcol_CL_ACTIVITE_ControleurPeriodeType with @Type added to the
            ' controller and date parameters.
            Dim dw = BelterexDataWorker.NewInstance()
            Dim col = NewInstance()
            ConnectDataProcessingEvents(col, dw, handler)
            Dim dt = dw.GetDataTable(handler,
                                     CommandType.StoredProcedure,
                                     "belterex.sp_getcol_CL_ACTIVITE_ControleurPeriodeType",
                                     New SqlClient.SqlParameter("@Controleur", numeroControleur),
                                     New SqlClient.SqlParameter("@DtDebut", dtDebut),
                                     New SqlClient.SqlParameter("@DtFin", dtFin),
                                     New SqlClient.SqlParameter("@Type", typeActivite))
            ' A Nothing table again yields a Nothing result, not an empty collection.
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(col, dw, handler)

            Return col

        End Function

        ''' <summary>
        ''' Méthode interne de chargement
        ''' </summary>
        Private Shared Function InternalLoad(ByVal numeroControleur As String,
                                             ByVal anneeMois As String,
                                             ByVal handler As System.EventHandler(Of DataProcessingEventArgs)) _
                                             As ActiviteCLCollection

            ' Activities of one controller for one year-month string, through
            ' belterex.sp_getcol_CL_ACTIVITE_ControleurAnneeMois.
            Dim dw = BelterexDataWorker.NewInstance()
            Dim col = NewInstance()
            ConnectDataProcessingEvents(col, dw, handler)
            Dim dt = dw.GetDataTable(handler,
                                     CommandType.StoredProcedure,
                                     "belterex.sp_getcol_CL_ACTIVITE_ControleurAnneeMois",
                                     New SqlClient.SqlParameter("@Controleur", numeroControleur),
                                     New SqlClient.SqlParameter("@AnneeMois", anneeMois))
            If dt Is Nothing Then
                col = Nothing
            Else
                col.Fill(True, dt)
            End If
            DisconnectDataProcessingEvents(col, dw, handler)

            Return col

        End Function

        ''' <summary>
        ''' Méthode interne de chargement
        ''' </summary>
        Private Shared Function InternalLoad(ByVal numeroControleur As String,
                                             ByVal anneeMois As String,
                                             ByVal typeActivite As String,
                                             ByVal handler As System.EventHandler(Of DataProcessingEventArgs)) _
                                             As ActiviteCLCollection

            ' Same sequence as the year-month overload, calling
            ' belterex.sp_getcol_CL_ACTIVITE_ControleurAnneeMoisType with @Type added to the
            ' controller and year-month parameters.
            Dim dw = BelterexDataWorker.NewInstance()
            Dim col = NewInstance()
            ConnectDataProcessingEvents(col, dw, handler)
            Dim dt = dw.GetDataTable(handler,
                                     CommandType.StoredProcedure,
                                     "belterex.sp_getcol_CL_ACTIVITE_ControleurAnneeMoisType",
                                     New SqlClient.SqlParameter("@Controleur", numeroControleur),
                                     New SqlClient.SqlParameter("@AnneeMois", anneeMois),
                                     New SqlClient.SqlParameter("@Type", typeActivite))
            If dt Is Nothing Then
                col = Nothing
            Else
                ' Each row of the table becomes one ActiviteCL in the collection.
                col.Fill(True, dt)
            End If
            ' Disconnection runs only after both the query and the fill have finished.
            DisconnectDataProcessingEvents(col, dw, handler)

            Return col

        End Function

    End Class

End Namespace
