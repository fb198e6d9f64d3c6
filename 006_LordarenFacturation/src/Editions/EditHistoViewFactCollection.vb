' Builds collections of EditHistoViewFact, one view per follow-up entry (Suivis) of an
' EditHistoFact, from histories already in memory or from the database. The public Load overloads
' check their arguments and hand off to private Load_ helpers. The tiers loads go through
' EditHistoFactCollection.Load, drop histories that have no Modele, and return the views with the
' newest edition first. The database loads create an InterServicesDataWorker and connect the
' collection's processing events to the caller's handler before the query, then disconnect them
' after filling.
Imports GallaTor.Data
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.InterServices
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Editions

    <Serializable()>
    Public NotInheritable Class EditHistoViewFactCollection
        Inherits BaseUpdatableDataEntityCollection(Of EditHistoViewFact)

        ''' <summary>
        ''' The private constructor forces creation through NewInstance or the Load functions.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Each access returns a fresh InterServicesDataWorker, so the base collection's updates go
        ''' through the same data layer as the loads below.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
            Get
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property
        ''' <summary>
        ''' The base collection restores all state during deserialization.
        ''' </summary>
        Private Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
        ''' <summary>
        ''' This adds nothing to base serialization. Any field added to this class must be written
        ''' here and read back in the deserialization constructor.
        ''' </summary>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo,
                                           context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Public Shared Function NewInstance() As EditHistoViewFactCollection
            Return New EditHistoViewFactCollection()
        End Function
        ''' <summary>
        ''' Wraps existing views without creating new ones. Load_Tiers uses it to materialise its
        ''' sorted query.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of EditHistoViewFact)) _
                As EditHistoViewFactCollection
            Dim histoViewCol As EditHistoViewFactCollection = NewInstance()
            histoViewCol.InitializeCollection(queryResult)
            Return histoViewCol
        End Function
        ''' <summary>
        ''' Expands each history into one view per follow-up, using that follow-up's own Rang. A
        ''' history with three follow-ups yields three views, and one with empty Suivis yields none.
        ''' </summary>
        Public Shared Function NewInstance(queryResult As IEnumerable(Of EditHistoFact)) As EditHistoViewFactCollection
            Dim histoViewCol As EditHistoViewFactCollection = NewInstance()
            If queryResult Is Nothing Then Throw New ArgumentNullException(NameOf(queryResult))
            For Each histo As EditHistoFact In queryResult
                For Each suivi As EditHistoSuiviFact In histo.Suivis
                    histoViewCol.Add(New EditHistoViewFact(histo, suivi.Rang))
                Next
            Next
            Return histoViewCol
        End Function
        ''' <summary>
        ''' Unlike the list overload, ranks are taken from positions 0 to Count - 1. A history with
        ''' two follow-ups therefore yields views at ranks 0 and 1, whatever Rang values those
        ''' entries carry.
        ''' </summary>
        Public Shared Function NewInstance(editHisto As EditHistoFact) As EditHistoViewFactCollection
            Dim histoViewCol As EditHistoViewFactCollection = NewInstance()
            If editHisto Is Nothing Then Throw New ArgumentNullException(NameOf(editHisto))
            For rang As Integer = 0 To editHisto.Suivis.Count - 1
                histoViewCol.Add(New EditHistoViewFact(editHisto, CByte(rang)))
            Next
            Return histoViewCol
        End Function
        ''' <summary>
        ''' The overloads without a handler pass Nothing, so no progress handler is attached.
        ''' </summary>
        Public Shared Function Load(extLink As EditLinkedObjectFact) As EditHistoViewFactCollection
            If extLink Is Nothing Then Throw New ArgumentNullException(NameOf(extLink))
            Return Load_ExtLink(extLink, Nothing)
        End Function
        Public Shared Function Load(extLink As EditLinkedObjectFact, handler As EventHandler(Of DataProcessingEventArgs)) _
            As EditHistoViewFactCollection
            If extLink Is Nothing Then Throw New ArgumentNullException(NameOf(extLink))
            Return Load_ExtLink(extLink, handler)
        End Function
        Public Shared Function Load(ti As Tiers) As EditHistoViewFactCollection
            If ti Is Nothing Then Throw New ArgumentNullException(NameOf(ti))
            Return Load_Tiers(ti, Nothing)
        End Function
        Public Shared Function Load(ti As Tiers, handler As EventHandler(Of DataProcessingEventArgs)) _
            As EditHistoViewFactCollection
            If ti Is Nothing Then Throw New ArgumentNullException(NameOf(ti))
            Return Load_Tiers(ti, handler)
        End Function
        Public Shared Function Load(ti As Tiers, orga As Organisme) As EditHistoViewFactCollection
            If ti Is Nothing Then Throw New ArgumentNullException(NameOf(ti))
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))

            Return Load_Tiers(ti, orga, Nothing)
        End Function
        Public Shared Function Load(ti As Tiers, orga As Organisme, handler As EventHandler(Of DataProcessingEventArgs)) _
            As EditHistoViewFactCollection
            If ti Is Nothing Then Throw New ArgumentNullException(NameOf(ti))
            If orga Is Nothing Then Throw New ArgumentNullException(NameOf(orga))

            Return Load_Tiers(ti, orga, handler)
        End Function
        ''' <summary>
        ''' dept is not sent to the stored procedure. It only filters the returned rows in
        ''' Load_AttenteReponse.
        ''' </summary>
        Public Shared Function LoadAttenteReponse(dtLimite As DateTime, idEdition As Integer, an As Annee,
                                                  dept As Departement) As EditHistoViewFactCollection
            If an Is Nothing Then Throw New ArgumentNullException(NameOf(an))

            Return Load_AttenteReponse(dtLimite, idEdition, an, dept, Nothing)
        End Function
        Public Shared Function LoadAttenteReponse(dtLimite As DateTime, idEdition As Integer, an As Annee,
                                                  dept As Departement, handler As EventHandler(Of DataProcessingEventArgs)) _
            As EditHistoViewFactCollection
            If an Is Nothing Then Throw New ArgumentNullException(NameOf(an))

            Return Load_AttenteReponse(dtLimite, idEdition, an, dept, handler)
        End Function

        Private Shared Function Load_ExtLink(extLink As EditLinkedObjectFact,
                                             handler As EventHandler(Of DataProcessingEventArgs)) _
            As EditHistoViewFactCollection
            ' A link whose Id is zero or negative returns Nothing rather than an empty collection,
            ' so callers must test for Nothing.
            If extLink.Id <= 0 Then Return Nothing

            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim editHistoViewCol As EditHistoViewFactCollection = NewInstance()
            ' Events are connected before the query so the handler sees both the fetch and the
            ' Fill.
            ConnectDataProcessingEvents(editHistoViewCol, worker, handler)

            Dim dt As DataTable
            dt = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_V_FAC_EDI_HISTO_ExtLink",
                                     New SqlParameter("@ExtLinkID", extLink.Id),
                                     New SqlParameter("@ExtLinkType", extLink.TypeObjet))
            ' When no table comes back, the result is also Nothing. An empty table gives an empty
            ' collection.
            If dt Is Nothing Then
                editHistoViewCol = Nothing
            Else
                editHistoViewCol.Fill(True, False, dt)
            End If
            DisconnectDataProcessingEvents(editHistoViewCol, worker, handler)

            Return editHistoViewCol
        End Function

        Private Shared Function Load_Tiers(ti As Tiers, handler As EventHandler(Of DataProcessingEventArgs)) _
            As EditHistoViewFactCollection
            If ti Is Nothing Then Throw New ArgumentNullException(NameOf(ti))

            Dim histoFactCol As EditHistoFactCollection = EditHistoFactCollection.Load(ti, handler)
            ' Histories without a Modele are dropped before expansion. The views are then
            ' rewrapped in a second collection ordered by DateHeureEdition, newest first.
            Dim histoViewFactCol As EditHistoViewFactCollection =
                NewInstance(
                    From ed As EditHistoFact In histoFactCol
                    Where ed.Modele IsNot Nothing)
            Return NewInstance(
                From v As EditHistoViewFact In histoViewFactCol
                Order By v.DateHeureEdition Descending)
        End Function
        ''' <summary>
        ''' This overload does not check its arguments itself; the public Load overloads check ti
        ''' and orga before calling it.
        ''' </summary>
        Private Shared Function Load_Tiers(ti As Tiers, orga As Organisme, handler As EventHandler(Of DataProcessingEventArgs)) _
            As EditHistoViewFactCollection
            Dim histoFactCol As EditHistoFactCollection = EditHistoFactCollection.Load(ti, orga, handler)
            Dim histoViewFactCol As EditHistoViewFactCollection =
                NewInstance(
                    From ed As EditHistoFact In histoFactCol
                    Where ed.Modele IsNot Nothing)
            Return NewInstance(
                From v As EditHistoViewFact In histoViewFactCol
                Order By v.DateHeureEdition Descending)
        End Function

        Private Shared Function Load_AttenteReponse(dtLimite As Date, idEdition As Integer, an As Annee,
                                                    dept As Departement,
                                                    handler As EventHandler(Of DataProcessingEventArgs)) _
            As EditHistoViewFactCollection
            Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
            Dim histoViewCol As EditHistoViewFactCollection = NewInstance()
            ConnectDataProcessingEvents(histoViewCol, worker, handler)

            Dim paramDtLimite As New SqlParameter("DtLimite", SqlDbType.DateTime)
            Dim paramIdEdit As New SqlParameter("idEdit", SqlDbType.Int)
            ' The year is sent in its two-character notation to match the Char(2) parameter.
            Dim paramAnnee As New SqlParameter("CdAnnee", SqlDbType.Char, 2)

            paramDtLimite.Value = dtLimite
            paramIdEdit.Value = idEdition
            paramAnnee.Value = an.Notation2Chiffres

            Dim dt As DataTable
            dt = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_cherche_edit_fact_non_reponse",
                                     paramDtLimite, paramIdEdit, paramAnnee)
            If dt IsNot Nothing Then
                Dim idx As Integer = 0
                ' Every Fill call in this load shares the same batch id.
                Dim batchId As Guid = Guid.NewGuid
                For Each r As DataRow In dt.Rows
                    ' Each row supplies only an IdEditHisto and a Rang. The full history is loaded
                    ' separately for each row, and a row is skipped when its history does not
                    ' load.
                    Dim editHisto As EditHistoFact = EditHistoFact.Load(CInt(r.Item("IdEditHisto")))
                    If editHisto IsNot Nothing Then
                        Dim histoView As New EditHistoViewFact(editHisto, CByte(r.Item("Rang")))
                        ' When dept equals 67 or 68, only views whose IdentifiantTiers starts with
                        ' those same two digits are kept; any other dept keeps every row. For dept
                        ' 68, an identifier beginning "6801" is kept and one beginning "6701" is
                        ' dropped.
                        If dept = 67 Then
                            If histoView.IdentifiantTiers.StartsWith("67", StringComparison.Ordinal) Then
                                histoViewCol.Fill(False, histoView, idx, dt.Rows.Count, batchId)
                            End If
                        ElseIf dept = 68 Then
                            If histoView.IdentifiantTiers.StartsWith("68", StringComparison.Ordinal) Then
                                histoViewCol.Fill(False, histoView, idx, dt.Rows.Count, batchId)
                            End If
                        Else
                            histoViewCol.Fill(False, histoView, idx, dt.Rows.Count, batchId)
                        End If
                    End If
                    ' idx advances for every row, kept or not. It therefore tracks the position in
                    ' dt.Rows against dt.Rows.Count, not the number of views added.
                    idx += 1
                Next
            End If
            DisconnectDataProcessingEvents(histoViewCol, worker, handler)

            Return histoViewCol
        End Function

    End Class

End Namespace
