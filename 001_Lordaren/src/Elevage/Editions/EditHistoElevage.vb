' Stores one historized edition record for livestock products, which is read and written through
' stored procedures in the ede schema. FillEntityFromDataRow hydrates an instance from a row.
' InternalSaveEntityToDatabase writes it back, and on insert it reads back the generated key so
' that DependanceUpdateAfterAdding can stamp the child follow-up records (Suivis) with the parent
' code. The recipient Tiers and the cheptel, order or invoice named by ExternalLink are loaded
' lazily on first access, each behind its own loaded flag. Only the year, recipient type and
' cached Tiers are carried by the custom binary serialization; the other related objects are
' rebuilt on demand.
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Data
Imports GallaTor.Base.Data.DbExpressions
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.Core.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Data
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets
Imports GallaTor.FastSerializer
Imports Lordaren.Elevage.Editions.Publipostages
Imports Microsoft.Data.SqlClient

Namespace Elevage.Editions

    ''' <summary>
    ''' Un enregistrement de la table der index des éditions historisés des produits élevage.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public NotInheritable Class EditHistoElevage

        Inherits BaseLordarenEditHisto
        Implements ITiersInformation

#Region "Champs privés"

        '''<summary>Année de l'édition historisée.</summary>
        Private _Annee As GallaTor.Objets.References.Annee

        '''<summary>Type d'identifiant du destinataire par rapport à l'annuaire.</summary>
        Private _TypeTiers As TypeTiersEnum
        '''<summary>Pas encore réellement chargé</summary>
        <NonSerialized()>
        Private _Loaded_RelatedCheptel As Boolean
        '''<summary>Cheptel du destintaire.</summary>
        <NonSerialized()>
        Private _RelatedCheptel As Cheptel
        '''<summary>Pas encore réellement chargé</summary>
        <NonSerialized()>
        Private _Loaded_RelatedCommande As Boolean
        '''<summary>Commande qui éventuellement a généré cette édition historisée.</summary>
        <NonSerialized()>
        Private _RelatedCommande As Facturation.Objets.Commande
        '''<summary>Pas encore réellement chargé</summary>
        <NonSerialized()>
        Private _Loaded_RelatedFacture As Boolean
        '''<summary>Facture qui éventuellement a généré cette édition historisée.</summary>
        <NonSerialized()>
        Private _RelatedFacture As Facturation.Objets.Facture

#Region "Champs sérialisés"

        ''' <summary>Indique si le destinataire de cette édition est chargé.</summary>
        Private _Loaded_Tiers As Boolean
        ''' <summary>Informations sur le destinataire de cette édition.</summary>
        Private _Tiers As Tiers

#End Region 'Champs sérialisés

#End Region 'Champs privés

#Region "Constructeurs"

#Region "Nouvel objet"

        ''' <summary>Constructeur pour une nouvelle édition historisée.</summary>
        Public Sub New()
            ' Passes the same four authorization rules as the reload constructor, so new and
            ' reloaded instances get the same rule set.
            MyBase.New(RegleAutorisationEntite.AutorisationToutesEditions, RegleAutorisationEntite.AutorisationEditionInvisible, RegleAutorisationEntite.AutorisationEditionInvisible, RegleAutorisationEntite.AutorisationEditionInvisible)
        End Sub

#End Region 'Nouvel objet

#Region "Rechargement"

        ''' <summary>Constructeur pour le chargement d'un objet à partir de la base de données.</summary>
        ''' <param name="dRow">Ligne contenant les données.</param>
        ''' <param name="rowPosition">Position de la ligne dans la collection de lignes.</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Used only by the shared Load functions, always with rowPosition 1.
            MyBase.New(RegleAutorisationEntite.AutorisationToutesEditions, RegleAutorisationEntite.AutorisationEditionInvisible, RegleAutorisationEntite.AutorisationEditionInvisible, RegleAutorisationEntite.AutorisationEditionInvisible, dRow, rowPosition)
        End Sub

#End Region 'Rechargement

#Region "Serialisation"

        ''' <summary>Constructeur permettant la désérialisation du type.</summary>
        ''' <param name="info">Informations de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation.</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Adds nothing of its own: the class-specific state goes through
            ' InternalSerializeOwnedData instead.
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            ' The write order here (year, recipient type, tiers flag, tiers) must match the read
            ' order in InternalDeserializeOwnedData exactly, or every following field is misread.
            writer.WriteObject(_Annee)
            ' The enum is written as an optimized Int32, so the reader must use
            ' ReadOptimizedInt32, not a plain integer read.
            writer.WriteOptimized(CType(_TypeTiers, Integer))

            ' Sending the flag together with the tiers lets a deserialized copy reuse an already
            ' loaded tiers instead of querying it again.
            writer.Write(_Loaded_Tiers)
            writer.WriteObject(_Tiers)

        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _Annee = CType(.ReadObject, GallaTor.Objets.References.Annee)
                ' Converts back from the optimized Int32 written by InternalSerializeOwnedData.
                _TypeTiers = CType(.ReadOptimizedInt32, TypeTiersEnum)

                ' The NonSerialized cheptel, order and invoice flags are not restored here, so
                ' they stay False and those objects reload lazily on first access.
                _Loaded_Tiers = .ReadBoolean
                _Tiers = CType(.ReadObject, Lordaren.InterServices.Objets.Tiers)
            End With

        End Sub

#End Region 'Serialisation

#End Region 'Constructeurs

#Region "Propriétés"

        ''' <summary>Libellé du tiers</summary>
        ''' <value></value>
        Public ReadOnly Property DenominationTiers As String Implements ITiersInformation.DenominationTiers
            Get
                ' Loads the tiers on first use. If it cannot be found, this property and the three
                ' that follow return String.Empty rather than Nothing.
                LoadRelatedTiers()

                If _Tiers IsNot Nothing Then
                    Return _Tiers.DenominationTiers
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>Libellé court du tiers</summary>
        ''' <value></value>
        Public ReadOnly Property DenominationCourteTiers As String Implements ITiersInformation.DenominationCourteTiers
            Get
                LoadRelatedTiers()

                If _Tiers IsNot Nothing Then
                    Return _Tiers.DenominationCourteTiers
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>Commune du tiers</summary>
        ''' <value></value>
        Public ReadOnly Property CommuneTiers As String Implements ITiersInformation.CommuneTiers
            Get
                LoadRelatedTiers()

                If _Tiers IsNot Nothing Then
                    Return _Tiers.Commune
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>Identifiant du tiers</summary>
        ''' <value></value>
        Public ReadOnly Property IdentifiantTiers As String Implements ITiersInformation.IdentifiantTiers
            Get
                LoadRelatedTiers()

                If _Tiers IsNot Nothing Then
                    Return _Tiers.IdentifiantTiers
                Else
                    Return String.Empty
                End If
            End Get
        End Property

#End Region 'Propriétés

#Region "BaseLordarenEditHisto"

        ''' <summary>Retourne les données de l'entité directement depuis la base de données.</summary>
        Protected Overrides ReadOnly Property ReloadDataRow As System.Data.DataRow
            Get
                ' Reuses the same stored procedure as Load(Integer), so a refresh reads exactly
                ' what a fresh load would.
                Return ReadData(Me.Id)
            End Get
        End Property

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                ' Insertion dans la table EDI_HISTO
                Return EdeDataWorker.NewInstance()
            End Get
        End Property

        ''' <summary>
        ''' Runs after the parent insert, when CodeEditHisto is known. Each child that is not
        ''' deleted is stamped with it and saved one at a time, and the first failed save returns
        ''' False at once, leaving the remaining children unsaved.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean

            For Each editHistoSuivi As EditHistoSuiviElevage In Me.Suivis
                If editHistoSuivi.DataState <> DataState.Deleted Then
                    editHistoSuivi.CodeEditHisto = CodeEditHisto

                    If Not editHistoSuivi.SaveToDatabase() Then Return False
                End If
            Next editHistoSuivi

            Return MyBase.DependanceUpdateAfterAdding()

        End Function 'DependanceUpdateAfterAdding

        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean

            ' Saves the children only if they were actually loaded and have pending changes. An
            ' unloaded collection is left alone, so a plain update never triggers a child load.
            If Me.LoadedSuivis AndAlso Suivis IsNot Nothing AndAlso Suivis.IsDirty Then
                If Not Suivis.SaveToDatabase Then
                    Return False
                End If
            End If

            Return MyBase.DependanceUpdateBeforeModifying()

        End Function 'DependanceUpdateBeforeModifying

        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean

            ' Unlike the modify path, there is no LoadedSuivis check here, only a null and dirty
            ' test before the pending child changes are saved.
            If Suivis IsNot Nothing AndAlso Suivis.IsDirty Then
                If Not Suivis.SaveToDatabase Then
                    Return False
                End If
            End If

            Return MyBase.DependanceUpdateBeforeDeleting()

        End Function 'DependanceUpdateBeforeDeleting

        ''' <summary>Rempli les champs de cette classe à partir de la ligne de données fournie.</summary>
        ''' <param name="dRow">Les données à utiliser pour hysdrater l'objet.</param>
        ''' <param name="rowPosition">La position de la ligne dans la collection de lignes.</param>
        ''' <remarks></remarks>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            If (dRow Is Nothing) Then Throw New ArgumentNullException("dRow")

            ' Resets the link to (0, NoLink) before the base fill, so a row with null ExtLinkID or
            ' ExtLinkType leaves no stale link from a previous hydration.
            Me.ExternalLink = New EditLinkedObjectElevage(0, LinkedObject.NoLink)

            MyBase.FillEntityFromDataRow(dRow, rowPosition)

            ' Each column is read only when it is not DBNull, so null columns keep whatever value
            ' the field already held.
            If (Not dRow.IsNull("IdEditHisto")) Then
                Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdEditHisto")))
            End If
            If (Not dRow.IsNull("NumeroTiers")) Then _CodeExterne = dRow("NumeroTiers").ToString
            If (Not dRow.IsNull("CdEdition")) Then _CodeModele = CInt(dRow("CdEdition"))
            If (Not dRow.IsNull("TypeEdition")) Then _TypeEdition = CType(CInt(dRow("TypeEdition")), GallaTor.Objets.Editions.ModeEdition)
            If (Not dRow.IsNull("ExtLinkID")) Then Me.ExternalLink.Id = CInt(dRow("ExtLinkID"))
            ' The stored tinyint is converted to Integer first and then to the enum.
            If (Not dRow.IsNull("ExtLinkType")) Then Me.ExternalLink.TypeObjet = CType(CInt(dRow("ExtLinkType")), LinkedObject)
            If (Not dRow.IsNull("TypeTiers")) Then _TypeTiers = CType(CInt(dRow("TypeTiers")), TypeTiersEnum)
            ' The year is stored as text and rebuilt through the Annee string constructor.
            If (Not dRow.IsNull("CdAnnee")) Then _Annee = New Annee(dRow("CdAnnee").ToString)
            If (Not dRow.IsNull("CdOrganisme")) Then MyBase.CodeOrganisme = dRow("CdOrganisme").ToString
            ' Forces the recipient to be reloaded from the newly read NumeroTiers, since the
            ' cached tiers may belong to the previous data.
            _Loaded_Tiers = False

        End Sub

        ''' <summary>Enregistrement par ede.Action_EDI_HISTO ; une insertion relit l'IdEditHisto créé.</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' InputOutput direction: on insert DBNull is sent and the procedure's generated key
            ' comes back in the same parameter, while other modes send the current Id.
            Dim pIdEditHisto As New SqlParameter("@IdEditHisto", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Id))}
            ' The year goes out in its two-digit notation, and a missing ExternalLink is sent as
            ' Id 0 with type NoLink. OnValidating refuses to go on when the year is missing.
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "ede.Action_EDI_HISTO",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdEditHisto,
                New SqlParameter("@CdEdition", SqlDbType.Int) With {.Value = FillParameter(CodeModele)},
                New SqlParameter("@CdAnnee", SqlDbType.Char, 2) With {.Value = FillParameter(_Annee.Notation2Chiffres)},
                New SqlParameter("@TypeEdition", SqlDbType.TinyInt) With {.Value = FillParameter(CByte(TypeEdition))},
                New SqlParameter("@ExtLinkID", SqlDbType.Int) With {.Value = FillParameter(If(ExternalLink Is Nothing, 0, ExternalLink.Id))},
                New SqlParameter("@ExtLinkType", SqlDbType.TinyInt) With {.Value = FillParameter(CByte(If(ExternalLink Is Nothing, LinkedObject.NoLink, ExternalLink.TypeObjet)))},
                New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(CodeOrganisme)},
                New SqlParameter("@TypeTiers", SqlDbType.Int) With {.Value = FillParameter(CInt(_TypeTiers))},
                New SqlParameter("@NumeroTiers", SqlDbType.VarChar, 16) With {.Value = FillParameter(CodeExterne)}))
            ' The new key is read back only after a successful insert. The Suivis children need it
            ' in DependanceUpdateAfterAdding.
            If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdEditHisto.Value))
            Return ok
        End Function

        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            MyBase.OnValidating(e)

            ' Loads the follow-up records before checking, so the child collection is in memory
            ' for the validation that follows.
            Me.LoadRelatedSuivis()

            ' The checks run in order and stop at the first failure, so when both the year and the
            ' issuing body are missing, only the year warning is shown.
            If Me.Annee Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'année de cette édition historisée est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If Me.Organisme Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme émetteur de cette édition historisée est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

        End Sub 'OnValidating

#End Region 'BaseLordarenEditHisto

#Region "BaseEditHisto"

        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                ' The business identity is just the numeric Id written in invariant format.
                Return Id.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Edition historisée"
            End Get
        End Property

#End Region 'BaseEditHisto

#Region "IEditHisto"

        Public Overrides Property CodeExterne As String
            Get
                Return MyBase.CodeExterne
            End Get
            Set(ByVal value As String)
                ' Changing the external code drops the cached tiers and clears its loaded flag, so
                ' the next read loads the tiers that matches the new code. _TypeTiers is left
                ' unchanged here.
                If Not Equals(CodeExterne, value) Then
                    ' Change notifications name every derived tiers property, because each of them
                    ' is computed from _Tiers.
                    OnPropertyChanging("Tiers", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers")

                    _Tiers = Nothing
                    _Loaded_Tiers = False
                    MyBase.CodeExterne = value

                    OnPropertyChanged("Tiers", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers")
                End If
            End Set
        End Property

        Public Shadows ReadOnly Property Suivis As EditHistoSuiviElevageCollection
            Get
                ' Narrows the base collection to its livestock type. The cast fails if the base
                ' holds any other collection type.
                Return CType(MyBase.Suivis, EditHistoSuiviElevageCollection)
            End Get
        End Property

        ''' <summary>Le dernier envoi (rang le plus élevé) du document, Nothing s'il n'en a aucun.</summary>
        Public ReadOnly Property DernierSuivi As EditHistoSuiviElevage
            Get
                If Suivis Is Nothing Then Return Nothing
                ' OrderBy is stable, so when several follow-ups share the highest Rang, the last
                ' of them in collection order is returned. An empty collection gives Nothing.
                Return Suivis.OrderBy(Function(s) s.Rang).LastOrDefault()
            End Get
        End Property

        ''' <summary>Charge la collection des suivis de l'objet.</summary>
        Protected Overrides Sub LoadRelatedSuivis()
            ' Guards against re-entering while a load is in progress and against reloading a
            ' collection that is already loaded.
            If LoadingSuiviEncours OrElse Me.LoadedSuivis Then Return

            BeginLoadingSuivi()

            ' Désabonnement aux notifications.
            If Suivis IsNot Nothing Then
                ' Unsubscribes from the old collection before replacing it, so the old collection
                ' no longer triggers notifications on this entity.
                RemoveHandler Suivis.ListChanged, AddressOf HandleSubCollectionsListChanged
            End If

            ' Rechargement des données.
            InternalSetSuivis(EditHistoSuiviElevageCollection.Load(Id))

            ' Abonnement aux notifications.
            AddHandler Suivis.ListChanged, AddressOf HandleSubCollectionsListChanged

            EndLoadingSuivi()
        End Sub

        ''' <summary>
        ''' Fetches the template from the livestock catalogue and throws if the catalogue has no
        ''' entry for this id.
        ''' </summary>
        Protected Overrides Function GiveModele(ByVal idModele As Integer) As BaseModeleEdition
            ' Convertion du modèle dans la classe héritière
            Dim value As ElevageModeleEdition = ElevageEditionsCatalogue.NewInstance.GetEdition(idModele)

            If value Is Nothing Then
                Throw New InvalidOperationException("Impossible de charger le modèle d'édition <IdEdition={0}> pour l'afficher dans <EditHisto>.".ToFormatInvariant(idModele))
            End If

            Return value
        End Function

        Public Shadows Property Annee As GallaTor.Objets.References.Annee
            Get
                Return _Annee
            End Get
            Set(ByVal value As GallaTor.Objets.References.Annee)
                ' Notifications are raised only when the value really changes.
                If Not Equals(_Annee, value) Then
                    OnPropertyChanging("Annee")

                    _Annee = value

                    OnPropertyChanged("Annee")
                End If
            End Set
        End Property

        Public Shadows Property Organisme As Lordaren.InterServices.Objets.Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(ByVal value As Lordaren.InterServices.Objets.Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        Public Shadows Property CodeOrganisme As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

#End Region 'IEditHisto

#Region "Propriétés"

        Public Shadows Property ExternalLink As EditLinkedObjectElevage
            Get
                ' Narrows the base link to its livestock type. FillEntityFromDataRow always
                ' assigns that type before anything reads it.
                Return CType(MyBase.ExternalLink, EditLinkedObjectElevage)
            End Get
            Set(ByVal value As EditLinkedObjectElevage)
                MyBase.ExternalLink = value
            End Set
        End Property

        ''' <summary>Active la résolution de la propriété.</summary>
        Public ReadOnly Property LinkedCheptel As Cheptel
            Get
                ' Resolved once and cached, even when the result is Nothing. Later reads return
                ' the cached value until the loaded flag is reset.
                LoadRelatedCheptel()
                Return _RelatedCheptel
            End Get
        End Property

        ''' <summary>Facture qui a éventuellement généré cette commande historisée.</summary>
        Public ReadOnly Property LinkedFacture As Facturation.Objets.Facture
            Get
                LoadRelatedFacture()
                Return _RelatedFacture
            End Get
        End Property

        ''' <summary>Commande qui a éventuellement généré cette commande historisée.</summary>
        Public ReadOnly Property LinkedCommande As Facturation.Objets.Commande
            Get
                LoadRelatedCommande()
                Return _RelatedCommande
            End Get
        End Property

        Public Property Tiers() As Lordaren.InterServices.Objets.Tiers
            Get
                LoadRelatedTiers()
                Return _Tiers
            End Get
            Set(ByVal value As Lordaren.InterServices.Objets.Tiers)
                ' A null tiers or a null NumeroTiers gives an empty code and the enum's default
                ' value as the recipient type.
                Dim newCodeExterne As String = If(value Is Nothing OrElse value.NumeroTiers Is Nothing, String.Empty, value.NumeroTiers.Numero)
                Dim newTypeTiers As TypeTiersEnum = If(value Is Nothing OrElse value.NumeroTiers Is Nothing, Nothing, value.NumeroTiers.TypeTiers)

                ' Only the code number is compared. Assigning a tiers with the same number but a
                ' different type, or a null tiers when the code is already empty, changes nothing.
                If Not Equals(CodeExterne, newCodeExterne) Then
                    OnPropertyChanging("Tiers", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers")

                    _Tiers = value
                    _TypeTiers = newTypeTiers
                    MyBase.CodeExterne = newCodeExterne
                    ' The tiers assigned here counts as loaded, so no database lookup follows.
                    _Loaded_Tiers = True

                    OnPropertyChanged("Tiers", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers")
                End If
            End Set
        End Property

        ''' <summary>Le modèle qui a servi à éditer ce contenu.</summary>
        Public Shadows ReadOnly Property Modele As ElevageModeleEdition
            Get
                Return CType(MyBase.Modele, ElevageModeleEdition)
            End Get
        End Property

        ''' <summary>Représente une vue (une projection) de l'historique représenté par cette instance avec uniquement les informations principales de chaque édition du même genre.</summary>
        ''' <value></value>
        Public ReadOnly Property EditHistoViewCollection As EditHistoViewElevageCollection
            Get
                ' The previous state is captured and restored in the Finally block, so it comes
                ' back even if building the view throws.
                Dim previousState As Guid = LockDateStateValue()

                Try
                    Return EditHistoViewElevageCollection.NewInstance(Me)
                Finally
                    UnlockDataStateValue(previousState)
                End Try
            End Get
        End Property

#End Region 'Propriétés

#Region "Méthodes"

        ''' <summary>Charge le tiers de référence si ce n'est pas déjà fait.</summary>
        Private Sub LoadRelatedTiers()
            If _Loaded_Tiers Then Return

            ' Looks the tiers up from the external code combined with the stored recipient type.
            _Tiers = Lordaren.InterServices.Objets.Tiers.LoadTiers(New IdentifiantTiers(CodeExterne, _TypeTiers))

            If _Tiers Is Nothing Then
                ' Clearing the code goes through the CodeExterne setter, which resets
                ' _Loaded_Tiers to False and raises change notifications. Setting the flag on the
                ' following line is therefore what stops a repeated lookup.
                CodeExterne = String.Empty
            End If

            _Loaded_Tiers = True
        End Sub

        ''' <summary>Charge l'entité de référence si ce n'est pas déjà fait.</summary>
        Private Sub LoadRelatedCheptel()
            If _Loaded_RelatedCheptel Then Return

            ' Only a link of type Cheptel resolves a herd, built from the country code "FR" and
            ' the external code rather than from ExternalLink.Id. Any other link type caches
            ' Nothing.
            If ExternalLink.TypeObjet = LinkedObject.Cheptel Then
                _RelatedCheptel = Cheptel.Load(New IdentifiantCheptel("FR", CodeExterne))
            Else
                _RelatedCheptel = Nothing
            End If

            _Loaded_RelatedCheptel = True
        End Sub

        Private Sub LoadRelatedCommande()
            If _Loaded_RelatedCommande Then Return

            ' The order is loaded from ExternalLink.Id, and only when the link type is Commande.
            If ExternalLink.TypeObjet = LinkedObject.Commande Then
                _RelatedCommande = Facturation.Objets.Commande.Load(ExternalLink.Id)
            Else
                _RelatedCommande = Nothing
            End If

            _Loaded_RelatedCommande = True
        End Sub

        Private Sub LoadRelatedFacture()
            If _Loaded_RelatedFacture Then Return

            ' Same pattern as the order: the invoice is loaded by ExternalLink.Id, and only when
            ' the link type is Facture.
            If ExternalLink.TypeObjet = LinkedObject.Facture Then
                _RelatedFacture = Facturation.Objets.Facture.Load(ExternalLink.Id)
            Else
                _RelatedFacture = Nothing
            End If

            _Loaded_RelatedFacture = True
        End Sub

        Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.ListChangedEventArgs)
            ' Notifications from any collection other than Suivis are ignored.
            Dim isSynchronizing As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)

            If sender Is Suivis Then
                If isSynchronizing Then
                    ' A change that comes from synchronization is reported through
                    ' OnPropertyChangedWithKeepDatastate instead of OnPropertyChanged.
                    OnPropertyChangedWithKeepDatastate("Suivis")
                Else
                    OnPropertyChanged("Suivis")
                End If
            End If

        End Sub

#Region "Chargement"

        Private Shared Function ReadData(ByVal idEditHisto As Integer) As System.Data.DataRow
            Dim worker As SqlServerWorker = EdeDataWorker.NewInstance

            Dim paramCodeEdithisto As New SqlParameter("@IdEditHisto", idEditHisto)

            ' Returns the row from ede.sp_get_EDI_HISTO_Id. The caller treats Nothing as "not
            ' found".
            Return worker.GetDataRow(CommandType.StoredProcedure, "ede.sp_get_EDI_HISTO_Id", paramCodeEdithisto)

        End Function

        ''' <summary>Charge une édition historisée en mémoire suivant son identifiant.</summary>
        ''' <param name="idEditHisto">Identifant de l'entité.</param>
        ''' <returns>Une entité si elle existe sinon Nothing.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal idEditHisto As Integer) As EditHistoElevage
            Dim dRow As DataRow = ReadData(idEditHisto)

            ' When the id has no row, the function returns Nothing instead of throwing.
            If dRow IsNot Nothing Then
                Return New EditHistoElevage(dRow, 1)
            End If

            Return Nothing
        End Function

        ''' <summary>Charge une édition historisée en mémoire suivant son lien externe.</summary>
        ''' <param name="extLink">Lien externe de l'entité à charger.</param>
        ''' <returns>Une entité si elle existe sinon Nothing.</returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal extLink As EditLinkedObjectElevage) As EditHistoElevage
            If extLink Is Nothing Then Throw New ArgumentNullException("extLink")

            Dim worker As SqlServerWorker = EdeDataWorker.NewInstance

            Dim paramExtLinkIdObj As New SqlParameter("@ExtLinkID", extLink.Id)
            ' The enum is boxed with CObj so that the SqlParameter constructor taking (name,
            ' value) is used.
            Dim paramExtLinkType As New SqlParameter("@ExtLinkType", CObj(extLink.TypeObjet))

            Dim dRow As DataRow = worker.GetDataRow(CommandType.StoredProcedure, "ede.sp_get_EDI_HISTO_ExtLink",
                                paramExtLinkIdObj, paramExtLinkType)

            ' Returns one entity from the row returned by GetDataRow, or Nothing when no edition
            ' carries this link.
            If dRow IsNot Nothing Then
                Return New EditHistoElevage(dRow, 1)
            End If

            Return Nothing
        End Function

#End Region 'Chargement

#End Region 'Méthodes

    End Class 'EditHistoElevage

End Namespace
