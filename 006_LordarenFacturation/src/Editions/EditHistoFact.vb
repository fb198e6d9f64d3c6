Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.References
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Editions.Publipostages
Imports Microsoft.Data.SqlClient

Namespace Editions

    ''' <summary>
    ''' Un enregistrement de l'historique des éditions de la facturation (table dbo.FAC_EDI_HISTO) :
    ''' un document édité pour un tiers, avec ses envois successifs (suivis, table
    ''' dbo.FAC_EDI_HISTO_SUIVI) et l'objet (facture, commande) pour lequel il a été édité.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class EditHistoFact
        Inherits BaseLordarenEditHisto
        Implements ITiersInformation

#Region "Champs privés"

        '''<summary>Année de l'édition historisée.</summary>
        Private _Annee As Annee
        '''<summary>Type d'identifiant du destinataire.</summary>
        Private _TypeTiers As TypeTiersEnum
        ''' <summary>
        ''' The tiers is read lazily from CodeExterne and _TypeTiers. Both the flag and the loaded
        ''' object are written by InternalSerializeOwnedData, so a serialized copy keeps a tiers
        ''' already loaded.
        ''' </summary>
        Private _Loaded_Tiers As Boolean
        Private _Tiers As Tiers

        ''' <summary>
        ''' These four fields are not serialized. After deserialization the flags are False, so
        ''' LinkedCommande and LinkedFacture are reloaded from ExternalLink on first access.
        ''' </summary>
        <NonSerialized()>
        Private _Loaded_RelatedCommande As Boolean
        <NonSerialized()>
        Private _RelatedCommande As Objets.Commande
        <NonSerialized()>
        Private _Loaded_RelatedFacture As Boolean
        <NonSerialized()>
        Private _RelatedFacture As Objets.Facture

#End Region

#Region "Constructeurs"

        ''' <summary>Nouvelle édition historisée, sans objet lié.</summary>
        Public Sub New()
            ' The base receives four authorization rules, the first always authorized and the
            ' others by owning organisation. It also gets an empty link (id 0, NoLink), so
            ' LinkedFacture and LinkedCommande return Nothing until a link is set.
            MyBase.New(RegleAutorisationEntite.ToujoursAutorise, RegleAutorisationEntite.SelonOrganismeAppartenance, RegleAutorisationEntite.SelonOrganismeAppartenance, RegleAutorisationEntite.SelonOrganismeAppartenance)
            MyBase.ExternalLink = New EditLinkedObjectFact(0, LinkedObject.NoLink)
        End Sub

        ''' <summary>Edition historisée lue depuis la base de données.</summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Used by Load with a row already read from the database.
            MyBase.New(RegleAutorisationEntite.ToujoursAutorise, RegleAutorisationEntite.SelonOrganismeAppartenance, RegleAutorisationEntite.SelonOrganismeAppartenance, RegleAutorisationEntite.SelonOrganismeAppartenance, dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Restoring this class's own fields is left to the base and
            ' InternalDeserializeOwnedData; nothing is added here.
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' No extra data is added to the standard serialization info.
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' L'année, le type et le tiers sont écrits ; la facture et la commande liées sont relues
        ''' au premier accès.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            ' The write order (year, type as optimized integer, load flag, tiers) must match the
            ' read order in InternalDeserializeOwnedData exactly. Changing one side without the
            ' other misreads every later field.
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteObject(_Annee)
            writer.WriteOptimized(CInt(_TypeTiers))
            writer.Write(_Loaded_Tiers)
            writer.WriteObject(_Tiers)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            ' Reads in the same order the fields were written, after the base data.
            _Annee = CType(reader.ReadObject(), Annee)
            _TypeTiers = CType(reader.ReadOptimizedInt32(), TypeTiersEnum)
            _Loaded_Tiers = reader.ReadBoolean()
            _Tiers = CType(reader.ReadObject(), Tiers)
        End Sub

#End Region

#Region "ITiersInformation"

        Public ReadOnly Property DenominationTiers As String Implements ITiersInformation.DenominationTiers
            Get
                ' Each ITiersInformation property goes through Tiers, so the first access loads
                ' the tiers. An empty string stands for an edition with no tiers.
                If Tiers Is Nothing Then Return String.Empty
                Return Tiers.DenominationTiers
            End Get
        End Property

        Public ReadOnly Property DenominationCourteTiers As String Implements ITiersInformation.DenominationCourteTiers
            Get
                If Tiers Is Nothing Then Return String.Empty
                Return Tiers.DenominationCourteTiers
            End Get
        End Property

        Public ReadOnly Property CommuneTiers As String Implements ITiersInformation.CommuneTiers
            Get
                If Tiers Is Nothing Then Return String.Empty
                Return Tiers.CommuneTiers
            End Get
        End Property

        Public ReadOnly Property IdentifiantTiers As String Implements ITiersInformation.IdentifiantTiers
            Get
                If Tiers Is Nothing Then Return String.Empty
                Return Tiers.IdentifiantTiers
            End Get
        End Property

#End Region

#Region "Propriétés"

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The business identity is the numeric Id, formatted without culture.
                Return Id.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Edition historisée (Facturation)"
            End Get
        End Property

        ''' <summary>Un nouveau code oublie le tiers chargé : il sera relu pour ce code.</summary>
        Public Overrides Property CodeExterne As String
            Get
                Return MyBase.CodeExterne
            End Get
            Set(ByVal value As String)
                ' Nothing happens when the code is unchanged. A new code drops the loaded tiers
                ' but keeps _TypeTiers, so the next access loads the tiers with the new number and
                ' the old type.
                If Not Equals(CodeExterne, value) Then
                    OnPropertyChanging("Tiers", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers")
                    _Tiers = Nothing
                    _Loaded_Tiers = False
                    MyBase.CodeExterne = value
                    OnPropertyChanged("Tiers", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers")
                End If
            End Set
        End Property

        Public Property Annee As Annee
            Get
                Return _Annee
            End Get
            Set(ByVal value As Annee)
                ' Notifies only on a real change, so setting the same year leaves the entity as it
                ' is.
                If Not Equals(_Annee, value) Then
                    OnPropertyChanging("Annee")
                    _Annee = value
                    OnPropertyChanged("Annee")
                End If
            End Set
        End Property

        Public Shadows Property Organisme As Organisme
            Get
                ' Shadows the base property and only delegates to it.
                Return MyBase.Organisme
            End Get
            Set(ByVal value As Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        Public Shadows Property CodeOrganisme As String
            Get
                ' Shadows the base property and only delegates to it.
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        ''' <summary>Destinataire de l'édition, chargé au premier accès depuis son numéro.</summary>
        Public Property Tiers As Tiers
            Get
                ' The first read of Tiers triggers LoadRelatedTiers; later reads return the cached
                ' object.
                LoadRelatedTiers()
                Return _Tiers
            End Get
            Set(ByVal value As Tiers)
                ' A missing tiers or one without NumeroTiers is stored as an empty code with
                ' TypeTiersEnum.None. Example: setting Nothing on a record coded with a number
                ' gives an empty code, type None, _Tiers Nothing and the flag True.
                Dim newCodeExterne As String = If(value Is Nothing OrElse value.NumeroTiers Is Nothing, String.Empty, value.NumeroTiers.Numero)
                Dim newTypeTiers As TypeTiersEnum = If(value Is Nothing OrElse value.NumeroTiers Is Nothing, TypeTiersEnum.None, value.NumeroTiers.TypeTiers)
                ' Both the number and the type are compared. A tiers with the same number but
                ' another type still replaces the current one.
                If Not Equals(CodeExterne, newCodeExterne) OrElse _TypeTiers <> newTypeTiers Then
                    OnPropertyChanging("Tiers", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers")
                    _Tiers = value
                    _TypeTiers = newTypeTiers
                    ' Through the base setter: this class's override would forget the tiers just set.
                    MyBase.CodeExterne = newCodeExterne
                    ' The flag is marked loaded so the getter returns the object just given
                    ' instead of reading it again from the code.
                    _Loaded_Tiers = True
                    OnPropertyChanged("Tiers", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers")
                End If
            End Set
        End Property

        Public Shadows Property ExternalLink As EditLinkedObjectFact
            Get
                Return CType(MyBase.ExternalLink, EditLinkedObjectFact)
            End Get
            Set(ByVal value As EditLinkedObjectFact)
                ' Clearing both flags makes the next access to LinkedFacture or LinkedCommande
                ' load for the new link. Objects cached for the old link are never returned.
                _Loaded_RelatedFacture = False
                _Loaded_RelatedCommande = False
                MyBase.ExternalLink = value
            End Set
        End Property

        ''' <summary>Facture pour laquelle le document a été édité (Nothing si le lien n'est pas une facture).</summary>
        Public ReadOnly Property LinkedFacture As Objets.Facture
            Get
                ' The lookup runs once per link. A link to another kind of object caches Nothing.
                ' Whatever Facture.Load returns is kept until the link changes or a row is
                ' reloaded.
                If Not _Loaded_RelatedFacture Then
                    If ExternalLink IsNot Nothing AndAlso ExternalLink.TypeObjet = LinkedObject.Facture Then
                        _RelatedFacture = Objets.Facture.Load(ExternalLink.Id)
                    Else
                        _RelatedFacture = Nothing
                    End If
                    _Loaded_RelatedFacture = True
                End If
                Return _RelatedFacture
            End Get
        End Property

        ''' <summary>Commande pour laquelle le document a été édité (Nothing si le lien n'est pas une commande).</summary>
        Public ReadOnly Property LinkedCommande As Objets.Commande
            Get
                ' Same one-time lookup as LinkedFacture, for a link of type Commande.
                If Not _Loaded_RelatedCommande Then
                    If ExternalLink IsNot Nothing AndAlso ExternalLink.TypeObjet = LinkedObject.Commande Then
                        _RelatedCommande = Objets.Commande.Load(ExternalLink.Id)
                    Else
                        _RelatedCommande = Nothing
                    End If
                    _Loaded_RelatedCommande = True
                End If
                Return _RelatedCommande
            End Get
        End Property

        Public Shadows ReadOnly Property Suivis As EditHistoSuiviFactCollection
            Get
                ' The base collection is exposed with its facturation type.
                Return CType(MyBase.Suivis, EditHistoSuiviFactCollection)
            End Get
        End Property

        ''' <summary>Le dernier envoi (rang le plus élevé) du document, Nothing s'il n'en a aucun.</summary>
        Public ReadOnly Property DernierSuivi As EditHistoSuiviFact
            Get
                If Suivis Is Nothing Then Return Nothing
                ' The sort by Rang runs on every call. LastOrDefault gives the highest rank, and
                ' Nothing when there is no suivi. Example: ranks 2, 1, 3 return the suivi of rank
                ' 3. With equal ranks, the stable sort returns the last of them in collection
                ' order.
                Return Suivis.OrderBy(Function(s) s.Rang).LastOrDefault()
            End Get
        End Property

        ''' <summary>Le premier envoi (rang le plus bas) du document, Nothing s'il n'en a aucun.</summary>
        Public ReadOnly Property SuiviInitial As EditHistoSuiviFact
            Get
                ' Index 0 in rank order is the lowest rank.
                Return GetSuivi(0)
            End Get
        End Property

        ''' <summary>L'envoi de position <paramref name="index"/> (à partir de 0) dans l'ordre des rangs, Nothing s'il n'existe pas.</summary>
        Public Function GetSuivi(ByVal index As Integer) As EditHistoSuiviFact
            ' A negative index gives Nothing, and ElementAtOrDefault gives Nothing past the end.
            ' Example: ranks 3, 1, 2 with index 1 return the suivi of rank 2.
            If Suivis Is Nothing OrElse index < 0 Then Return Nothing
            Return Suivis.OrderBy(Function(s) s.Rang).ElementAtOrDefault(index)
        End Function

        ''' <summary>Les vues de chaque envoi du document (une par rang), sans changer son état.</summary>
        Public ReadOnly Property EditHistoViewCollection As EditHistoViewFactCollection
            Get
                ' The data state is locked while the views are built. Finally unlocks it even when
                ' NewInstance throws, so a failed read cannot leave it locked.
                Dim lockId As Guid = LockDateStateValue()
                Try
                    Return EditHistoViewFactCollection.NewInstance(Me)
                Finally
                    UnlockDataStateValue(lockId)
                End Try
            End Get
        End Property

        ''' <summary>Le modèle qui a servi à éditer ce document.</summary>
        Public Shadows ReadOnly Property Modele As FacturationModeleEdition
            Get
                ' The base model is exposed with its facturation type, as produced by GiveModele.
                Return CType(MyBase.Modele, FacturationModeleEdition)
            End Get
        End Property

#End Region

#Region "Chargement des liens"

        Private Sub LoadRelatedTiers()
            ' An empty code sets the tiers to Nothing without any lookup. Either way the flag is
            ' set, so the result is kept until CodeExterne, Tiers or a reload resets it.
            If _Loaded_Tiers Then Return
            If String.IsNullOrEmpty(CodeExterne) Then
                _Tiers = Nothing
            Else
                _Tiers = Lordaren.InterServices.Objets.Tiers.LoadTiers(New IdentifiantTiers(CodeExterne, _TypeTiers))
            End If
            _Loaded_Tiers = True
        End Sub

        Protected Overrides Sub LoadRelatedSuivis()
            ' The guard stops re-entry during a load and repeated loads. The ListChanged handler
            ' is attached to the collection just set, so changes to the suivis are raised as a
            ' Suivis property change.
            If LoadingSuiviEncours OrElse LoadedSuivis Then Return
            BeginLoadingSuivi()
            InternalSetSuivis(EditHistoSuiviFactCollection.Load(Id))
            AddHandler Suivis.ListChanged, AddressOf HandleSuivisListChanged
            EndLoadingSuivi()
        End Sub

        Private Sub HandleSuivisListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
            ' A change made while a synchronised update is being processed is reported with the
            ' data state kept. Any other change is reported normally.
            If UpdatableDataEntity.GetElementIsProcessingMajSync(e) Then
                OnPropertyChangedWithKeepDatastate("Suivis")
            Else
                OnPropertyChanged("Suivis")
            End If
        End Sub

        ''' <summary>Le modèle vient du catalogue des éditions de la facturation.</summary>
        Protected Overrides Function GiveModele(ByVal idModele As Integer) As BaseModeleEdition
            ' A model id missing from the catalogue raises InvalidOperationException with that id,
            ' instead of returning Nothing to the base.
            Dim value As FacturationModeleEdition = FacturationEditionsCatalogue.NewInstance.GetEdition(idModele)
            If value Is Nothing Then
                Throw New InvalidOperationException("Impossible de charger le modèle d'édition <IdEdition={0}> pour l'afficher dans <EditHistoFact>.".ToFormatInvariant(idModele))
            End If
            Return value
        End Function

#End Region

#Region "Enregistrement"

        Protected Overrides ReadOnly Property ReloadDataRow As DataRow
            Get
                ' Reloading uses the same stored procedure and Id as Load.
                Return ReadData(Id)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
            Get
                ' Reads and writes go through the InterServices data worker.
                Return InterServicesDataWorker.NewInstance
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")
            MyBase.FillEntityFromDataRow(dRow, rowPosition)

            ' The link is rebuilt from an empty one on each fill. Missing link columns therefore
            ' leave id 0 and NoLink rather than the previous values.
            Dim link As New EditLinkedObjectFact(0, LinkedObject.NoLink)
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdEditHisto")))
            ' NumeroTiers is the only column checked for presence; the other columns are expected
            ' in every row. _CodeExterne is written directly, so the CodeExterne override raises
            ' no notification and does not clear the tiers.
            If dRow.Table.Columns.Contains("NumeroTiers") AndAlso Not dRow.IsNull("NumeroTiers") Then _CodeExterne = dRow("NumeroTiers").ToString()
            If Not dRow.IsNull("TypeTiers") Then _TypeTiers = CType(CInt(dRow("TypeTiers")), TypeTiersEnum)
            If Not dRow.IsNull("CdEdition") Then _CodeModele = CInt(dRow("CdEdition"))
            If Not dRow.IsNull("TypeEdition") Then _TypeEdition = CType(CInt(dRow("TypeEdition")), ModeEdition)
            If Not dRow.IsNull("ExtLinkID") Then link.Id = CInt(dRow("ExtLinkID"))
            If Not dRow.IsNull("ExtLinkType") Then link.TypeObjet = CType(CInt(dRow("ExtLinkType")), LinkedObject)
            ' The link goes through the base setter. The shadowed setter's flag reset is done
            ' explicitly below instead.
            MyBase.ExternalLink = link
            ' CdAnnee is turned into an Annee from its text.
            If Not dRow.IsNull("CdAnnee") Then _Annee = New Annee(dRow("CdAnnee").ToString())
            If Not dRow.IsNull("CdOrganisme") Then MyBase.CodeOrganisme = dRow("CdOrganisme").ToString()
            ' Reloaded data invalidates the cached tiers, invoice and order; each is read again on
            ' next access.
            _Loaded_Tiers = False
            _Loaded_RelatedFacture = False
            _Loaded_RelatedCommande = False
        End Sub

        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)
            ' Les suivis sont chargés pour être enregistrés avec l'édition.
            LoadRelatedSuivis()
            ' Only the first missing field is reported, and the year is checked before the
            ' organisation. Validation then fails.
            If Annee Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'année de cette édition historisée est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
            If Organisme Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme émetteur de cette édition historisée est obligatoire !")
                e.Validated = False
                Exit Sub
            End If
        End Sub

        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            Dim pMode As New SqlParameter("@MODE", SqlDbType.Char, 1)
            Dim pIdEditHisto As New SqlParameter("@IdEditHisto", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput}
            Dim pTypeTiers As New SqlParameter("@TypeTiers", SqlDbType.Int)
            Dim pNumeroTiers As New SqlParameter("@NumeroTiers", SqlDbType.VarChar, 16)
            Dim pCdEdition As New SqlParameter("@CdEdition", SqlDbType.Int)
            Dim pCdAnnee As New SqlParameter("@CdAnnee", SqlDbType.Char, 2)
            Dim pTypeEdition As New SqlParameter("@TypeEdition", SqlDbType.TinyInt)
            Dim pExtLinkID As New SqlParameter("@ExtLinkID", SqlDbType.Int)
            Dim pExtLinkType As New SqlParameter("@ExtLinkType", SqlDbType.TinyInt)
            Dim pCdOrganisme As New SqlParameter("@CdOrganisme", SqlDbType.Char, 5)

            pMode.Value = FillParameter(mode)
            ' On insert the id goes as DBNull, and the procedure returns the new id through the
            ' same input/output parameter.
            pIdEditHisto.Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(Id))
            pTypeTiers.Value = FillParameter(CInt(_TypeTiers))
            pNumeroTiers.Value = FillParameter(CodeExterne)
            pCdEdition.Value = FillParameter(CodeModele)
            ' The year travels as its two-digit notation, or DBNull when it is not set.
            pCdAnnee.Value = If(_Annee Is Nothing, CObj(DBNull.Value), CObj(_Annee.Notation2Chiffres))
            pTypeEdition.Value = CByte(TypeEdition)
            ' With no link the record is saved as id 0 and NoLink, the same values a new edition
            ' starts with.
            pExtLinkID.Value = If(ExternalLink Is Nothing, 0, ExternalLink.Id)
            pExtLinkType.Value = CByte(If(ExternalLink Is Nothing, LinkedObject.NoLink, ExternalLink.TypeObjet))
            pCdOrganisme.Value = FillParameter(CodeOrganisme)

            Dim r As QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_EDI_HISTO",
                                                   pMode, pIdEditHisto, pTypeTiers, pNumeroTiers, pCdEdition, pCdAnnee,
                                                   pTypeEdition, pExtLinkID, pExtLinkType, pCdOrganisme)
            Dim success As Boolean = ProcessEntityWithUpdateResults(r)
            ' The new key is taken only after a successful insert that returned a non-null id.
            ' Updates keep their Id.
            If success AndAlso mode = ModeInsert AndAlso pIdEditHisto.Value IsNot Nothing AndAlso pIdEditHisto.Value IsNot DBNull.Value Then
                SetObjectDatabasePrimaryKeyValue(CInt(pIdEditHisto.Value))
            End If
            Return success
        End Function

        ''' <summary>
        ''' Les suivis sont enregistrés après l'insertion, avec le code qu'elle a donné à l'édition.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            ' After an insert, every suivi not marked deleted receives this edition's code and is
            ' saved one by one. The first failure returns False and skips the base step.
            For Each suivi As EditHistoSuiviFact In Suivis
                If suivi.DataState <> DataState.Deleted Then
                    suivi.CodeEditHisto = CodeEditHisto
                    If Not suivi.SaveToDatabase() Then Return False
                End If
            Next
            Return MyBase.DependanceUpdateAfterAdding()
        End Function

        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            ' Suivis are saved before a modification only when they were loaded and have changes.
            ' Suivis never loaded are not read for this.
            If LoadedSuivis AndAlso Suivis IsNot Nothing AndAlso Suivis.IsDirty Then
                If Not Suivis.SaveToDatabase() Then Return False
            End If
            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        ''' <summary>Les suivis sont supprimés avant l'édition.</summary>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            ' The suivi rows are marked deleted and saved before the base deletion, so the edition
            ' row is removed after its dependants. A failed save stops the deletion.
            If Suivis IsNot Nothing Then
                Suivis.DeleteAll()
                If Not Suivis.SaveToDatabase() Then Return False
            End If
            Return MyBase.DependanceUpdateBeforeDeleting()
        End Function

#End Region

#Region "Chargement"

        Private Shared Function ReadData(ByVal idEditHisto As Integer) As DataRow
            Dim worker As SqlServerWorker = InterServicesDataWorker.NewInstance
            ' One row by id from the stored procedure, through a new InterServices worker.
            Return worker.GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_EDI_HISTO_Id", New SqlParameter("@IdEditHisto", idEditHisto))
        End Function

        ''' <summary>Charge une édition historisée suivant son identifiant (Nothing si elle n'existe pas).</summary>
        Public Shared Function Load(ByVal idEditHisto As Integer) As EditHistoFact
            Dim dRow As DataRow = ReadData(idEditHisto)
            ' A missing row returns Nothing rather than an empty edition.
            If dRow IsNot Nothing Then Return New EditHistoFact(dRow, 1)
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
