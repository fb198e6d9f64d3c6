' Loads annual contribution records by species: each public Load overload forwards to a private
' loader, passing Nothing as the handler when the caller gives none. Each loader follows the same
' sequence. It checks its arguments and the species code of the contribution type, then creates a
' fresh InterServicesDataWorker and an empty collection. It wires the progress handler to both
' objects, runs one stored procedure and fills the collection from the returned table, or returns
' Nothing if no table came back. Finally it unwires the handler. The bovine loader also chooses
' between two procedures based on the type's selection-mode code.
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data

Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Facturation.Objets.Extractions

  ''' <summary>
  ''' Collection typée de <see cref="CotisationAnnuelle"/>.
  ''' </summary>
  <Serializable()>
  Public NotInheritable Class CotisationAnnuelleCollection
    Inherits BaseDataEntityCollection(Of CotisationAnnuelle)

    ''' <summary>
    ''' Private, so outside code must create instances through NewInstance or the Load overloads.
    ''' </summary>
    Private Sub New()
      MyBase.New()
    End Sub

    ''' <summary>
    ''' Deserialization constructor, invoked by the runtime serializer. The LinkDemand means a
    ''' direct caller must hold the SerializationFormatter permission.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Adds nothing of its own; all item data is written by the base collection.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

    ''' <summary>
    ''' Crée une nouvelle collection vide.
    ''' </summary>
    Public Shared Function NewInstance() As CotisationAnnuelleCollection
      ' Returns an empty collection. The loaders start from this instance and fill it afterwards.
      Return New CotisationAnnuelleCollection()
    End Function

    ''' <summary>
    ''' Crée et remplit une nouvelle collection
    ''' à partir d'un résultat de requête LINQ.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CotisationAnnuelle)) As CotisationAnnuelleCollection
      ' Builds an empty instance first so that InitializeCollection runs on a fully constructed
      ' collection.
      Dim col As CotisationAnnuelleCollection = CotisationAnnuelleCollection.NewInstance
      col.InitializeCollection(queryResult)
      Return col
    End Function

    ''' <summary>
    ''' Retourne uniquement les cotisations de type Bovin.
    ''' </summary>
    Public Shared Function LoadBovin(ByVal typCot As TypeCotisation,
                                     ByVal filtreCheptel As String,
                                     ByVal allowDoublon As Boolean,
                                     ByVal anReference As Annee,
                                     ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean) As CotisationAnnuelleCollection
      ' Overload without progress tracking: the handler argument becomes Nothing and the other
      ' arguments pass through unchanged.
      Return LoadBov(typCot, filtreCheptel, allowDoublon, anReference, adhHcp, adhCpl, adhCpv, adhCplv, Nothing)
    End Function

    ''' <summary>
    ''' Retourne uniquement les cotisations de type Bovin.
    ''' </summary>
    Public Shared Function LoadBovin(ByVal typCot As TypeCotisation,
                                     ByVal filtreCheptel As String,
                                     ByVal allowDoublon As Boolean,
                                     ByVal anReference As Annee,
                                     ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean,
                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationAnnuelleCollection
      ' Same path as the overload above, except that the caller's handler receives the processing
      ' events of the worker and the collection.
      Return LoadBov(typCot, filtreCheptel, allowDoublon, anReference, adhHcp, adhCpl, adhCpv, adhCplv, handler)
    End Function

    ''' <summary>
    ''' Retourne uniquement les cotisations de type Ovin/Caprin.
    ''' </summary>
    Public Shared Function LoadOvinCaprin(ByVal typCot As TypeCotisation,
                                          ByVal filtreCheptel As String,
                                          ByVal allowDoublon As Boolean) As CotisationAnnuelleCollection
      ' Ovine/caprine extraction has no reference year and no membership flags; its dates come
      ' from the contribution type itself.
      Return LoadOviCap(typCot, filtreCheptel, allowDoublon, Nothing)
    End Function

    ''' <summary>
    ''' Retourne uniquement les cotisations de type Ovin/Caprin.
    ''' </summary>
    Public Shared Function LoadOvinCaprin(ByVal typCot As TypeCotisation,
                                          ByVal filtreCheptel As String,
                                          ByVal allowDoublon As Boolean,
                                          ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationAnnuelleCollection
      Return LoadOviCap(typCot, filtreCheptel, allowDoublon, handler)
    End Function

    ''' <summary>
    ''' Retourne uniquement les cotisations de type Mixte Bovin/Petits Ruminants.
    ''' </summary>
    Public Shared Function LoadMixte(ByVal typCot As TypeCotisation,
                                     ByVal filtreCheptel As String,
                                     ByVal allowDoublon As Boolean,
                                     ByVal anReference As Annee,
                                     ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean) As CotisationAnnuelleCollection
      ' Mixed extraction takes the same arguments as the bovine one because its procedure receives
      ' both the bovine and the ovine/caprine parameter sets.
      Return LoadMix(typCot, filtreCheptel, allowDoublon, anReference, adhHcp, adhCpl, adhCpv, adhCplv, Nothing)
    End Function

    ''' <summary>
    ''' Retourne uniquement les cotisations de type Mixte Bovin/Petits Ruminants.
    ''' </summary>
    Public Shared Function LoadMixte(ByVal typCot As TypeCotisation,
                                     ByVal filtreCheptel As String,
                                     ByVal allowDoublon As Boolean,
                                     ByVal anReference As Annee,
                                     ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean,
                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationAnnuelleCollection
      Return LoadMix(typCot, filtreCheptel, allowDoublon, anReference, adhHcp, adhCpl, adhCpv, adhCplv, handler)
    End Function

    ''' <summary>
    ''' Retourne uniquement les cotisations de type Volaille.
    ''' </summary>
    Public Shared Function LoadVolaille(ByVal typCot As TypeCotisation,
                                         ByVal filtreCheptel As String,
                                         ByVal allowDoublon As Boolean) As CotisationAnnuelleCollection
      ' Poultry extraction needs no reference year; LoadVol derives its date range from the
      ' contribution type's campaign.
      Return LoadVol(typCot, filtreCheptel, allowDoublon, Nothing)
    End Function

    ''' <summary>
    ''' Retourne uniquement les cotisations de type Volaille.
    ''' </summary>
    Public Shared Function LoadVolaille(ByVal typCot As TypeCotisation,
                                         ByVal filtreCheptel As String,
                                         ByVal allowDoublon As Boolean,
                                         ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationAnnuelleCollection
      Return LoadVol(typCot, filtreCheptel, allowDoublon, handler)
    End Function

#Region " Loaders "

    ''' <summary>
    ''' Bovine loader. Both typCot and anReference are required because every procedure it can call
    ''' reads the reference year.
    ''' </summary>
    Private Shared Function LoadBov(ByVal typCot As TypeCotisation,
                                     ByVal filtreCheptel As String,
                                     ByVal allowDoublon As Boolean,
                                     ByVal anReference As Annee,
                                     ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean,
                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationAnnuelleCollection

      ' The checks run in a fixed order: null typCot, then null anReference, then a wrong species.
      ' A call with several bad arguments therefore reports the first one in that order.
      If typCot Is Nothing Then
        Throw New ArgumentNullException("typCot")
      End If
      If anReference Is Nothing Then
        Throw New ArgumentNullException("anReference")
      End If
      ' The species code must equal "BO". Any other value is rejected before a worker is created;
      ' a Nothing code also fails, because VB compares Nothing as an empty string.
      If typCot.CodeEspece <> "BO" Then
        Throw New InvalidOperationException("Cette extraction n'est valide que pour les cotisations bovines.")
      End If

      ' A new worker and a new collection are created on every call, so separate loads share no
      ' state.
      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As CotisationAnnuelleCollection = CotisationAnnuelleCollection.NewInstance

      ' The handler is wired before GetDataTable so that the caller sees progress from both the
      ' query and the later Fill. A Nothing handler is passed straight through from the overloads.
      BaseDataEntityCollection(Of CotisationAnnuelle).ConnectDataProcessingEvents(col, dw, handler)

      Dim dt As DataTable

      ' The selection-mode code picks both the procedure and how the reference year is sent: "LB"
      ' sends the year's last day as a date, and "SQ" sends a text code built from the year.
      Select Case typCot.CodeModeSelection
        Case "LB"
          dt = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_extract_cheptel_for_cotisation_LivreBovins",
                               New SqlClient.SqlParameter("@CdTypeCotisation", typCot.IdTypeCotisation),
                               New SqlClient.SqlParameter("@DtFinLivre", anReference.DernierJour),
                               New SqlClient.SqlParameter("@AdhHCP", adhHcp),
                               New SqlClient.SqlParameter("@AdhCPL", adhCpl),
                               New SqlClient.SqlParameter("@AdhCPV", adhCpv),
                               New SqlClient.SqlParameter("@AdhCPLV", adhCplv),
                               New SqlClient.SqlParameter("@FiltreCheptel", filtreCheptel),
                               New SqlClient.SqlParameter("@AllowDoublon", allowDoublon))
        ' The @TrimestreSuiviAPCA value is the four-digit year notation followed by "12". For a
        ' year whose Notation4Chiffres is "yyyy", the procedure receives "yyyy12".
        Case "SQ"
          dt = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_extract_cheptel_for_cotisation_SuiviAPCA",
                               New SqlClient.SqlParameter("@CdTypeCotisation", typCot.IdTypeCotisation),
                               New SqlClient.SqlParameter("@TrimestreSuiviAPCA", String.Concat(anReference.Notation4Chiffres, "12")),
                               New SqlClient.SqlParameter("@AdhHCP", adhHcp),
                               New SqlClient.SqlParameter("@AdhCPL", adhCpl),
                               New SqlClient.SqlParameter("@AdhCPV", adhCpv),
                               New SqlClient.SqlParameter("@AdhCPLV", adhCplv),
                               New SqlClient.SqlParameter("@FiltreCheptel", filtreCheptel),
                               New SqlClient.SqlParameter("@AllowDoublon", allowDoublon))
        ' Any other mode code stops the load here, after the handler has been wired. The message
        ' includes the code, formatted with the invariant culture.
        Case Else
          Throw New InvalidOperationException("Aucune procédure d'extraction n'existe pour les cotisations bovines dont le mode de selection est <{0}>.".ToFormatInvariant(typCot.CodeModeSelection))
      End Select

      ' A Nothing table yields a Nothing result instead of an empty collection. Callers must tell
      ' apart "no table" (Nothing) from "no rows" (empty collection).
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If

      ' Detaches the handler that ConnectDataProcessingEvents attached, so the worker and
      ' collection stop reporting to it after this call.
      BaseDataEntityCollection(Of CotisationAnnuelle).DisconnectDataProcessingEvents(col, dw, handler)

      Return col

    End Function

    ''' <summary>
    ''' Ovine/caprine loader. Only typCot is checked, since no reference year is used.
    ''' </summary>
    Private Shared Function LoadOviCap(ByVal typCot As TypeCotisation,
                                       ByVal filtreCheptel As String,
                                       ByVal allowDoublon As Boolean,
                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationAnnuelleCollection

      If typCot Is Nothing Then
        Throw New ArgumentNullException("typCot")
      End If
      ' The species code must equal "OC"; other codes, including Nothing, throw before any
      ' database call.
      If typCot.CodeEspece <> "OC" Then
        Throw New InvalidOperationException("Cette extraction n'est valide que pour les cotisations ovines/caprines.")
      End If

      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As CotisationAnnuelleCollection = CotisationAnnuelleCollection.NewInstance

      BaseDataEntityCollection(Of CotisationAnnuelle).ConnectDataProcessingEvents(col, dw, handler)

      Dim dt As DataTable

      ' One fixed procedure. The activity date and the "only active on processing day" flag come
      ' from typCot, not from the caller.
      dt = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_extract_cheptel_for_cotisation_OC",
                           New SqlClient.SqlParameter("@CdTypeCotisation", typCot.IdTypeCotisation),
                           New SqlClient.SqlParameter("@DtActifOC", typCot.DateRechercheActifOC),
                           New SqlClient.SqlParameter("@OnlyActifDtJour", typCot.OnlyActifsDateJourTraitement),
                           New SqlClient.SqlParameter("@FiltreCheptel", filtreCheptel),
                           New SqlClient.SqlParameter("@AllowDoublon", allowDoublon))

      ' Same convention as the bovine loader: Nothing when the worker returns no table.
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If

      BaseDataEntityCollection(Of CotisationAnnuelle).DisconnectDataProcessingEvents(col, dw, handler)

      Return col

    End Function

    ''' <summary>
    ''' Mixed loader. It requires anReference because it sends the same year-plus-"12" code as the
    ''' bovine "SQ" mode.
    ''' </summary>
    Private Shared Function LoadMix(ByVal typCot As TypeCotisation,
                                     ByVal filtreCheptel As String,
                                     ByVal allowDoublon As Boolean,
                                     ByVal anReference As Annee,
                                     ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean,
                                     ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationAnnuelleCollection

      If typCot Is Nothing Then
        Throw New ArgumentNullException("typCot")
      End If
      If anReference Is Nothing Then
        Throw New ArgumentNullException("anReference")
      End If
      ' The species code must equal "MI". Unlike the bovine loader, there is no branch on the
      ' selection mode: this single procedure is always used.
      If typCot.CodeEspece <> "MI" Then
        Throw New InvalidOperationException("Cette extraction n'est valide que pour les cotisations mixtes bovines et petits ruminants.")
      End If

      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As CotisationAnnuelleCollection = CotisationAnnuelleCollection.NewInstance

      BaseDataEntityCollection(Of CotisationAnnuelle).ConnectDataProcessingEvents(col, dw, handler)

      ' This procedure takes the union of the "SQ" bovine parameters and the ovine/caprine
      ' parameters. Because all of them are named, their order in this call does not have to match
      ' the bovine and ovine/caprine calls.
      Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_extract_cheptel_for_cotisation_SuiviApcaEtOC",
                                            New SqlClient.SqlParameter("@TrimestreSuiviAPCA", String.Concat(anReference.Notation4Chiffres, "12")),
                                            New SqlClient.SqlParameter("@CdTypeCotisation", typCot.IdTypeCotisation),
                                            New SqlClient.SqlParameter("@DtActifOC", typCot.DateRechercheActifOC),
                                            New SqlClient.SqlParameter("@OnlyActifDtJour", typCot.OnlyActifsDateJourTraitement),
                                            New SqlClient.SqlParameter("@AdhHCP", adhHcp),
                                            New SqlClient.SqlParameter("@AdhCPL", adhCpl),
                                            New SqlClient.SqlParameter("@AdhCPV", adhCpv),
                                            New SqlClient.SqlParameter("@AdhCPLV", adhCplv),
                                            New SqlClient.SqlParameter("@FiltreCheptel", filtreCheptel),
                                            New SqlClient.SqlParameter("@AllowDoublon", allowDoublon))

      ' A Nothing table makes the method return Nothing, as in the other loaders.
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If

      BaseDataEntityCollection(Of CotisationAnnuelle).DisconnectDataProcessingEvents(col, dw, handler)

      Return col

    End Function

    ''' <summary>
    ''' Poultry loader. It checks only typCot and takes no reference year.
    ''' </summary>
    Private Shared Function LoadVol(ByVal typCot As TypeCotisation,
                                    ByVal filtreCheptel As String,
                                    ByVal allowDoublon As Boolean,
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationAnnuelleCollection

      If typCot Is Nothing Then
        Throw New ArgumentNullException("typCot")
      End If
      ' The species code must equal "VO"; any other code throws before the campaign dates are
      ' read.
      If typCot.CodeEspece <> "VO" Then
        Throw New InvalidOperationException("Cette extraction n'est valide que pour les cotisations volailles.")
      End If

      ' The extraction window runs from the first to the last day of the type's campaign. It is
      ' passed as @DtMin and @DtMax, so changing the campaign changes which records are extracted.
      Dim dateMin As DateTime = typCot.Campagne.PremierJour
      Dim dateMax As DateTime = typCot.Campagne.DernierJour
      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As CotisationAnnuelleCollection = CotisationAnnuelleCollection.NewInstance

      BaseDataEntityCollection(Of CotisationAnnuelle).ConnectDataProcessingEvents(col, dw, handler)

      ' Only the type identifier, the campaign bounds, the herd filter and the duplicate flag
      ' reach this procedure; no membership flags are sent.
      Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_extract_cheptel_for_cotisation_Volaille",
                                            New SqlClient.SqlParameter("@CdTypeCotisation", typCot.IdTypeCotisation),
                                            New SqlClient.SqlParameter("@DtMin", dateMin),
                                            New SqlClient.SqlParameter("@DtMax", dateMax),
                                            New SqlClient.SqlParameter("@FiltreCheptel", filtreCheptel),
                                            New SqlClient.SqlParameter("@AllowDoublon", allowDoublon))

      ' Returns Nothing instead of an empty collection when no table is returned.
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If

      ' Unwires the handler last, after Fill, so that progress events raised during filling still
      ' reach the caller.
      BaseDataEntityCollection(Of CotisationAnnuelle).DisconnectDataProcessingEvents(col, dw, handler)

      Return col

    End Function

#End Region

  End Class

End Namespace
