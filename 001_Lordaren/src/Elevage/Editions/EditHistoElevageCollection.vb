' Loads collections of EditHistoElevage records from the database, selecting them by linked
' object, by tiers, by tiers and organisme, by publipostage model and edition mode, or as entries
' waiting for a reminder. Each public Load overload forwards to a private Internal variant, and
' the overloads without a handler pass Nothing for it. Each variant builds an empty collection and
' connects the handler's data-processing events between the collection and a new EdeDataWorker. It
' then obtains the rows, fills the collection and disconnects the events before returning. Except
' for the reminder search, a table that comes back as Nothing makes the method return Nothing
' instead of an empty collection.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Data
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Elevage.Editions


#Region " Classe EditHistoElevageCollection "

''' <summary>
''' Collection de <see cref="EditHistoElevage"/>
''' </summary>
<Serializable()>
Public NotInheritable Class EditHistoElevageCollection
    Inherits BaseUpdatableDataEntityCollection(Of EditHistoElevage)

    ''' <summary>
    ''' Private so that instances come only from NewInstance, the Load methods or deserialization.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Deserialization constructor paired with GetObjectData; restoring the state is left entirely
    ''' to the base collection.
    ''' </summary>
    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Delegates serialization wholly to the base, so this collection adds no serialized fields of
    ''' its own.
    ''' </summary>
    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Worker the base class uses when it saves changes; a new EdeDataWorker is returned on each
    ''' read of the property.
    ''' </summary>
    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
        Get
            Return EdeDataWorker.NewInstance()
        End Get
    End Property

    Public Shared Function NewInstance() As EditHistoElevageCollection
        Return New EditHistoElevageCollection()
    End Function

    ''' <summary>
    ''' Wraps an existing sequence of entities, for example the result of a LINQ query over another
    ''' collection, through InitializeCollection.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EditHistoElevage)) As EditHistoElevageCollection
        Dim nc As EditHistoElevageCollection = NewInstance()
        nc.InitializeCollection(queryResult)
        Return nc
    End Function

    Public Shared Function Load(ByVal extLink As EditLinkedObjectElevage) As EditHistoElevageCollection
        Return InternalLoad(extLink, Nothing)
    End Function

    Public Shared Function Load(ByVal extLink As EditLinkedObjectElevage, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        Return InternalLoad(extLink, handler)
    End Function

    Public Shared Function Load(ByVal ti As Lordaren.InterServices.Objets.Tiers) As EditHistoElevageCollection
        Return InternalLoad(ti, Nothing)
    End Function

    Public Shared Function Load(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        Return InternalLoad(ti, handler)
    End Function

    Public Shared Function Load(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal orga As Lordaren.InterServices.Objets.Organisme) As EditHistoElevageCollection
        Return InternalLoad(ti, orga, Nothing)
    End Function

    Public Shared Function Load(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal orga As Lordaren.InterServices.Objets.Organisme, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        Return InternalLoad(ti, orga, handler)
    End Function

    ''' <summary>
    ''' Both idModele and modeEdit must be non-zero; InternalLoad rejects a zero in either one with
    ''' an ArgumentException.
    ''' </summary>
    Public Shared Function Load(ByVal idModele As IdPublipostage, ByVal modeEdit As GallaTor.Objets.Editions.ModeEdition) As EditHistoElevageCollection
        Return InternalLoad(idModele, modeEdit, Nothing)
    End Function

    Public Shared Function Load(ByVal idModele As IdPublipostage, ByVal modeEdit As GallaTor.Objets.Editions.ModeEdition, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        Return InternalLoad(idModele, modeEdit, handler)
    End Function

    ''' <summary>
    ''' nombreJours is how many days back from now the cutoff lies; a maxRecords of 0 means no
    ''' limit.
    ''' </summary>
    Public Shared Function LoadARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal maxRecords As Integer) As EditHistoElevageCollection
        Return InternalLoadARelancer(nombreJours, idEdition, an, maxRecords, Nothing)
    End Function

    Public Shared Function LoadARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal maxRecords As Integer, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        Return InternalLoadARelancer(nombreJours, idEdition, an, maxRecords, handler)
    End Function

    Public Shared Function LoadFactureARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal bAdhHcp As Boolean, ByVal bAdhCpl As Boolean, ByVal bAdhCpv As Boolean, ByVal bAdhCplv As Boolean, ByVal maxRecords As Integer) As EditHistoElevageCollection
        Return InternalLoadFactureARelancer(nombreJours, idEdition, an, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, maxRecords, Nothing)
    End Function

    Public Shared Function LoadFactureARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal bAdhHcp As Boolean, ByVal bAdhCpl As Boolean, ByVal bAdhCpv As Boolean, ByVal bAdhCplv As Boolean, ByVal maxRecords As Integer, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        Return InternalLoadFactureARelancer(nombreJours, idEdition, an, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, maxRecords, handler)
    End Function

    ''' <summary>
    ''' A null link throws before any worker is created or any event is connected.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal extLink As EditLinkedObjectElevage, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        If extLink Is Nothing Then Throw New ArgumentNullException("extLink")

        Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

        Dim hc As EditHistoElevageCollection
        hc = NewInstance()
        ' Events are connected before the query so that the handler receives processing
        ' notifications raised during GetDataTable; they are disconnected only after Fill.
        ConnectDataProcessingEvents(hc, dw, handler)

        ' The link is identified to the procedure by both its Id and its TypeObjet.
        Dim dt As DataTable = dw.GetDataTable(handler, _
                                        CommandType.StoredProcedure, _
                                        "ede.sp_getcol_EDI_HISTO_ExtLink", _
                                        New SqlClient.SqlParameter("@ExtLinkID", extLink.Id), _
                                        New SqlClient.SqlParameter("@ExtLinkType", extLink.TypeObjet))
        ' Callers must test for Nothing as well as for an empty collection.
        If dt Is Nothing Then
            hc = Nothing
        Else
            hc.Fill(True, dt)
        End If

        DisconnectDataProcessingEvents(hc, dw, handler)
        Return hc
    End Function

    Private Shared Function InternalLoad(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        If ti Is Nothing Then Throw New ArgumentNullException("ti")

        Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

        Dim hc As EditHistoElevageCollection
        hc = NewInstance()
        ConnectDataProcessingEvents(hc, dw, handler)

        ' A tiers is keyed by the pair TypeTiers and Numero taken from its NumeroTiers.
        Dim dt As DataTable = dw.GetDataTable(handler, _
                                        CommandType.StoredProcedure, _
                                        "ede.sp_getcol_EDI_HISTO_Tiers", _
                                        New SqlClient.SqlParameter("@TypeTiers", ti.NumeroTiers.TypeTiers), _
                                        New SqlClient.SqlParameter("@NumeroTiers", ti.NumeroTiers.Numero))
        If dt Is Nothing Then
            hc = Nothing
        Else
            hc.Fill(True, dt)
        End If

        DisconnectDataProcessingEvents(hc, dw, handler)
        Return hc
    End Function

    Private Shared Function InternalLoad(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal orga As Lordaren.InterServices.Objets.Organisme, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        If ti Is Nothing Then Throw New ArgumentNullException("ti")
        If orga Is Nothing Then Throw New ArgumentNullException("orga")

        Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

        Dim hc As EditHistoElevageCollection
        hc = NewInstance()
        ConnectDataProcessingEvents(hc, dw, handler)

        ' Same as the tiers lookup, with the organisme's IdOrganisme added as @CdOrganisme to
        ' narrow the result.
        Dim dt As DataTable = dw.GetDataTable(handler, _
                                        CommandType.StoredProcedure, _
                                        "ede.sp_getcol_EDI_HISTO_TiersOrganisme ", _
                                        New SqlClient.SqlParameter("@TypeTiers", ti.NumeroTiers.TypeTiers), _
                                        New SqlClient.SqlParameter("@NumeroTiers", ti.NumeroTiers.Numero), _
                                        New SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme))
        If dt Is Nothing Then
            hc = Nothing
        Else
            hc.Fill(True, dt)
        End If

        DisconnectDataProcessingEvents(hc, dw, handler)
        Return hc
    End Function

    Private Shared Function InternalLoad(ByVal idModele As IdPublipostage, ByVal modeEdit As GallaTor.Objets.Editions.ModeEdition, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        ' Zero is treated as an undefined value, and both checks throw the same message.
        If idModele = 0 Then Throw New ArgumentException("Le mode d'édition doit être défini pour cette opération")
        If modeEdit = 0 Then Throw New ArgumentException("Le mode d'édition doit être défini pour cette opération")

        Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

        Dim hc As EditHistoElevageCollection
        hc = NewInstance()
        ConnectDataProcessingEvents(hc, dw, handler)

        ' A text command on the V_EDI_HISTO view instead of a stored procedure; both enum values
        ' are converted to Int32 and formatted into the WHERE clause as integers on CdEdition and
        ' TypeEdition.
        Dim dt As DataTable = dw.GetDataTable(handler, _
                                              CommandType.Text, _
                                              "SELECT * FROM ede.V_EDI_HISTO WHERE((CdEdition = {0}) AND (TypeEdition = {1}));".ToFormatInvariant(Convert.ToInt32(idModele), Convert.ToInt32(modeEdit)))
        If dt Is Nothing Then
            hc = Nothing
        Else
            hc.Fill(True, dt)
        End If

        DisconnectDataProcessingEvents(hc, dw, handler)
        Return hc
    End Function

    ''' <summary>
    ''' Unlike the other loaders, this one runs no query of its own: the rows come from
    ''' EditHistoViewElevageCollection.LoadAttenteReponse, which receives the same handler.
    ''' </summary>
    Private Shared Function InternalLoadARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal maxRecords As Integer, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        If an Is Nothing Then Throw New ArgumentNullException("an")

        Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

        Dim hc As EditHistoElevageCollection
        hc = NewInstance()
        ConnectDataProcessingEvents(hc, dw, handler)


        ' The cutoff is now minus nombreJours days: with nombreJours = 30 it is exactly 30 days
        ' before the current moment, time of day included.
        For Each viewelevage As EditHistoViewElevage In EditHistoViewElevageCollection.LoadAttenteReponse(DateTime.Now.AddDays(nombreJours * (-1)), idEdition, an, Nothing, handler)
            ' With maxRecords = 0 every view is taken. With maxRecords = 3 and five views, the
            ' first three are added and the last two iterations add nothing. A negative maxRecords
            ' adds nothing. The loop always visits every returned view.
            If (maxRecords = 0) Or (hc.Count < maxRecords And maxRecords > 0) Then
                ' The collection receives the EditHisto carried by each view, not the view itself.
                hc.Add(viewelevage.EditHisto)
            End If
        Next

        DisconnectDataProcessingEvents(hc, dw, handler)
        Return hc
    End Function

    Private Shared Function InternalLoadFactureARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal bAdhHcp As Boolean, ByVal bAdhCpl As Boolean, ByVal bAdhCpv As Boolean, ByVal bAdhCplv As Boolean, ByVal maxRecords As Integer, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoElevageCollection
        If an Is Nothing Then Throw New ArgumentNullException("an")

        Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

        Dim hc As EditHistoElevageCollection
        hc = NewInstance()
        ConnectDataProcessingEvents(hc, dw, handler)

        ' Parameters are declared with explicit SQL types and sizes: Int for the counts, Char(2)
        ' for the year and Bit for the flags.
        Dim MaxElev As New SqlClient.SqlParameter("@MaxElev", SqlDbType.Int)
        Dim idEdit As New SqlClient.SqlParameter("@idEdit", SqlDbType.Int)
        Dim CdAnnee As New SqlClient.SqlParameter("@CdAnnee", SqlDbType.Char, 2)
        Dim AdhCPL As New SqlClient.SqlParameter("@AdhCPL", SqlDbType.Bit)
        Dim AdhCPV As New SqlClient.SqlParameter("@AdhCPV", SqlDbType.Bit)
        Dim AdhHCP As New SqlClient.SqlParameter("@AdhHCP", SqlDbType.Bit)
        Dim AdhCPLV As New SqlClient.SqlParameter("@AdhCPLV", SqlDbType.Bit)
        Dim DtLimite As New SqlClient.SqlParameter("@DtLimite", SqlDbType.DateTime)

        MaxElev.Value = maxRecords
        idEdit.Value = idEdition
        ' The year is sent in its two-digit notation to fit the Char(2) parameter.
        CdAnnee.Value = an.Notation2Chiffres
        AdhCPL.Value = bAdhCpl
        AdhCPV.Value = bAdhCpv
        AdhHCP.Value = bAdhHcp
        AdhCPLV.Value = bAdhCplv
        ' The cutoff is computed the same way as in InternalLoadARelancer: now minus nombreJours
        ' days.
        DtLimite.Value = DateTime.Now.AddDays(nombreJours * (-1))


        Dim dt As DataTable = dw.GetDataTable(handler, _
                                        CommandType.StoredProcedure, _
                                        "ede.sp_cherche_facture_a_relancer", _
                                        MaxElev, idEdit, CdAnnee, AdhCPL, AdhCPV, AdhHCP, AdhCPLV, DtLimite)


        ' As in the other table-based loaders, a table that is Nothing makes this method return
        ' Nothing.
        If dt Is Nothing Then
            hc = Nothing
        Else
            hc.Fill(True, dt)
        End If

        DisconnectDataProcessingEvents(hc, dw, handler)
        Return hc
    End Function

End Class

#End Region

End Namespace
