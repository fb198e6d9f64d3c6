' Maps a payment lot to and from its database row through stored procedures, and keeps its lazily
' loaded invoice collection in step with it. LotPaiements loads invoices on first access to
' Factures and listens to the collection's ListChanged event, so invoice edits surface as property
' changes of the lot. Saving runs dependent saves around the lot's own save: invoices are written
' after an insert, before an update and before a delete. LotPaiementsCollection loads the lots of
' one year and organisme and can optionally load each lot's invoices and totals as rows arrive.
' LotPaiementsUpdatedEventArgs carries a copy of a lot with the action performed on it.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Exceptions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets

Namespace Objets

    ''' <summary>
    ''' Représente un "lot de paiements": Un lot de remboursement ou de paiement est constitué du regroupement par "bénéficiaire" d'un ensemble
    ''' de facture payés ou remboursés avec le même règlement (même mode, même montant, même banque).
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class LotPaiements
        Inherits BaseLordarenUpdatableDataEntity
        Implements ICopyable(Of LotPaiements)

        '''' Définition des propriétés "membres" de l'entité "LotPaiements" (anciennement "Paiement" dans SAFi) ''''
#Region "Propriétés membres"

#Region "Propriétés stockées en base"

        ''' <summary>
        ''' Fields mapped to the lot's columns: FillEntityFromDataRow sets them,
        ''' InternalSaveEntityToDatabase sends them as procedure parameters, and the fast serializer
        ''' writes them in this same order.
        ''' </summary>
        Private _Annee As Annee
        ''' <summary>
        ''' Only read from the row: no setter or save parameter writes it, and the value 0 makes
        ''' LibelleNumeroLot and LibelleNumeroLotComplet return "N/A".
        ''' </summary>
        Private _NumLot As Int16
        Private _DtCreation As Date

        ''' <summary>
        ''' A null DtCompta column maps to DateTime's default value, which HasValidation and Delete
        ''' compare against through "Nothing"; ValiderLot sets it and OterValidationLot clears it.
        ''' </summary>
        Private _DtCompta As DateTime
        Private _Commentaire As String
        Private _Libelle As String

#End Region

#Region "Propriétés liées à d'autres entités"

        ''' <summary>
        ''' True once _Factures holds a load result; FillEntityFromDataRow clears it, so the next
        ''' Factures access reloads the invoices for the refreshed row.
        ''' </summary>
        Private _Loaded_Factures As Boolean
        Private _Factures As FactureCollection

#End Region

#End Region

        '''' Définition des méthodes liées à la création de l'entité métier ''''
#Region "Constructeurs"

        ''' <summary>
        ''' Créer une instance de la classe "LotPaiements"
        ''' </summary>
        Public Sub New()
            ' The first rule passed is ModifieeParModuleFacturation and the other three are
            ' ModifieeParModulePaiement; the same four rules are repeated in the DataRow
            ' constructor.
            MyBase.New(RegleAutorisationEntite.ModifieeParModuleFacturation,
                  RegleAutorisationEntite.ModifieeParModulePaiement,
                  RegleAutorisationEntite.ModifieeParModulePaiement,
                  RegleAutorisationEntite.ModifieeParModulePaiement)
            ' Only the date part of the current time is kept, so a new lot passes the
            ' creation-date check in OnValidating without further input.
            _DtCreation = Date.Now.Date
        End Sub

        ''' <summary>
        ''' Used by Load with rowPosition 1; the base constructor receives the row, and the row's
        ''' columns are read in FillEntityFromDataRow.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(RegleAutorisationEntite.ModifieeParModuleFacturation,
                  RegleAutorisationEntite.ModifieeParModulePaiement,
                  RegleAutorisationEntite.ModifieeParModulePaiement,
                  RegleAutorisationEntite.ModifieeParModulePaiement,
                  dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            'Inspiré de : http://msdn.microsoft.com/en-us/library/ms229752.aspx
            MyBase.GetObjectData(info, context) 'Affecte les infos sur l'objet papa
        End Sub

        ''' <summary>
        ''' The base class writes its own data first; the field order below must match
        ''' InternalDeserializeOwnedData exactly, as the reader has no field names to go by.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .WriteObject(_Annee)
                .WriteOptimized(_NumLot)
                .WriteOptimized(_DtCreation)
                .WriteOptimized(_DtCompta)
                .WriteOptimized(_Commentaire)
                .WriteOptimized(_Libelle)
                ' The loaded flag travels with the collection, so a deserialized lot with
                ' _Loaded_Factures True reuses the serialized invoices instead of querying again.
                .Write(_Loaded_Factures)
                .WriteObject(_Factures)
            End With

        End Sub

        ''' <summary>
        ''' Reads in the same order the writer used: base data, then Annee, number, the two dates,
        ''' the two strings, the flag and the invoice collection.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _Annee = DirectCast(.ReadObject(), Annee)
                _NumLot = .ReadOptimizedInt16
                _DtCreation = .ReadOptimizedDateTime
                _DtCompta = .ReadOptimizedDateTime
                _Commentaire = .ReadOptimizedString
                _Libelle = .ReadOptimizedString
                _Loaded_Factures = .ReadBoolean
                _Factures = DirectCast(.ReadObject(), FactureCollection)
                ' The ListChanged handler is attached again here, so edits to the deserialized
                ' invoices still raise a Factures change on this lot; a Nothing collection is left
                ' without a handler.
                If _Factures IsNot Nothing Then AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
            End With

        End Sub

#End Region

        ''' <summary>
        ''' Typed wrapper over CopyCore; LotPaiementsUpdatedEventArgs relies on it to store its own
        ''' instance of the lot.
        ''' </summary>
        Public Function Copy() As LotPaiements Implements ICopyable(Of LotPaiements).Copy
            Return DirectCast(CopyCore(), LotPaiements)
        End Function

        ''' <summary>
        ''' Re-reads the row through the same procedure as Load, keyed by the current primary key
        ''' value.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(IdLotPaiements)
            End Get
        End Property

        ''' <summary>
        ''' A new worker instance is returned on each access rather than a shared one.
        ''' </summary>
        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        ''' <summary>
        ''' Called with a row from dbo.sp_get_FAC_LOTPAIEMENTS; the column names below must match
        ''' that procedure's result set.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' The primary key is set first, because IdLotPaiements and IdentiteEntiteMetier read
            ' it back from DatabasePrimaryKeyValue.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdLotPaiements")))
            MyBase.CodeOrganisme = dRow("CdOrganisme").ToString
            _Annee = New Annee(dRow("CdAnnee").ToString)
            ' CShort throws if NumLot is null or does not fit in Int16, since this column is not
            ' tested with IsNull.
            _NumLot = CShort(dRow("NumLot"))
            _DtCreation = CDate(dRow("DtCreation"))
            _Commentaire = If(Not dRow.IsNull("Commentaire"), dRow("Commentaire").ToString, Nothing)
            ' A null column yields DateTime's default value, which HasValidation then reports as
            ' not validated.
            _DtCompta = If(Not dRow.IsNull("DtCompta"), CDate(dRow("DtCompta")), Nothing)
            ' When the column is null, _Libelle is reset to Nothing.
            If Not dRow.IsNull("Libelle") Then
                _Libelle = dRow("Libelle").ToString
            Else
                _Libelle = Nothing
            End If

            _Loaded_Factures = False
        End Sub

        ''' <summary>
        ''' Le code comptabilité est celui de l'organisme ; la clé créée revient dans IdLotPaiements.
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' The key is sent both ways: DBNull on insert so the procedure can create it, the
            ' current id otherwise; on return it carries the new key.
            Dim pIdLotPaiements As New Microsoft.Data.SqlClient.SqlParameter("@IdLotPaiements", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(IdLotPaiements))}
            ' @CdAnnee is read from _Annee.Notation2Chiffres, so _Annee must not be Nothing when
            ' this runs; OnValidating rejects a lot without one.
            Dim qr = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_LOTPAIEMENTS",
                                     New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                                     New Microsoft.Data.SqlClient.SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3) With {.Value = FillParameter(CodeComptabilite)},
                                     pIdLotPaiements,
                                     New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(CodeOrganisme)},
                                     New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", SqlDbType.Char, 2) With {.Value = FillParameter(_Annee.Notation2Chiffres)},
                                     New Microsoft.Data.SqlClient.SqlParameter("@DtCreation", SqlDbType.DateTime) With {.Value = FillParameter(_DtCreation)},
                                     New Microsoft.Data.SqlClient.SqlParameter("@Commentaire", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Commentaire)},
                                     New Microsoft.Data.SqlClient.SqlParameter("@DtCompta", SqlDbType.DateTime) With {.Value = FillParameter(_DtCompta)},
                                     New Microsoft.Data.SqlClient.SqlParameter("@Libelle", SqlDbType.VarChar, 100) With {.Value = FillParameter(_Libelle)})
            Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
            ' The returned key is applied only for a successful insert with a non-null value, so
            ' failed inserts or updates leave the existing primary key unchanged.
            If success AndAlso mode = ModeInsert AndAlso pIdLotPaiements.Value IsNot Nothing AndAlso pIdLotPaiements.Value IsNot DBNull.Value Then
                SetObjectDatabasePrimaryKeyValue(CInt(pIdLotPaiements.Value))
            End If
            Return success
        End Function

        ''' <summary>
        ''' Runs once the lot's insert has produced its key: each invoice not marked deleted gets
        ''' that key and is saved, and the first failed save stops the loop and returns False.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            For Each facture As Facture In Me.Factures
                If facture.DataState <> DataState.Supprimee Then
                    facture.SetCodeLotPaiements(Me.IdLotPaiements)
                    If Not facture.SaveToDatabase() Then Return False
                End If
            Next

            Return MyBase.DependanceUpdateAfterAdding()
        End Function

        ''' <summary>
        ''' Invoices are saved before the lot only when they were already loaded and have pending
        ''' changes, so an update never triggers a load just to check them.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            If _Loaded_Factures AndAlso Me.Factures IsNot Nothing AndAlso Me.Factures.IsDirty Then
                If Not Me.Factures.SaveToDatabase Then Return False
            End If

            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        ''' <summary>
        ''' Unlike the update path, reading Factures here loads the invoices if needed, so invoices
        ''' detached by Delete are written before the lot's delete.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            If Me.Factures IsNot Nothing AndAlso Me.Factures.IsDirty Then
                If Not Me.Factures.SaveToDatabase Then Return False
            End If

            Return MyBase.DependanceUpdateBeforeDeleting()
        End Function

        ''' <summary>
        ''' Checks run in a fixed order (organisme, year, label, creation date) and stop at the
        ''' first failure, so the user sees one warning per validation attempt.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            If MyBase.Organisme Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme émetteur de ce lot de paiements est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If _Annee Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'année de ce lot de paiements est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If String.IsNullOrEmpty(_Libelle) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le libellé de ce lot de paiements est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' A Date compared with Nothing tests for DateTime's default value, which only occurs
            ' if the creation date was never set or was read as such.
            If _DtCreation = Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date de création de ce lot de paiements est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

        End Sub

        ''' <summary>
        ''' A lot with an accounting date is refused with a message and never reaches the base
        ''' Delete; otherwise each invoice is detached from the lot first, loading them if not yet
        ''' loaded.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            If _DtCompta <> Nothing Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, "Ce lot de paiements ne peut être supprimé car il possède une date de transmission à la comptabilité !")
                Return False 'Pas de MyBase.Delete ici
            End If

            'Ote le rattachement des paiements au lot de paiements
            If Factures.Count > 0 Then
                ' The detachments are saved through DependanceUpdateBeforeDeleting when the base
                ' delete runs, since that step saves dirty invoices before the lot is removed.
                For Each fact As Facture In Factures
                    fact.OterRattachementLotPaiements()
                Next
            End If

            Return MyBase.Delete()
        End Function

        ''' <summary>
        ''' The numeric key as an invariant string, so a new unsaved lot shows whatever value the
        ''' key holds before insert.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return IdLotPaiements.ToNumberInvariantString
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Lot de paiement"
            End Get
        End Property

#Region "Propriétés exposées de l'objet"

        ''' <summary>
        ''' Retourne l'identifiant (dans Interservices) de cet enregistrement de lot de paiements
        ''' </summary>
        Public ReadOnly Property IdLotPaiements() As Integer
            Get
                ' CInt throws if the base key value cannot be converted, so this assumes the key
                ' was set as an integer by SetObjectDatabasePrimaryKeyValue.
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>
        ''' Retourne ou fixe l'année du lot de paiements
        ''' </summary>
        Public Property Annee() As Annee
            Get
                Return _Annee
            End Get
            Set(ByVal value As Annee)
                ' Object.Equals treats two Nothing values as equal and otherwise calls the
                ' instance's Equals, so the change events fire only on a real change.
                If Not Equals(_Annee, value) Then
                    OnPropertyChanging("Annee")
                    _Annee = value
                    OnPropertyChanged("Annee")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Retourne le numéro du LotPaiements; en fait l'identifiant numérique du LotPaiements pour ce jour
        ''' </summary>
        Public ReadOnly Property NumeroLot() As Int16
            Get
                Return _NumLot
            End Get
        End Property

        ''' <summary>
        ''' Retourne le numéro de lot formaté à 3 chiffres, ou "N/A" si pas numéroté
        ''' </summary>
        Public ReadOnly Property LibelleNumeroLot() As String
            Get
                ' The Int16 converts to Boolean: any non-zero number is True, so only 0 gives
                ' "N/A"; for 7 the result is the 3-digit form of 7 from ToNumberFixedString.
                If _NumLot Then
                    Return _NumLot.ToNumberFixedString(3)
                Else
                    Return "N/A"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne le numéro de lot complet calculé à partir du n° de LP sur 3 chiffres,
        ''' du code comptable de l'organisme auquel est rattaché les paiements, et de l'année
        ''' </summary>
        Public ReadOnly Property LibelleNumeroLotComplet() As String
            Get
                ' All four conditions are needed: an organisme with accounting, a year and a
                ' non-zero number; any missing one returns "N/A".
                If Organisme IsNot Nothing AndAlso Organisme.HasComptabilite AndAlso _Annee IsNot Nothing AndAlso _NumLot Then
                    ' Parts are joined without separators after the dash: for lot 7 the result is
                    ' "LP", the 3-digit form of 7, "-", the accounting code, then the year's
                    ' two-character notation.
                    Return "LP{0}-{1}{2}".ToFormatInvariant(LibelleNumeroLot, Organisme.CodeComptabilite, _Annee.Notation2Chiffres)
                Else
                    Return "N/A"
                End If
            End Get
        End Property

        ''' <summary>
        ''' Retourne la date de compatibilité du lot de paiements si exporté en comptabilité (sinon retourne "Nothing")
        ''' </summary>
        Public ReadOnly Property DateCompta() As DateTime
            Get
                Return _DtCompta
            End Get
        End Property

        ''' <summary>
        ''' retourne la date de création du lot
        ''' </summary>
        Public ReadOnly Property DateCreation() As Date
            Get
                Return _DtCreation
            End Get
        End Property

        ''' <summary>
        ''' Retourne ou fixe l'entité organisme auquel sont rattachés ces paiements (pour compta différentes)
        ''' </summary>
        Public Shadows Property Organisme() As InterServices.Objets.Organisme
            Get
                Return MyBase.Organisme
            End Get
            Set(ByVal value As InterServices.Objets.Organisme)
                MyBase.Organisme = value
            End Set
        End Property

        ''' <summary>
        ''' Retourne ou fixe le code de l'entité organisme auquel sont rattachés ces paiements (si besoin de chargement)
        ''' </summary>
        Public Shadows Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        ''' <summary>
        ''' Retourne ou fixe le commentaire libre spécifique sur cet enregistrement du lot de paiements
        ''' </summary>
        Public Property Commentaire() As String
            Get
                Return _Commentaire
            End Get
            Set(ByVal value As String)
                If Not Equals(_Commentaire, value) Then
                    OnPropertyChanging("Commentaire")
                    _Commentaire = value
                    OnPropertyChanged("Commentaire")
                End If
            End Set
        End Property

        Public Property Libelle() As String
            Get
                Return _Libelle
            End Get
            Set(ByVal value As String)
                If Not Equals(_Libelle, value) Then
                    OnPropertyChanging("Libelle")
                    _Libelle = value
                    OnPropertyChanged("Libelle")
                End If
            End Set
        End Property

#End Region

#Region "Propriétés liées à d'autres entités"

        ''' <summary>
        ''' Retourner l'ensemble des paiements associés à ce lot de paiements
        ''' </summary>
        Public ReadOnly Property Factures() As FactureCollection
            Get
                ' Every read goes through LoadRelatedFactures, so the first access queries the
                ' database and later ones return the cached collection.
                LoadRelatedFactures()
                Return _Factures
            End Get
        End Property

        Public ReadOnly Property NombrePaiements() As Integer
            Get
                ' Counting through Factures loads the invoices if they are not loaded yet.
                Return Factures.Count
            End Get
        End Property

        Public ReadOnly Property TotalHT() As Decimal
            Get
                ' Each invoice is rounded to 2 decimals before summing, so two amounts of 10.004
                ' give 20.00 here, while rounding the sum would give 20.01; TotalTva and TotalTtc
                ' follow the same rule.
                Return Factures.Sum(Function(f) Decimal.Round(f.Net.HT, 2))
            End Get
        End Property

        Public ReadOnly Property TotalTva() As Decimal
            Get
                Return Factures.Sum(Function(f) Decimal.Round(f.Net.Tva, 2))
            End Get
        End Property

        Public ReadOnly Property TotalTtc() As Decimal
            Get
                Return Factures.Sum(Function(f) Decimal.Round(f.Net.Ttc, 2))
            End Get
        End Property

        ''' <summary>
        ''' True once an accounting date is set, which is also the condition that makes Delete
        ''' refuse.
        ''' </summary>
        Public ReadOnly Property HasValidation() As Boolean
            Get
                Return (_DtCompta <> Nothing)
            End Get
        End Property

        Public Sub LoadFactures()
            LoadRelatedFactures()
        End Sub

        ''' <summary>
        ''' Does nothing when already loaded; otherwise the handler is moved from the old collection
        ''' to the new one, so only the current collection notifies this lot.
        ''' </summary>
        Private Sub LoadRelatedFactures()
            If Not _Loaded_Factures Then
                If _Factures IsNot Nothing Then RemoveHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Factures = FactureCollection.Load(Me)
                ' A Nothing load result is replaced by an empty collection, so Factures never
                ' returns Nothing after a load.
                If _Factures Is Nothing Then _Factures = FactureCollection.NewInstance
                AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged

                _Loaded_Factures = True
            End If
        End Sub

        ''' <summary>
        ''' The change events bracket the write so listeners see DateCompta change; the stored value
        ''' is today's date without time.
        ''' </summary>
        Public Sub ValiderLot()
            OnPropertyChanging("DateCompta")
            _DtCompta = Date.Now.Date
            OnPropertyChanged("DateCompta")
        End Sub

        ''' <summary>
        ''' Returns the accounting date to DateTime's default value, which makes HasValidation False
        ''' and allows Delete again.
        ''' </summary>
        Public Sub OterValidationLot()
            OnPropertyChanging("DateCompta")
            _DtCompta = Nothing
            OnPropertyChanged("DateCompta")
        End Sub

        ''' <summary>
        ''' Orders are rewritten in two saved passes: with three invoices, the first pass stores
        ''' 20000, 20001 and 20002, the second 1, 2 and 3, so no intermediate save has two invoices
        ''' sharing a small order value.
        ''' </summary>
        Public Sub RenumeroterFactures()
            ' ordre is Int16, so values run from 20000 up to Int16's 32767 in the first pass.
            Dim ordre As Int16 = 20000

            For Each fact As Facture In Factures
                fact.SetOrdreLotPaiements(ordre)
                ordre += 1
            Next

            ' Both calls save the lot, whose update path saves the loaded, dirty invoices before
            ' the lot itself; their return values are not checked.
            SaveToDatabase()

            ordre = 1

            For Each fact As Facture In Factures
                fact.SetOrdreLotPaiements(ordre)
                ordre += 1
            Next

            SaveToDatabase()
        End Sub

        ''' <summary>
        ''' A new collection is filled in ascending OrdreLotPaiements order and swapped in, with the
        ''' ListChanged handler moved from the old collection to the new one.
        ''' </summary>
        Public Sub TrierFactures()
            If Factures Is Nothing Then Return

            OnPropertyChanging("Factures")

            Dim sourceTriee As FactureCollection = FactureCollection.NewInstance()
            ' Fill receives True then False, the same flag pair LoadAnneeOrga passes for its own
            ' Fill.
            sourceTriee.Fill(True, False, Factures.OrderBy(Function(fact) fact.OrdreLotPaiements))
            RemoveHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
            _Factures = sourceTriee
            AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged

            ' The keep-datastate notification is the one HandleSubCollectionsListChanged uses for
            ' sync updates, instead of OnPropertyChanged.
            OnPropertyChangedWithKeepDatastate("Factures")
        End Sub

        Public Sub TrierFacturesDescending()
            If Factures Is Nothing Then Return

            OnPropertyChanging("Factures")

            Dim sourceTriee As FactureCollection = FactureCollection.NewInstance
            ' Same as TrierFactures but ordered from the highest OrdreLotPaiements down.
            sourceTriee.Fill(True, False, Factures.OrderByDescending(Function(fact) fact.OrdreLotPaiements))
            RemoveHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
            _Factures = sourceTriee
            AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged

            OnPropertyChangedWithKeepDatastate("Factures")
        End Sub

        Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            ' GetElementIsProcessingMajSync decides which notification is raised: the
            ' keep-datastate variant during sync updates, OnPropertyChanged otherwise.
            Dim bProcessingIsMajSync As Boolean = GetElementIsProcessingMajSync(e)

            ' Events from a collection that is no longer _Factures are ignored, so a collection
            ' detached without removing its handler changes nothing.
            If sender Is _Factures Then
                If bProcessingIsMajSync Then
                    OnPropertyChangedWithKeepDatastate("Factures")
                Else
                    OnPropertyChanged("Factures")
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Shared by Load and ReloadDataRow, so both read the lot through
        ''' dbo.sp_get_FAC_LOTPAIEMENTS with the same key parameter.
        ''' </summary>
        Private Shared Function ReadData(ByVal idLotPaiement As Integer) As DataRow
            Return InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                                                                                "dbo.sp_get_FAC_LOTPAIEMENTS", _
                                                                                                                New Microsoft.Data.SqlClient.SqlParameter("@IdLotPaiements", idLotPaiement))
        End Function

        Public Shared Function Load(ByVal idLotPaiement As Integer) As LotPaiements
            ' Zero or negative ids return Nothing without any database call.
            If idLotPaiement <= 0 Then Return Nothing

            Dim dRow As DataRow = ReadData(idLotPaiement)
            ' No row also yields Nothing, so callers cannot tell a missing lot from an invalid id.
            If dRow Is Nothing Then Return Nothing Else Return New LotPaiements(dRow, 1)
        End Function

    End Class

    ''' <summary>
    ''' Holds the lots of one year and organisme; the two flags let a load also bring in each lot's
    ''' invoices and their totals.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class LotPaiementsCollection
        Inherits BaseUpdatableDataEntityCollection(Of LotPaiements)

#Region "Propriétés membres"

        ''' <summary>
        ''' Mémorise si les paiements de cet enregistrement de lot de paiements doivent être chargés
        ''' avec l'enregistrement principal de lot de paiements
        ''' </summary>
        Private _ForceLoadFactures As Boolean
        ''' <summary>
        ''' Mémorise si les statistiques sur les paiements de cet enregistrement de lot de paiements
        ''' doivent être actualisées avec l'enregistrement principal de lot de paiements
        ''' </summary>
        Private _ForceLoadFacturesStatistiques As Boolean

#End Region

        ''' <summary>
        ''' Private, so instances come only from NewInstance or the Load overloads.
        ''' </summary>
        Private Sub New()
        End Sub

        Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
            Get
                Return InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
        End Property

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            'Inspiré de : http://msdn.microsoft.com/en-us/library/ms229752.aspx
            MyBase.GetObjectData(info, context) 'Affecte les infos sur l'objet papa
        End Sub

        ''' <summary>
        ''' Writes the two flags after the base data in the order the reader expects: invoices flag,
        ''' then statistics flag.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            With writer
                .Write(_ForceLoadFactures)
                .Write(_ForceLoadFacturesStatistiques)
            End With

        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _ForceLoadFactures = .ReadBoolean
                _ForceLoadFacturesStatistiques = .ReadBoolean
            End With

        End Sub

        ''' <summary>
        ''' Clears both flags before the base Fill, so a plain Fill never loads invoices even if an
        ''' earlier fill had left the flags set.
        ''' </summary>
        Public Overrides Sub Fill(ByVal bClearCollectionBefore As Boolean, _
                              ByVal bAutoValidateOnElementLoading As Boolean, _
                              ByVal dTable As DataTable)
            _ForceLoadFactures = False
            _ForceLoadFacturesStatistiques = False
            MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)
        End Sub

        ''' <summary>
        ''' Calls MyBase.Fill directly, bypassing the override that would clear the flags; the flags
        ''' hold only during this fill and are reset right after.
        ''' </summary>
        Public Overloads Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal dTable As DataTable, ByVal bForceLoadFactures As Boolean, ByVal bForceLoadFacturesStatistiques As Boolean)
            _ForceLoadFactures = bForceLoadFactures
            _ForceLoadFacturesStatistiques = bForceLoadFacturesStatistiques

            MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)

            _ForceLoadFactures = False
            _ForceLoadFacturesStatistiques = False
        End Sub

        ''' <summary>
        ''' Statistics are refreshed only when both flags are set, so the statistics flag alone
        ''' loads nothing; the base check then decides the return value.
        ''' </summary>
        Protected Overrides Function CheckElementLoading(ByVal element As LotPaiements) As Boolean
            If element Is Nothing Then Throw New ArgumentNullException("element")

            If _ForceLoadFactures Then
                element.LoadFactures()
                If _ForceLoadFacturesStatistiques Then
                    element.Factures.RefreshTotaux()
                End If
            End If

            Return MyBase.CheckElementLoading(element)
        End Function

        Public Shared Overloads Function NewInstance() As LotPaiementsCollection
            Return New LotPaiementsCollection
        End Function

        ''' <summary>
        ''' The collection is built from an existing query result instead of a DataTable, so no
        ''' invoice flags apply.
        ''' </summary>
        Public Shared Overloads Function NewInstance(ByVal queryResult As IEnumerable(Of LotPaiements)) As LotPaiementsCollection
            Dim newColl As LotPaiementsCollection = NewInstance()

            newColl.InitializeCollection(queryResult)
            Return newColl
        End Function

        Public Shared Overloads Function Load(ByVal an As Annee, _
                                              ByVal orga As InterServices.Objets.Organisme, _
                                              ByVal bForceLoadFactures As Boolean, _
                                              ByVal bForceLoadFacturesStatistiques As Boolean) As LotPaiementsCollection
            Return LoadAnneeOrga(an, orga, bForceLoadFactures, bForceLoadFacturesStatistiques, Nothing)
        End Function

        Public Shared Overloads Function Load(ByVal an As Annee, _
                                              ByVal orga As InterServices.Objets.Organisme, _
                                              ByVal bForceLoadFactures As Boolean, _
                                              ByVal bForceLoadFacturesStatistiques As Boolean, _
                                              ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LotPaiementsCollection
            Return LoadAnneeOrga(an, orga, bForceLoadFactures, bForceLoadFacturesStatistiques, handler)
        End Function

        ''' <summary>
        ''' Both arguments are required; the organisme's IdOrganisme and the year's two-character
        ''' notation become the procedure parameters.
        ''' </summary>
        Private Shared Function LoadAnneeOrga(ByVal an As Annee, _
                                              ByVal orga As InterServices.Objets.Organisme, _
                                              ByVal bForceLoadFactures As Boolean, _
                                              ByVal bForceLoadFacturesStatistiques As Boolean, _
                                              ByVal handler As EventHandler(Of DataProcessingEventArgs)) As LotPaiementsCollection
            If an Is Nothing Then Throw New ArgumentNullException("an")
            If orga Is Nothing Then Throw New ArgumentNullException("orga")

            Dim idWorker As InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance
            Dim idColl As LotPaiementsCollection = NewInstance()
            ' The handler is connected before the query so that processing events from the worker
            ' and the collection reach the caller during the load.
            ConnectDataProcessingEvents(idColl, idWorker, handler)

            Dim dTable As DataTable = idWorker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_LOTPAIEMENTS",
                                                            New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", orga.IdOrganisme),
                                                            New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", an.Notation2Chiffres))


            ' A Nothing table makes the method return Nothing instead of an empty collection.
            If dTable Is Nothing Then
                idColl = Nothing
            Else
                ' The invoice flags go to the Fill overload, so invoices and totals are loaded for
                ' each lot as its row is read.
                idColl.Fill(True, False, dTable, bForceLoadFactures, bForceLoadFacturesStatistiques)
            End If

            ' Disconnection runs on both paths, including after idColl has been set to Nothing.
            DisconnectDataProcessingEvents(idColl, idWorker, handler)

            Return idColl
        End Function

    End Class

#Region "Classe de gestion du contenu de l'évènement de mise à jour d'un lot de paiements"

    ''' <summary>
    ''' Describes a change made to a lot, pairing the lot with the action performed on it.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public NotInheritable Class LotPaiementsUpdatedEventArgs
        Inherits EventArgs

#Region "Propriétés membres"

        Private _CurrentLotPaiements As LotPaiements
        Private _Action As ActionRealiseSurObjet

#End Region

        Public Sub New(ByVal currentLotPaiements As LotPaiements, _
                       ByVal action As ActionRealiseSurObjet)
            ' A Nothing lot throws at once, so CurrentLotPaiements is always set for a constructed
            ' instance.
            If currentLotPaiements Is Nothing Then Throw New ArgumentNullException("currentLotPaiements")

            ' The result of Copy is stored rather than the passed instance, so later edits to the
            ' caller's lot go to a different object than the one this event carries.
            _CurrentLotPaiements = currentLotPaiements.Copy
            _Action = action
        End Sub

#Region "Propriétés exposées de l'objet"

        Public ReadOnly Property CurrentLotPaiements() As LotPaiements
            Get
                Return _CurrentLotPaiements
            End Get
        End Property


        Public ReadOnly Property Action() As ActionRealiseSurObjet
            Get
                Return _Action
            End Get
        End Property

#End Region

    End Class

#End Region

End Namespace
