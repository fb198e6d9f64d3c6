Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.Elevage.Objets.Belterex

Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Data.SqlServer
Imports GallaTor.SqlServer
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Facturation.Objets.Extractions

  ''' <summary>
  ''' Collection typée de <see cref="CotisationCpb"/>.
  ''' </summary>
  <Serializable()>
  Public NotInheritable Class CotisationCpbCollection
    Inherits BaseDataEntityCollection(Of CotisationCpb)

#Region " Constructeur "

    ''' <summary>
    ''' The constructor is private, so instances come only from NewInstance or from deserialization.
    ''' </summary>
    Private Sub New()
      MyBase.New()
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

#End Region

#Region " Sérialisation "

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
    Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
      MyBase.GetObjectData(info, context)
    End Sub

#End Region

#Region " Méthodes partagées "

    ''' <summary>
    ''' Crée une nouvelle collection vide.
    ''' </summary>
    Public Shared Function NewInstance() As CotisationCpbCollection
      Return New CotisationCpbCollection
    End Function

    ''' <summary>
    ''' Crée et remplit une nouvelle collection
    ''' à partir d'un résultat de requête LINQ.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of CotisationCpb)) As CotisationCpbCollection
      ' The collection is created empty first and then filled from the query result.
      Dim col As CotisationCpbCollection = CotisationCpbCollection.NewInstance
      col.InitializeCollection(queryResult)
      Return col
    End Function

    ''' <summary>
    ''' Retourne la liste des cheptels à facturer
    ''' en Cotisation Conseil de Base - ECB.
    ''' </summary>
    ''' <param name="an">Année de facturation.</param>
    ''' <param name="prest">Prestation à facturer.</param>
    ''' <param name="departement">Département.</param>
    ''' <param name="nbMax">Nombre max d'éleveurs à selectionner.</param>
    ''' <param name="adhHcp">If set to <c>true</c> adhésion à l'Herd-Book Charolais Pur est obligatoire...</param>
    ''' <param name="adhCpl">If set to <c>true</c> adhésion au Contrôle Performance Laitier est obligatoire...</param>
    ''' <param name="adhCpv">If set to <c>true</c> adhésion au Contrôle Performance Viande est obligatoire...</param>
    ''' <param name="adhCplv">If set to <c>true</c> adhésion au Contrôle Performance Lait Viande est obligatoire...</param>
    Public Shared Function Load(ByVal an As Annee, ByVal prest As Prestation, ByVal departement As Departement, ByVal nbMax As Int32,
                                ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean) As CotisationCpbCollection

      ' Both public overloads check an and prest before LoadCotis, which reads
      ' an.Notation2Chiffres and prest.IdPrestation without checking them again. departement and
      ' nbMax are not checked and go to the procedure as given.
      If an Is Nothing Then
        Throw New ArgumentNullException("an")
      End If
      If prest Is Nothing Then
        Throw New ArgumentNullException("prest")
      End If

      ' Passing Nothing as the handler means no processing events are reported.
      Return LoadCotis(an, prest, departement, nbMax, adhHcp, adhCpl, adhCpv, adhCplv, Nothing)

    End Function

    ''' <summary>
    ''' Retourne la liste des cheptels à facturer
    ''' en Cotisation Conseil de Base - ECB.
    ''' </summary>
    ''' <param name="an">Année de facturation.</param>
    ''' <param name="prest">Prestation à facturer.</param>
    ''' <param name="departement">Département.</param>
    ''' <param name="nbMax">Nombre max d'éleveurs à selectionner.</param>
    ''' <param name="adhHcp">If set to <c>true</c> adhésion à l'Herd-Book Charolais Pur est obligatoire...</param>
    ''' <param name="adhCpl">If set to <c>true</c> adhésion au Contrôle Performance Laitier est obligatoire...</param>
    ''' <param name="adhCpv">If set to <c>true</c> adhésion au Contrôle Performance Viande est obligatoire...</param>
    ''' <param name="adhCplv">If set to <c>true</c> adhésion au Contrôle Performance Lait Viande est obligatoire...</param>
    ''' <param name="handler">Evènement de suivi de traitement.</param>
    Public Shared Function Load(ByVal an As Annee, ByVal prest As Prestation, ByVal departement As Departement, ByVal nbMax As Int32,
                                       ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean,
                                       ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCpbCollection

      If an Is Nothing Then
        Throw New ArgumentNullException("an")
      End If
      If prest Is Nothing Then
        Throw New ArgumentNullException("prest")
      End If

      Return LoadCotis(an, prest, departement, nbMax, adhHcp, adhCpl, adhCpv, adhCplv, handler)

    End Function

#End Region

#Region " Loaders "

    Private Shared Function LoadCotis(ByVal an As Annee,
                                      ByVal prest As Prestation,
                                      ByVal dept As Departement,
                                      ByVal nbMax As Int32,
                                      ByVal adhHcp As Boolean,
                                      ByVal adhCpl As Boolean,
                                      ByVal adhCpv As Boolean,
                                      ByVal adhCplv As Boolean,
                                      ByVal handler As EventHandler(Of DataProcessingEventArgs)) As CotisationCpbCollection

      Dim filtreDepart As String

      ' The department is turned into a pattern ending in the SQL wildcard "%": En67Bas gives
      ' "67%", En68Haut gives "68%", and any other value gives "%", which places no department
      ' restriction.
      If dept = Departement.En67Bas Then
        filtreDepart = "67%"
      ElseIf dept = Departement.En68Haut Then
        filtreDepart = "68%"
      Else
        filtreDepart = "%"
      End If

      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance
      Dim col As CotisationCpbCollection = CotisationCpbCollection.NewInstance

      ' Events are connected before the query so that the handler follows both GetDataTable and
      ' Fill, and they are disconnected after filling.
      BaseDataEntityCollection(Of CotisationCpb).ConnectDataProcessingEvents(col, dw, handler)

      ' @CdAnnee uses the two-digit year notation, whereas the annual-fee loaders build their
      ' quarter from the four-digit notation.
      Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_extract_cheptel_for_cotisation_ECB",
                           New SqlClient.SqlParameter("@CdAnnee", an.Notation2Chiffres),
                           New SqlClient.SqlParameter("@AdhHCP", adhHcp),
                           New SqlClient.SqlParameter("@AdhCPL", adhCpl),
                           New SqlClient.SqlParameter("@AdhCPV", adhCpv),
                           New SqlClient.SqlParameter("@AdhCPLV", adhCplv),
                           New SqlClient.SqlParameter("@CdPrestation", prest.IdPrestation),
                           New SqlClient.SqlParameter("@Departement", filtreDepart),
                           New SqlClient.SqlParameter("@MaxElev", nbMax))

      ' Returns Nothing instead of an empty collection when no table comes back.
      If dt Is Nothing Then
        col = Nothing
      Else
        col.Fill(True, dt)
      End If

      BaseDataEntityCollection(Of CotisationCpb).DisconnectDataProcessingEvents(col, dw, handler)

      Return col

    End Function

#End Region

  End Class

End Namespace
