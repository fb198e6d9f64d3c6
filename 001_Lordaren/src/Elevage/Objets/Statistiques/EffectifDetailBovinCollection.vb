' Loads all bovine detail lines of one computed head count through
' stats.sp_getcol_EFF_PAR_CATEGORIE_DETAIL, keyed by the Effectif's IdEffectif. Both Load
' overloads delegate to InternalLoad. InternalLoad checks the argument, attaches the optional
' progress handler, fills a new collection from the returned table and detaches the handler.
' Outside the class, construction goes through NewInstance, the constructors being private.
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.Statistiques
<Serializable()> _
Public NotInheritable Class EffectifDetailBovinCollection
    Inherits BaseEdeUpdatableDataEntityCollection(Of EffectifDetailBovin)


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


    Public Shared Function NewInstance() As EffectifDetailBovinCollection

        Return New EffectifDetailBovinCollection()

    End Function

    ''' <summary />
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EffectifDetailBovin)) As EffectifDetailBovinCollection

        ' Starts from an empty instance and fills it from an already materialized sequence instead
        ' of the database.
        Dim resultEntity As EffectifDetailBovinCollection = NewInstance()
        resultEntity.InitializeCollection(queryResult)
        Return resultEntity

    End Function


    ''' <summary>
    ''' Unlike EffectifCollection, the Nothing check lives in InternalLoad, so both overloads share
    ''' it.
    ''' </summary>
    Public Shared Function Load(ByVal eff As Effectif) As EffectifDetailBovinCollection

        Return InternalLoad(eff, Nothing)

    End Function

    Public Shared Function Load(ByVal eff As Effectif, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EffectifDetailBovinCollection

        Return InternalLoad(eff, handler)

    End Function

    Private Shared Function InternalLoad(ByVal eff As Effectif, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EffectifDetailBovinCollection

        If eff Is Nothing Then
            Throw New ArgumentNullException("eff")
        End If

        Dim dal As Data.EdeDataWorker = Data.EdeDataWorker.NewInstance()
        Dim resultCollection As EffectifDetailBovinCollection = NewInstance()
        ConnectDataProcessingEvents(resultCollection, dal, handler)

        ' IdEffectif is passed as @CdEffectif, the same column EffectifDetailBovin reads into
        ' CodeEffectif.
        Dim query As New SqlParameter("@CdEffectif", eff.IdEffectif)

        Dim dt As DataTable = dal.GetDataTable(handler, CommandType.StoredProcedure, "stats.sp_getcol_EFF_PAR_CATEGORIE_DETAIL", query)
        ' A Nothing table yields a Nothing result rather than an empty collection, so callers must
        ' test for it.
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
