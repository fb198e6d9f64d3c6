' Loads the head-count entries of one herd from the stats.sp_getcol_EFF_PAR_CATEGORIE stored
' procedure into a collection of Effectif items. Each public Load overload checks its argument for
' Nothing and passes the herd number and an optional progress handler to InternalLoad.
' InternalLoad is the only member here that queries the data worker. Outside the class and
' serialization, instances come from NewInstance, since the constructors are private. The
' serialization constructor and GetObjectData defer entirely to the base class.
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.Statistiques
<Serializable()> _
Public NotInheritable Class EffectifCollection
    Inherits BaseEdeUpdatableDataEntityCollection(Of Effectif)


    Private Sub New()
        MyBase.New()
    End Sub


#Region " Code de la sérialisation "

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
#End Region


    ''' <summary>
    ''' Returns an empty collection, which both InternalLoad and the IEnumerable overload start
    ''' from.
    ''' </summary>
    Public Shared Function NewInstance() As EffectifCollection

        Return New EffectifCollection()

    End Function

    ''' <summary />
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Effectif)) As EffectifCollection

        Dim resultEntity As EffectifCollection = NewInstance()
        resultEntity.InitializeCollection(queryResult)
        return resultEntity

    End Function


    ''' <summary>
    ''' The Cheptel overloads only read its NumeroCheptel, so loading from a herd object and loading
    ''' from its identifier run the same query.
    ''' </summary>
    Public Shared Function Load(ByVal chept As Belterex.Cheptel) As EffectifCollection

        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        return InternalLoad(chept.NumeroCheptel, Nothing)

    End Function

    Public Shared Function Load(ByVal chept As Belterex.Cheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EffectifCollection

        If chept Is Nothing Then
            Throw New ArgumentNullException("chept")
        End If
        return InternalLoad(chept.NumeroCheptel, handler)

    End Function

    Public Shared Function Load(ByVal numeroCheptel As Belterex.IdentifiantCheptel) As EffectifCollection

        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        return InternalLoad(numeroCheptel, nothing)

    End Function

    Public Shared Function Load(ByVal numeroCheptel As Belterex.IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EffectifCollection

        If numeroCheptel Is Nothing Then
            Throw New ArgumentNullException("numeroCheptel")
        End If
        return InternalLoad(numeroCheptel, handler)

    End Function

    Private Shared Function InternalLoad(ByVal numeroCheptel As Belterex.IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EffectifCollection

        Dim dal As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
        Dim resultCollection As EffectifCollection = NewInstance()
        ' Wires the optional handler between the collection and the data worker for the duration
        ' of the query. The matching Disconnect call below runs before the method returns.
        ConnectDataProcessingEvents(resultCollection, dal, handler)

        Dim query As New SqlParameter("@NumCheptel", numeroCheptel.Numero)

        Dim dt As DataTable = dal.GetDataTable(handler, CommandType.StoredProcedure, "stats.sp_getcol_EFF_PAR_CATEGORIE", query)
        ' A Nothing table makes the method return Nothing rather than an empty collection, so
        ' callers must test the result.
        If dt Is Nothing Then
            resultCollection = Nothing
        Else
            resultCollection.Fill(True, dt)
        End If

        DisconnectDataProcessingEvents(resultCollection, dal, handler)

        Return resultCollection

    End Function

End Class
End Namespace
