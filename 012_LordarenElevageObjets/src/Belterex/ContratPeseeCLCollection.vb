' Holds the ContratPeseeCL entries for one herd, loaded from a stored procedure into a
' BaseDataEntityCollection. The four public Load overloads only check their argument and funnel
' into InternalLoad. InternalLoad creates the data worker and an empty collection, hooks the
' optional progress handler to both, fetches the table, fills the collection and then unhooks the
' handler. Instances are created only through NewInstance because the constructors are private.
Namespace Belterex

<Serializable()> _
Public NotInheritable Class ContratPeseeCLCollection
    Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of ContratPeseeCL)

#Region " Constructeurs "

    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.GetObjectData(info, context)
    End Sub


    Public Overloads Shared Function NewInstance() As ContratPeseeCLCollection
        Return New ContratPeseeCLCollection()
    End Function

    ''' <summary>
    ''' Wraps the result of a query, such as a Where over another collection, into a new collection
    ''' through InitializeCollection.
    ''' </summary>
    Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of ContratPeseeCL)) As ContratPeseeCLCollection
        Dim t As ContratPeseeCLCollection

        t = ContratPeseeCLCollection.NewInstance()
        t.InitializeCollection(queryResult)
        Return t
    End Function

#End Region

#Region " Logique métier "

    Public Overloads Shared Function Load(ByVal chept As Cheptel) As ContratPeseeCLCollection
        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            ' Nothing as handler means no progress events are relayed.
            Return ContratPeseeCLCollection.InternalLoad(chept.NumeroCheptel, Nothing)
        End If
    End Function

    Public Overloads Shared Function Load( _
    ByVal chept As Cheptel, _
    ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs) _
    ) As ContratPeseeCLCollection
        If (chept Is Nothing) Then
            Throw New ArgumentNullException("chept")
        Else
            Return ContratPeseeCLCollection.InternalLoad(chept.NumeroCheptel, handler)
        End If
    End Function

    Public Overloads Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As ContratPeseeCLCollection
        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            Return ContratPeseeCLCollection.InternalLoad(numeroCheptel, Nothing)
        End If
    End Function

    Public Overloads Shared Function Load( _
    ByVal numeroCheptel As IdentifiantCheptel, _
    ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs) _
    ) As ContratPeseeCLCollection
        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            Return ContratPeseeCLCollection.InternalLoad(numeroCheptel, handler)
        End If
    End Function

    Private Shared Function InternalLoad( _
    ByVal numeroCheptel As IdentifiantCheptel, _
    ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs) _
    ) As ContratPeseeCLCollection
        Dim dbWorker As Lordaren.Belterex.Data.BelterexDataWorker
        Dim t As ContratPeseeCLCollection
        Dim dt As DataTable

        ' The null check is repeated here because this is the common path of every overload.
        If (numeroCheptel Is Nothing) Then
            Throw New ArgumentNullException("numeroCheptel")
        Else
            dbWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance()
            t = ContratPeseeCLCollection.NewInstance()

            ' Events are connected before the query so the handler sees progress while
            ' GetDataTable runs. They are disconnected after the fill so the worker keeps no
            ' reference to the handler.
            GallaTor.Objets.Core.BaseDataEntityCollection(Of ContratPeseeCL).ConnectDataProcessingEvents(t, dbWorker, handler)


            ' The handler is passed to GetDataTable as well as connected above.
            dt = dbWorker.GetDataTable( _
            handler, _
            CommandType.StoredProcedure, _
            "belterex.sp_getcol_CL_CONTRAT_Cheptel", _
                New Microsoft.Data.SqlClient.SqlParameter("@Cheptel", numeroCheptel.Numero) _
            )

            ' A missing table gives Nothing to the caller, while any returned table, even one with
            ' no rows, goes to Fill.
            If dt Is Nothing Then
                t = Nothing
            Else
                t.Fill(True, dt)
            End If

            GallaTor.Objets.Core.BaseDataEntityCollection(Of ContratPeseeCL).DisconnectDataProcessingEvents(t, dbWorker, handler)

            Return t
        End If
    End Function

#End Region

End Class

End Namespace
