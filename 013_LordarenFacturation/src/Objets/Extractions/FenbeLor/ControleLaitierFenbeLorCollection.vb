' Loads the ControleLaitierFenbeLor billing items for one period. A stored procedure returns
' contract rows, which are grouped by cheptel number. Each group becomes one item once its
' UniteLaitiere and its Cheptel (for the period's end date) are found. The public Load overloads
' only check their required arguments and then delegate to LoadPeriode. Progress events are
' relayed to the caller's handler by connecting them before the query and the fill loop and
' disconnecting them afterwards. Cheptels with missing reference data are reported to the user and
' left out, so the result can hold fewer items than groups.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Objets.Extractions.FenbeLor
''' <summary>
''' Serializable collection whose constructors are private, so callers obtain instances only through
''' NewInstance or Load.
''' </summary>
<Serializable()> _
Public NotInheritable Class ControleLaitierFenbeLorCollection
    Inherits BaseDataEntityCollection(Of ControleLaitierFenbeLor)

#Region " Constructeurs "

    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                    ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                       ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Méthodes Statiques "

    Public Shared Function NewInstance() As ControleLaitierFenbeLorCollection
        Return New ControleLaitierFenbeLorCollection()
    End Function
    ''' <summary>
    ''' Builds an empty collection and hands the whole sequence to the base InitializeCollection.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of ControleLaitierFenbeLor)) As ControleLaitierFenbeLorCollection
        Dim newObject As ControleLaitierFenbeLorCollection = ControleLaitierFenbeLorCollection.NewInstance()
        newObject.InitializeCollection(queryResult)
        Return newObject
    End Function

    ''' <summary>
    ''' Same as the overload below, with no progress handler. Only an and prest are checked for
    ''' Nothing; departement, periode and the dates pass through unchecked.
    ''' </summary>
    Public Shared Function Load(ByVal an As Annee, _
                                ByVal prest As Lordaren.Facturation.Objets.Prestation, _
                                ByVal departement As Departement, _
                                ByVal nbMax As Integer, _
                                ByVal periode As String, _
                                ByVal dtDebPeriode As Date, _
                                ByVal dtFinPeriode As Date, _
                                ByVal facturationSpeciale As Boolean) As ControleLaitierFenbeLorCollection
        If an Is Nothing Then Throw New ArgumentNullException("an")
        If prest Is Nothing Then Throw New ArgumentNullException("prest")

        Return ControleLaitierFenbeLorCollection.LoadPeriode(an, prest, departement, nbMax, periode, dtDebPeriode, dtFinPeriode, facturationSpeciale, Nothing)
    End Function
    ''' <summary>
    ''' The handler may be Nothing, as the overload above shows. It receives the data processing
    ''' events of both the query and the fill loop.
    ''' </summary>
    Public Shared Function Load(ByVal an As Annee, _
                                ByVal prest As Lordaren.Facturation.Objets.Prestation, _
                                ByVal departement As Departement, _
                                ByVal nbMax As Integer, _
                                ByVal periode As String, _
                                ByVal dtDebPeriode As Date, _
                                ByVal dtFinPeriode As Date, _
                                ByVal facturationSpeciale As Boolean, _
                                ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ControleLaitierFenbeLorCollection
        If an Is Nothing Then Throw New ArgumentNullException("an")
        If prest Is Nothing Then Throw New ArgumentNullException("prest")

        Return ControleLaitierFenbeLorCollection.LoadPeriode(an, prest, departement, nbMax, periode, dtDebPeriode, dtFinPeriode, facturationSpeciale, handler)
    End Function

    ''' <summary>
    ''' Returns Nothing when the query yields no table and an empty collection when the table holds
    ''' no contract. Otherwise it returns one item per cheptel whose reference data could be loaded.
    ''' </summary>
    Private Shared Function LoadPeriode(ByVal an As Annee, _
                                       ByVal prest As Lordaren.Facturation.Objets.Prestation, _
                                       ByVal departement As Departement, _
                                       ByVal nbMax As Integer, _
                                       ByVal periode As String, _
                                       ByVal dtDebPeriode As Date, _
                                       ByVal dtFinPeriode As Date, _
                                       ByVal facturationSpeciale As Boolean, _
                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ControleLaitierFenbeLorCollection
        ' Only DalteRio and Haut_Rhin narrow the search. Every other department sends the same "%"
        ' value.
        Dim searchDept As String
        If departement = Departement.DalteRio Then
            searchDept = "67%"
        ElseIf departement = Departement.Haut_Rhin Then
            searchDept = "68%"
        Else
            searchDept = "%"
        End If

        ' This first collection only carries the worker's progress events to handler during the
        ' query; it is replaced before any item is added.
        Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
        Dim collection As ControleLaitierFenbeLorCollection = ControleLaitierFenbeLorCollection.NewInstance
        ConnectDataProcessingEvents(collection, dw, handler)

        ' @Periode joins the year's four-digit notation with periode, while @CdAnnee uses the
        ' two-digit notation; nbMax goes in as @MaxElev.
        Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_extract_cheptel_for_Controle_Laitier_Quarelia", _
                                             New SqlParameter("@CdAnnee", an.Notation2Chiffres), _
                                             New SqlParameter("@CdPrestation", prest.IdPrestation), _
                                             New SqlParameter("@Departement", searchDept), _
                                             New SqlParameter("@MaxElev", nbMax), _
                                             New SqlParameter("@Periode", an.Notation4Chiffres & periode), _
                                             New SqlParameter("@DtDebPeriode", dtDebPeriode), _
                                             New SqlParameter("@DtFinPeriode", dtFinPeriode))

        DisconnectDataProcessingEvents(collection, dw, handler)

        ' A missing table gives Nothing here, whereas a table without contracts gives an empty
        ' collection below.
        If dt Is Nothing Then
            Return Nothing
        End If

        Dim listeCdeLait As ContratPeseeCLCollection = ContratPeseeCLCollection.NewInstance()
        listeCdeLait.Fill(True, dt)

        If listeCdeLait Is Nothing OrElse listeCdeLait.Count = 0 Then
            Return New ControleLaitierFenbeLorCollection()
        End If

        ' Classement des Cheptels par numéro
        Dim dicoCheptels As New Dictionary(Of IdentifiantCheptel, List(Of ContratPeseeCL))

        ' Contracts sharing a NumeroCheptel end up in one list, in table order. For example, rows
        ' for cheptels A, A and B give two keys, holding two contracts and one contract.
        For Each cde As ContratPeseeCL In listeCdeLait
            Dim noCheptel As IdentifiantCheptel = cde.NumeroCheptel
            If dicoCheptels.ContainsKey(noCheptel) = True Then
                dicoCheptels(noCheptel).Add(cde)
            Else
                dicoCheptels.Add(noCheptel, New List(Of ContratPeseeCL))
                dicoCheptels(noCheptel).Add(cde)
            End If
        Next

        ' A fresh collection receives the items. Its events are reconnected without the data
        ' worker, because the query is finished.
        collection = New ControleLaitierFenbeLorCollection()
        ConnectDataProcessingEvents(collection, handler)
        Dim idx As Integer = 0
        ' The same Guid and the total group count go to every Fill call of this load, along with
        ' the position idx.
        Dim batchGuid As Guid = Guid.NewGuid
        For Each kvp As KeyValuePair(Of IdentifiantCheptel, List(Of ContratPeseeCL)) In dicoCheptels
            Dim ul As UniteLaitiere = UniteLaitiere.Load(kvp.Key)
            ' The Cheptel is looked up for dtFinPeriode, the date the second message reports when
            ' it is missing.
            Dim ch As Cheptel = Cheptel.Load(kvp.Key, dtFinPeriode)

            ' A missing UniteLaitiere or Cheptel shows a critical message and skips that cheptel
            ' without stopping the loop.
            If ul Is Nothing Then
                UserMessage.MessageCritical("Incohérence de données dans l'InfoCentre", _
                    "Aucun enregistrement (Vue CL_UL) n'a été trouvé pour le cheptel {0}." & Environment.NewLine & _
                    "Le chargement de la facturation de ce cheptel va être ignoré.", kvp.Key)
            ElseIf ch Is Nothing Then
                UserMessage.MessageCritical("Incohérence de données dans l'InfoCentre", _
                    "Aucun enregistrement (Table TIERS) à la date du {1} n'a été trouvé pour le cheptel {0} ." & Environment.NewLine & _
                    "Le chargement de la facturation de ce cheptel va être ignoré.", kvp.Key, dtFinPeriode.ToShortDateString)
            Else
                Dim itemControle As New ControleLaitierFenbeLor(ul, ch, kvp.Value, periode, dtDebPeriode, dtFinPeriode, facturationSpeciale)
                collection.Fill(True, itemControle, idx, dicoCheptels.Count, batchGuid)
            End If

            ' idx also advances for skipped cheptels, so positions stay aligned with the group
            ' count. For example, with two groups and the first one skipped, the second is filled
            ' with idx 1 of 2.
            idx = idx + 1
        Next
        DisconnectDataProcessingEvents(collection, handler)

        Return collection
    End Function

#End Region

End Class
End Namespace
