Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Data
Imports Microsoft.Data.SqlClient

Namespace Facturation.Objets.Extractions.GaldeNia

    ''' <summary>
    ''' The milk-recording lines of one search: one ControleLaitierGaldeNia per herd, made from the
    ''' weighing contracts the extraction procedure returns for the period.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ControleLaitierGaldeNiaCollection
        Inherits BaseDataEntityCollection(Of ControleLaitierGaldeNia)

        ''' <summary>
        ''' The constructor is private, so new collections come only from NewInstance, which Load
        ''' uses.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Deserialization constructor. The base restores the stored entries from info.
        ''' </summary>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            ' Adds no data of its own, so the base serializes the whole collection.
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Function NewInstance() As ControleLaitierGaldeNiaCollection
            Return New ControleLaitierGaldeNiaCollection()
        End Function

        ''' <summary>
        ''' Nothing when the procedure gives no table. A herd without its milk unit (view CL_UL) or
        ''' its TIERS record at the end of the period is reported and left out.
        ''' </summary>
        Public Shared Function Load(an As Annee, prest As Prestation, departement As Departement, nbMax As Integer, periode As String,
                                    dtDebPeriode As Date, dtFinPeriode As Date, facturationSpeciale As Boolean,
                                    handler As EventHandler(Of DataProcessingEventArgs)) As ControleLaitierGaldeNiaCollection
            If an Is Nothing Then Throw New ArgumentNullException("an")
            If prest Is Nothing Then Throw New ArgumentNullException("prest")

            ' dept is sent to the procedure as a pattern. DalteRio gives "67%", Haut_Rhin gives
            ' "68%", and every other department value keeps "%".
            Dim dept As String = "%"
            If departement = Departement.DalteRio Then
                dept = "67%"
            ElseIf departement = Departement.Haut_Rhin Then
                dept = "68%"
            End If

            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
            Dim result As ControleLaitierGaldeNiaCollection = NewInstance()
            ' The worker's progress events reach the handler only while the procedure runs. They
            ' are disconnected again before the rows are processed.
            ConnectDataProcessingEvents(result, worker, handler)
            Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_extract_cheptel_for_Controle_Laitier_Quarelia",
                                                      New SqlParameter("@CdAnnee", an.Notation2Chiffres),
                                                      New SqlParameter("@CdPrestation", prest.IdPrestation),
                                                      New SqlParameter("@Departement", dept),
                                                      New SqlParameter("@MaxElev", nbMax),
                                                      New SqlParameter("@Periode", an.Notation4Chiffres & periode),
                                                      New SqlParameter("@DtDebPeriode", dtDebPeriode),
                                                      New SqlParameter("@DtFinPeriode", dtFinPeriode))
            DisconnectDataProcessingEvents(result, worker, handler)
            ' When the procedure yields no table, Load returns Nothing rather than an empty
            ' collection, so callers must test for Nothing.
            If dt Is Nothing Then Return Nothing

            Dim contrats As ContratPeseeCLCollection = ContratPeseeCLCollection.NewInstance()
            contrats.Fill(True, dt)
            ' Contracts are grouped by NumeroCheptel, so a herd with three contracts produces one
            ' ControleLaitierGaldeNia that holds all three.
            Dim parCheptel = contrats.GroupBy(Function(c) c.NumeroCheptel).ToList()

            ' This second connection omits the worker. Progress now comes from result.Fill during
            ' the per-herd loop.
            ConnectDataProcessingEvents(result, handler)
            ' One Guid is shared by every Fill call of this load, which marks all lines as one
            ' batch.
            Dim batchGuid As Guid = Guid.NewGuid
            For idx As Integer = 0 To parCheptel.Count - 1
                Dim numero As IdentifiantCheptel = parCheptel(idx).Key
                Dim ul As UniteLaitiere = UniteLaitiere.Load(numero)
                ' The milk unit is looked up by herd number alone, while the herd record is read
                ' as of dtFinPeriode.
                Dim ch As Cheptel = Cheptel.Load(numero, dtFinPeriode)
                ' A missing milk unit is reported first, and the TIERS check applies only when the
                ' unit exists. In either case the herd is skipped, and the loop goes on with the
                ' next group.
                If ul Is Nothing Then
                    UserMessage.MessageCritical("Incohérence de données dans l'InfoCentre",
                        "Aucun enregistrement (Vue CL_UL) n'a été trouvé pour le cheptel {0}." & Environment.NewLine &
                        "Le chargement de la facturation de ce cheptel va être ignoré.", numero)
                ElseIf ch Is Nothing Then
                    UserMessage.MessageCritical("Incohérence de données dans l'InfoCentre",
                        "Aucun enregistrement (Table TIERS) à la date du {1} n'a été trouvé pour le cheptel {0} ." & Environment.NewLine &
                        "Le chargement de la facturation de ce cheptel va être ignoré.", numero, dtFinPeriode.ToShortDateString)
                Else
                    ' idx and parCheptel.Count report the position among all groups, including any
                    ' skipped ones. For example, the third of ten groups passes 2 and 10.
                    result.Fill(True, New ControleLaitierGaldeNia(ul, ch, parCheptel(idx), periode, dtDebPeriode, dtFinPeriode, facturationSpeciale), idx, parCheptel.Count, batchGuid)
                End If
            Next
            ' The handler is detached only after every group has been processed, just before the
            ' filled collection is returned.
            DisconnectDataProcessingEvents(result, handler)
            Return result
        End Function

    End Class

End Namespace
