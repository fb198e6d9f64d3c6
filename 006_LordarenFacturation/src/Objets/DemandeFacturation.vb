' Holds one billing request: a header stored through two stored procedures, plus the invoices
' attached to it. Invoices are loaded lazily through Factures. Statistics are loaded lazily
' through LoadRelatedStats, which merges the invoices by grouping mode into
' FacturesRegroupementMuse, recomputes totals and counters, and saves the entity if that left it
' dirty. OnValidating checks the header and invoice rules in a fixed order before a save. The
' DependanceUpdate overrides save the invoice collection around the header's own insert, update or
' delete. BuildEchantillon splits the invoices into two in-memory partial requests, a sample and a
' remainder, and the caller is left to save them.
Imports Lordaren.InterServices.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.Core.Objets
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets.DictionarySpecialized

Namespace Objets
	<Serializable> Public NotInheritable Class DemandeFacturation
		Inherits BaseLordarenUpdatableDataEntity
		Implements ICopyable(Of DemandeFacturation)
		Implements ITotauxCvo
		Implements IExportableFacturation


#Region "Champs privés"

		''' <summary>
		''' Accounting year. It is serialized as an object and sent to the database in its two-digit
		''' notation, which also appears in LibelleNumeroDemandeComplet.
		''' </summary>
		Private _Annee As Annee
		''' <summary>
		''' Request number read from the database row. This class never assigns it except when
		''' copying it into a partial request. The value 0 is shown as "N/A".
		''' </summary>
		Private _NumDemande As Short
		Private _DtCreation As Date
		''' <summary>
		''' Date.MinValue (VB Nothing) means not validated. ValiderDemande sets it to today and
		''' OterValidationDemande clears it. A non-empty value blocks Delete and drives the
		''' prélèvement date rules in OnValidating.
		''' </summary>
		Private _DtValidation As Date
		''' <summary>
		''' One-character code. OnValidating accepts only "F", "O" and "P", and the EstDemande*
		''' flags test these same letters.
		''' </summary>
		Private _TypeFacture As String
		Private _DtEcheance As Date
		Private _DtReglement As Date
		Private _LibelleObjet As String
		Private _Observations As String
		Private _DtTransmission As Date
		Private _ModeTransmission As String
		Private _UserTransmission As String
		''' <summary>
		''' Grouping code. LoadRelatedStats accepts "COMP", "CHEP" and "NORG". BuildEchantillon
		''' accepts only "COMP" and "CHEP" and throws InvalidOperationException for any other code.
		''' </summary>
		Private _ModeRegroupementFactures As String
		''' <summary>
		''' Stored counters, persisted with the row. They are not live counts: LoadRelatedStats
		''' refreshes all three, and LoadRelatedFactures also resets _NbFactures.
		''' </summary>
		Private _NbFactures As Integer
		Private _NbTitresRenseignes As Integer
		Private _NbCdeBellemexValides As Integer
		''' <summary>
		''' False after FillEntityFromDataRow, so the first access to Factures queries the database.
		''' LoadPourDemandePartielle sets it to True so an injected collection is not replaced.
		''' </summary>
		Private _Loaded_Factures As Boolean
		Private _Factures As FactureCollection

		''' <summary>
		''' Set only at the end of a successful LoadRelatedStats. It is cleared by a forced reload
		''' or by a new row fill.
		''' </summary>
		Private _Loaded_Stats As Boolean
		''' <summary>
		''' Invoices merged to one row per grouping key. The totals, tiers count, Tarifications and
		''' ImputationsComptables are all read from this collection.
		''' </summary>
		Private _FacturesRegroupementMuse As FactureCollection
		Private _TotalHT As Decimal
		Private _TotalTVA As Decimal
		Private _TotalTTC As Decimal
		Private _NbTiers As Integer
		Private _HasSameRemise As Boolean
		Private _TauxRemiseMax As Decimal
		Private _TypeDemandeFact As ModeDemandeFacturation

		''' <summary>
		''' These sample fields are not serialized, so a deserialized copy reports HasEchantillon
		''' False until BuildEchantillon runs again.
		''' </summary>
		<NonSerialized> Private _DemFactEchantillon As DemandeFacturation
		<NonSerialized> Private _DemFactReste As DemandeFacturation
		<NonSerialized> Private _NbEchantillon As Integer

		''' <summary>
		''' Re-entrancy guard. LoadRelatedStats raises change events and may save the entity, and
		''' that work can reach properties that call LoadRelatedStats again or fire ListChanged on
		''' _Factures.
		''' </summary>
		<NonSerialized> Private _IsLoadingStats As Boolean

#End Region

#Region "Constructeurs"

		''' <summary>
		''' A new request gets today's date without a time part and the Complete mode. The partial
		''' mode is assigned only by LoadPourDemandePartielle.
		''' </summary>
		Public Sub New()
			MyBase.New(RegleAutorisationEntite.Forbidden, RegleAutorisationEntite.ReadOnly, RegleAutorisationEntite.ReadOnly, RegleAutorisationEntite.ReadOnly)
			_DtCreation = Date.Now.Date
			_TypeDemandeFact = ModeDemandeFacturation.Complete
		End Sub

		''' <summary>
		''' Row constructor used by Load, which passes row position 1. The mode is reset to Complete
		''' because that mode is not a database column.
		''' </summary>
		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(RegleAutorisationEntite.Forbidden, RegleAutorisationEntite.ReadOnly, RegleAutorisationEntite.ReadOnly, RegleAutorisationEntite.ReadOnly, dRow, rowPosition)
			_TypeDemandeFact = ModeDemandeFacturation.Complete
		End Sub

		''' <summary>
		''' Deserialization constructor. The fields are restored by InternalDeserializeOwnedData,
		''' not here.
		''' </summary>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

#End Region

#Region "Sérialisation"

		<System.Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Fields are written in a fixed order that InternalDeserializeOwnedData reads back
		''' position by position. A new field needs a matching write and read at the same place in
		''' both methods, or every later field is misread. The sample fields and _IsLoadingStats are
		''' not written.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
			If writer Is Nothing Then
				Throw New ArgumentNullException("writer")
			End If

			MyBase.InternalSerializeOwnedData(writer, context)

			writer.WriteObject(_Annee)
			writer.WriteOptimized(_NumDemande)
			writer.WriteOptimized(_DtCreation)
			writer.WriteOptimized(_DtValidation)
			writer.WriteOptimized(_TypeFacture)
			writer.WriteOptimized(_DtEcheance)
			writer.WriteOptimized(_DtReglement)
			writer.WriteOptimized(_LibelleObjet)
			writer.WriteOptimized(_Observations)
			writer.WriteOptimized(_DtTransmission)
			writer.WriteOptimized(_ModeTransmission)
			writer.WriteOptimized(_UserTransmission)
			writer.WriteOptimized(_ModeRegroupementFactures)
			writer.WriteOptimized(_NbFactures)
			writer.WriteOptimized(_NbTitresRenseignes)
			writer.WriteOptimized(_NbCdeBellemexValides)

			' Each lazy collection is written with its loaded flag, so a deserialized copy knows
			' whether to query the database again.
			writer.Write(_Loaded_Factures)
			writer.WriteObject(_Factures)

			writer.Write(_Loaded_Stats)
			writer.WriteObject(_FacturesRegroupementMuse)
			writer.WriteOptimized(_TotalHT)
			writer.WriteOptimized(_TotalTVA)
			writer.WriteOptimized(_TotalTTC)
			writer.WriteOptimized(_NbTiers)
			writer.Write(_HasSameRemise)
			writer.WriteOptimized(_TauxRemiseMax)
			' The enum is written as an Integer and cast back from ReadOptimizedInt32 on read.
			writer.WriteOptimized(CType(_TypeDemandeFact, Integer))

		End Sub

		''' <summary>
		''' Mirrors InternalSerializeOwnedData exactly. Each read method must match the type that
		''' was written at that position, for example Int16 for _NumDemande and Int32 for the
		''' counters.
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
			If reader Is Nothing Then
				Throw New ArgumentNullException("reader")
			End If

			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				_Annee = CType(.ReadObject(), Annee)
				_NumDemande = .ReadOptimizedInt16()
				_DtCreation = .ReadOptimizedDateTime()
				_DtValidation = .ReadOptimizedDateTime
				_TypeFacture = .ReadOptimizedString()
				_DtEcheance = .ReadOptimizedDateTime()
				_DtReglement = .ReadOptimizedDateTime()
				_LibelleObjet = .ReadOptimizedString()
				_Observations = .ReadOptimizedString()
				_DtTransmission = .ReadOptimizedDateTime()
				_ModeTransmission = .ReadOptimizedString()
				_UserTransmission = .ReadOptimizedString()
				_ModeRegroupementFactures = .ReadOptimizedString()
				_NbFactures = .ReadOptimizedInt32()
				_NbTitresRenseignes = .ReadOptimizedInt32()
				_NbCdeBellemexValides = .ReadOptimizedInt32()

				_Loaded_Factures = .ReadBoolean()
				_Factures = CType(.ReadObject(), FactureCollection)
				' The ListChanged handler is attached again here so that edits to a deserialized
				' invoice collection still raise the Factures notification.
				If _Factures IsNot Nothing Then AddHandler _Factures.ListChanged, AddressOf HandleSubCollectionsListChanged

				_Loaded_Stats = .ReadBoolean()
				' No handler is attached to the merged collection, because
				' HandleSubCollectionsListChanged ignores every sender except _Factures.
				_FacturesRegroupementMuse = CType(.ReadObject(), FactureCollection)

				_TotalHT = .ReadOptimizedDecimal()
				_TotalTVA = .ReadOptimizedDecimal()
				_TotalTTC = .ReadOptimizedDecimal()
				_NbTiers = .ReadOptimizedInt32()
				_HasSameRemise = .ReadBoolean()
				_TauxRemiseMax = .ReadOptimizedDecimal()
				_TypeDemandeFact = CType(.ReadOptimizedInt32(), ModeDemandeFacturation)
			End With

		End Sub

#End Region

#Region "Interfaces"

		''' <summary>
		''' Delegates to the base CopyCore and casts the result back to this type.
		''' </summary>
		Public Function Copy() As DemandeFacturation Implements GallaTor.Objets.Core.ICopyable(Of DemandeFacturation).Copy
			Return CType(CopyCore(), DemandeFacturation)
		End Function

#End Region

#Region "Propriétés non mappées en base"

		''' <summary>
		''' Every ITotauxCvo member reads BilanCvo, which builds a new TotalCvo by walking all
		''' invoices. Reading several of these members in a row recomputes the totals each time.
		''' </summary>
		Public ReadOnly Property HasCvo() As Boolean Implements ITotauxCvo.HasCvo
			Get
				Return BilanCvo.HasCvo
			End Get
		End Property

		Public ReadOnly Property CvoBovin() As MontantCvo Implements ITotauxCvo.CvoBovin
			Get
				Return BilanCvo.CvoBovin
			End Get
		End Property

		Public ReadOnly Property CvoForfaitBovin() As MontantCvo Implements ITotauxCvo.CvoForfaitBovin
			Get
				Return BilanCvo.CvoForfaitBovin
			End Get
		End Property

		Public ReadOnly Property CvoOvin() As MontantCvo Implements ITotauxCvo.CvoOvin
			Get
				Return BilanCvo.CvoOvin
			End Get
		End Property

		Public ReadOnly Property CvoCaprin() As MontantCvo Implements ITotauxCvo.CvoCaprin
			Get
				Return BilanCvo.CvoCaprin
			End Get
		End Property

		Public ReadOnly Property CvoOvinCaprin() As MontantCvo Implements ITotauxCvo.CvoOvinCaprin
			Get
				Return BilanCvo.CvoOvinCaprin
			End Get
		End Property

		Public ReadOnly Property CvoForfaitOC() As MontantCvo Implements ITotauxCvo.CvoForfaitOC
			Get
				Return BilanCvo.CvoForfaitOC
			End Get
		End Property

		Public ReadOnly Property CvoEquin() As MontantCvo Implements ITotauxCvo.CvoEquin
			Get
				Return BilanCvo.CvoEquin
			End Get
		End Property

		Public ReadOnly Property CvoVolaille() As MontantCvo Implements ITotauxCvo.CvoVolaille
			Get
				Return BilanCvo.CvoVolaille
			End Get
		End Property

		Public ReadOnly Property CvoTotal() As MontantCvo Implements ITotauxCvo.CvoTotal
			Get
				Return BilanCvo.CvoTotal
			End Get
		End Property

		Public ReadOnly Property CvoNombreEspeces() As Integer Implements ITotauxCvo.CvoNombreEspeces
			Get
				Return BilanCvo.CvoNombreEspeces
			End Get
		End Property

		Public ReadOnly Property EspeceDictionary() As EspeceCvoDictionary Implements ITotauxCvo.EspeceDictionary
			Get
				Return BilanCvo.EspeceDictionary
			End Get
		End Property


		''' <summary>
		''' Export members of IExportableFacturation. This type always reports itself as a
		''' DemandeFacturation lot.
		''' </summary>
		Friend ReadOnly Property TypeBaseLot() As TypeLotExportFacturation Implements IExportableFacturation.TypeBaseLot
			Get
				Return TypeLotExportFacturation.DemandeFacturation
			End Get
		End Property

		''' <summary>
		''' The accounting entity comes from the base class, not from a field of this class.
		''' </summary>
		Friend ReadOnly Property ComptabiliteLot() As InterServices.Objets.Comptabilite Implements IExportableFacturation.ComptabiliteLot
			Get
				Return MyBase.Comptabilite
			End Get
		End Property

		Friend ReadOnly Property AnneeComptable() As Annee Implements IExportableFacturation.AnneeComptable
			Get
				Return _Annee
			End Get
		End Property

		Friend ReadOnly Property TypeFactureLot() As String Implements IExportableFacturation.TypeFactureLot
			Get
				Return TypeFacture
			End Get
		End Property

		''' <summary>
		''' This lot type has no type label, so an empty string is returned.
		''' </summary>
		Friend ReadOnly Property LibelleTypeLot() As String Implements IExportableFacturation.LibelleTypeLot
			Get
				Return String.Empty
			End Get
		End Property

		Friend ReadOnly Property Titre() As String Implements IExportableFacturation.Titre
			Get
				Return LibelleObjet
			End Get
		End Property

		''' <summary>
		''' Reading this member triggers the lazy invoice load through Factures.
		''' </summary>
		Friend ReadOnly Property FacturesLot() As FactureCollection Implements IExportableFacturation.FacturesLot
			Get
				Return Factures
			End Get
		End Property

		''' <summary>
		''' The export date for this lot is the creation date, not the validation date.
		''' </summary>
		Friend ReadOnly Property DateLotMuse() As Date Implements IExportableFacturation.DateLotMuse
			Get
				Return DateCreation
			End Get
		End Property

		''' <summary>
		''' "N/A" is returned when the organisme, its accounting entity, the year or the number is
		''' missing.
		''' </summary>
		Friend ReadOnly Property LibelleCompletLot() As String Implements IExportableFacturation.LibelleCompletLot
			Get
				Return LibelleNumeroDemandeComplet
			End Get
		End Property

		''' <summary>
		''' Returns empty when there are no invoices. Returns the prefix when all invoices share one
		''' category prefix. Throws AmbigusBellemexPrefixException when there are several. Every
		''' invoice needs a Prestation and a Categorie.
		''' </summary>
		Friend Function GivePrefixeBellemexLot() As String Implements IExportableFacturation.GivePrefixeBellemexLot
			If Factures Is Nothing OrElse Factures.Count = 0 Then
				Return String.Empty
			End If

			' Grouping by prefix yields one entry per distinct prefix. For example, invoice
			' prefixes A, A, B give two groups, so the method throws. Each invoice is dereferenced
			' through Prestation.Categorie.
			Dim q = From f In Me.Factures Group By f.Prestation.Categorie.PrefixeCategorieBellemex Into a = Group Select PrefixeCategorieBellemex

			If q.Any = False Then
				Return String.Empty
			End If

			' Count and First each run the grouping query again over the invoices.
			If q.Count = 1 Then
				Return q.First
			End If

			Throw New AmbigusBellemexPrefixException(Me)
		End Function

		Friend ReadOnly Property OrganismeLot() As InterServices.Objets.Organisme Implements IExportableFacturation.OrganismeLot
			Get
				Return Organisme
			End Get
		End Property

		''' <summary>
		''' Nothing until BuildEchantillon has produced an actual split.
		''' </summary>
		Friend ReadOnly Property Echantillon() As IExportableFacturation Implements IExportableFacturation.Echantillon
			Get
				Return _DemFactEchantillon
			End Get
		End Property

		Friend ReadOnly Property ResteEchantillon() As IExportableFacturation Implements IExportableFacturation.ResteEchantillon
			Get
				Return _DemFactReste
			End Get
		End Property

		''' <summary>
		''' Holds the group count that was requested, not the number of invoices in the sample.
		''' </summary>
		Friend ReadOnly Property NombreEchantillon() As Integer Implements IExportableFacturation.NombreEchantillon
			Get
				Return _NbEchantillon
			End Get
		End Property

		Friend ReadOnly Property HasEchantillon() As Boolean Implements IExportableFacturation.HasEchantillon
			Get
				Return _DemFactEchantillon IsNot Nothing
			End Get
		End Property

		''' <summary>
		''' The previous sample is cleared first, so a call that produces no split leaves no stale
		''' sample behind.
		''' </summary>
		Friend Sub BuildEchantillon(ByVal nbEchantillon As Integer) Implements IExportableFacturation.BuildEchantillon
			'Purge de l'échantillon
			_DemFactEchantillon = Nothing
			_DemFactReste = Nothing
			_NbEchantillon = 0

			' Zero or a negative count means no sample is built.
			If nbEchantillon <= 0 Then
				Return
			End If

			'Regroupement des factures par TIERS/CHEPTEL/ADHERENT (suivant ModeRegroupementFact). 
			Dim dHash As New Dictionary(Of String, FactureCollection)
			Dim sKey As String
			' Factures triggers the lazy invoice load. Each invoice is keyed by its account code
			' in "COMP" mode or by its cheptel number in "CHEP" mode.
			For Each fact In Me.Factures
				Select Case Me._ModeRegroupementFactures
					Case "COMP"
						sKey = fact.Tiers.CodeBellemex
					Case "CHEP"
						sKey = fact.NumeroCheptel
					Case Else
						Throw New InvalidOperationException("Le mode de regroupement des factures '{0}' n'est pas géré pour la constitution d'un échantillon.".ToFormatInvariant(Me.ModeRegroupementFactures))
				End Select
				' Invoices with the same key end up in one collection. The key is also stored in
				' Tag so the groups can be sorted on it.
				If dHash.ContainsKey(sKey) Then
					dHash(sKey).Add(fact)
				Else
					dHash.Add(sKey, FactureCollection.NewInstance)
					dHash(sKey).Tag = sKey
					dHash(sKey).Add(fact)
				End If
			Next fact

			'Tri des groupes de factures sur la chaine de tri
			Dim orderedEnum = From colF In dHash.Values Select colF Order By CStr(colF.Tag)

			'Constitution de l'échantillon d'après une boucle foreach sur le tri
			Dim colFacturesEchantillon As FactureCollection = FactureCollection.NewInstance
			Dim colReste As FactureCollection = FactureCollection.NewInstance
			' Groups are counted in ascending key order, and the first nbEchantillon whole groups
			' go to the sample. For example, with groups A (2 invoices), B (1) and C (3) and
			' nbEchantillon 2, the sample holds 3 invoices from A and B and the remainder holds
			' the 3 invoices of C.
			Dim nCompteCollection As Integer = 0
			For Each colF In orderedEnum
				nCompteCollection += 1

				For Each f In colF
					If nbEchantillon > 0 Then
						If nCompteCollection <= nbEchantillon Then
							colFacturesEchantillon.Add(f)
						Else
							colReste.Add(f)
						End If
					End If
				Next
			Next

			'Chargement complet de la demande de facturation avec les factures dont ajoutées dans la collection d'échantillon
			If colReste.Count <> 0 Then
				' The requests are built only when the remainder is non-empty. If nbEchantillon is
				' at least the number of groups, nothing is split and HasEchantillon stays False.
				Me._DemFactEchantillon = New DemandeFacturation
				Me._DemFactEchantillon.LoadPourDemandePartielle(Me, colFacturesEchantillon)

				Me._DemFactReste = New DemandeFacturation
				Me._DemFactReste.LoadPourDemandePartielle(Me, colReste)

				' Set only when a split exists, so NombreEchantillon stays 0 whenever
				' HasEchantillon is False.
				Me._NbEchantillon = nbEchantillon
			End If
		End Sub

		''' <summary>
		''' Copies the source header into this new entity and attaches the given invoices. The
		''' invoice objects are shared with the source, not cloned. _Loaded_Factures is set to True
		''' so Factures does not reload the collection from the database.
		''' </summary>
		Private Sub LoadPourDemandePartielle(ByVal demFactSource As DemandeFacturation, ByVal factures As FactureCollection)
			If demFactSource Is Nothing Then
				Throw New ArgumentNullException("demFactSource")
			End If
			If factures Is Nothing Then
				Throw New ArgumentNullException("factures")
			End If

			'Chargement des datas de la dde dans la collection. Lock de l'évt Changing/Changed
			Dim sourceM = demFactSource
			With sourceM

				' Locks the source's data state for the duration of the copy. The returned token
				' must be passed to UnlockDataStateValue below.
				Dim id As Guid = .LockDateStateValue()

				Me.Organisme = .Organisme
				Me.Annee = .Annee
				' The number and the creation and validation dates go straight to the fields
				' because their properties are read-only. The other values go through the public
				' setters.
				Me._NumDemande = .NumeroDemande
				Me._DtCreation = .DateCreation
				Me._DtValidation = .DateValidation
				Me.TypeFacture = .TypeFacture
				Me.DateEcheance = .DateEcheance
				Me.DateReglement = .DateReglement
				Me.LibelleObjet = .LibelleObjet
				Me.Observations = .Observations
				Me.DateTransmission = .DateTransmission
				Me.ModeTransmission = .ModeTransmission
				Me.UtilisateurTransmission = .UtilisateurTransmission
				Me.ModeRegroupementFactures = .ModeRegroupementFactures
				' Assigned directly, without a ListChanged handler, unlike the collection attached
				' in LoadRelatedFactures.
				Me._Factures = factures
				Me._Loaded_Factures = True

				' Loads the source's statistics if they are not loaded yet. This entity's own
				' statistics load lazily on first access.
				.LoadStatitiques(False)

				.UnlockDataStateValue(id)
			End With

			'Affectation du type de Dde Fact 
			Me._TypeDemandeFact = ModeDemandeFacturation.Partielle

			'Note : Aucun enregistrement sur la bdd n'a lieu : Le créateur du lot partiel est responsable du save() avec un mécanisme transactionnel.

		End Sub

#End Region

#Region "Propriétés mappées en base"

		''' <summary>
		''' Reloads this entity's row by its current key through ReadData.
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
			Get
				Return ReadData(Me.IdDemandeFacturation)
			End Get
		End Property

		''' <summary>
		''' A new worker instance is created on every access.
		''' </summary>
		Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
			Get
				Return InterServicesDataWorker.NewInstance()
			End Get
		End Property

		''' <summary>
		''' Nullable date columns become Date.MinValue and nullable text columns become
		''' String.Empty. Elsewhere these values are treated as "not set" through comparisons with
		''' Nothing. Text is trimmed to remove padding from fixed-width columns. Non-nullable
		''' columns are cast directly.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
			If dRow Is Nothing Then
				Throw New ArgumentNullException("dRow")
			End If

			SetObjectDatabasePrimaryKeyValue(CType(dRow.Item("IdDemFact"), Integer))
			CodeOrganisme = dRow.Item("CdOrganisme").ToString
			' The year is rebuilt from the column's string form.
			_Annee = New Annee(dRow.Item("Annee").ToString)
			_NumDemande = CType(dRow.Item("NumDemande"), Short)
			_DtCreation = CType(dRow.Item("DtCreation"), Date)
			_DtValidation = If(dRow.IsNull("DtValidation"), Date.MinValue, CType(dRow.Item("DtValidation"), Date))
			_TypeFacture = dRow.Item("TypeFacture").ToString.Trim
			_DtEcheance = If(dRow.IsNull("DtEcheance"), Date.MinValue, CType(dRow.Item("DtEcheance"), Date))
			_DtReglement = If(dRow.IsNull("DtReglement"), Date.MinValue, CType(dRow.Item("DtReglement"), Date))
			_LibelleObjet = If(dRow.IsNull("LibelleObjet"), String.Empty, dRow.Item("LibelleObjet").ToString.Trim)
			_Observations = If(dRow.IsNull("Observations"), String.Empty, dRow.Item("Observations").ToString.Trim)
			_DtTransmission = If(dRow.IsNull("DtTransmission"), Date.MinValue, CType(dRow.Item("DtTransmission"), Date))
			_ModeTransmission = If(dRow.IsNull("ModeTransmission"), String.Empty, dRow.Item("ModeTransmission").ToString.Trim)
			_UserTransmission = If(dRow.IsNull("UserTransmission"), String.Empty, dRow.Item("UserTransmission").ToString.Trim)
			_ModeRegroupementFactures = dRow.Item("ModeRegroupementFact").ToString.Trim
			_NbFactures = CType(dRow.Item("NbFactures"), Integer)
			_NbTitresRenseignes = CType(dRow.Item("NbTitresRenseignes"), Integer)
			_NbCdeBellemexValides = CType(dRow.Item("NbCdeBellemexValides"), Integer)

			' Both flags are reset, so the invoices and statistics are recomputed from the new row
			' on their next access.
			_Loaded_Factures = False
			_Loaded_Stats = False
		End Sub

		''' <summary>Mise à jour de la demande de facturation par dbo.Action_FAC_DEMANDE_FACTURATION.</summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			' The key parameter is InputOutput. On insert it sends DBNull and the procedure
			' returns the new key. In any other mode it sends the current key.
			Dim pIdDemFact As New Microsoft.Data.SqlClient.SqlParameter("@IdDemFact", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdDemandeFacturation))}
			Dim success As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_DEMANDE_FACTURATION",
				New Microsoft.Data.SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
				New Microsoft.Data.SqlClient.SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3) With {.Value = FillParameter(CodeComptabilite)},
				pIdDemFact,
				New Microsoft.Data.SqlClient.SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(CodeOrganisme)},
				New Microsoft.Data.SqlClient.SqlParameter("@Annee", SqlDbType.Char, 2) With {.Value = FillParameter(_Annee.Notation2Chiffres)},
				New Microsoft.Data.SqlClient.SqlParameter("@DtCreation", SqlDbType.DateTime) With {.Value = FillParameter(_DtCreation)},
				New Microsoft.Data.SqlClient.SqlParameter("@DtValidation", SqlDbType.DateTime) With {.Value = FillParameter(_DtValidation)},
				New Microsoft.Data.SqlClient.SqlParameter("@TypeFacture", SqlDbType.Char, 1) With {.Value = FillParameter(_TypeFacture)},
				New Microsoft.Data.SqlClient.SqlParameter("@DtEcheance", SqlDbType.DateTime) With {.Value = FillParameter(_DtEcheance)},
				New Microsoft.Data.SqlClient.SqlParameter("@DtReglement", SqlDbType.DateTime) With {.Value = FillParameter(_DtReglement)},
				New Microsoft.Data.SqlClient.SqlParameter("@LibelleObjet", SqlDbType.VarChar, 100) With {.Value = FillParameter(_LibelleObjet)},
				New Microsoft.Data.SqlClient.SqlParameter("@Observations", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Observations)},
				New Microsoft.Data.SqlClient.SqlParameter("@DtTransmission", SqlDbType.DateTime) With {.Value = FillParameter(_DtTransmission)},
				New Microsoft.Data.SqlClient.SqlParameter("@ModeTransmission", SqlDbType.VarChar, 1) With {.Value = FillParameter(_ModeTransmission)},
				New Microsoft.Data.SqlClient.SqlParameter("@UserTransmission", SqlDbType.VarChar, 50) With {.Value = FillParameter(_UserTransmission)},
				New Microsoft.Data.SqlClient.SqlParameter("@ModeRegroupementFact", SqlDbType.VarChar, 4) With {.Value = FillParameter(_ModeRegroupementFactures)},
				New Microsoft.Data.SqlClient.SqlParameter("@NbFactures", SqlDbType.Int) With {.Value = FillParameter(_NbFactures)},
				New Microsoft.Data.SqlClient.SqlParameter("@NbTitresRenseignes", SqlDbType.Int) With {.Value = FillParameter(_NbTitresRenseignes)},
				New Microsoft.Data.SqlClient.SqlParameter("@NbCdeBellemexValides", SqlDbType.Int) With {.Value = FillParameter(_NbCdeBellemexValides)}))
			' Sur une insertion, la procédure rend la clé créée.
			If success AndAlso mode = ModeInsert AndAlso TypeOf pIdDemFact.Value Is Integer Then SetObjectDatabasePrimaryKeyValue(pIdDemFact.Value)
			' The result comes from ProcessEntityWithUpdateResults over the procedure call. On a
			' successful insert, the key is taken from the output parameter only when it is an
			' Integer.
			Return success
		End Function

		''' <summary>
		''' Runs after the header insert, so the new key exists. Each invoice not marked for
		''' deletion receives that key and is saved on its own, and the first failed save stops the
		''' loop and returns False. Factures loads the collection lazily if needed.
		''' </summary>
		Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
			For Each f In Me.Factures
				If f.DataState <> GallaTor.Objets.Core.DataState.ToBeDeleted Then
					f.SetCodeDemandeFacturation(Me.IdDemandeFacturation)
					If Not f.SaveToDatabase() Then
						Return False
					End If
				End If
			Next f

			Return MyBase.DependanceUpdateAfterAdding()
		End Function

		''' <summary>
		''' Before an update, invoices are saved only when the collection was already loaded and is
		''' dirty. An untouched request therefore costs no invoice query.
		''' </summary>
		Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
			If _Loaded_Factures AndAlso Me.Factures IsNot Nothing Then
				If Me.Factures.IsDirty Then
					If Not Me.Factures.SaveToDatabase Then
						Return False
					End If
				End If
			End If

			Return MyBase.DependanceUpdateBeforeModifying
		End Function

		''' <summary>
		''' Unlike the update path, there is no loaded check here, so Factures may load the
		''' collection before the header row is deleted. Dirty invoices, such as those detached by
		''' Delete, are saved first.
		''' </summary>
		Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
			If Me.Factures IsNot Nothing Then
				If Me.Factures.IsDirty Then
					If Not Me.Factures.SaveToDatabase Then
						Return False
					End If
				End If
			End If

			Return MyBase.DependanceUpdateBeforeDeleting
		End Function

		''' <summary>
		''' Checks run in a fixed order and stop at the first failure, which shows a single warning
		''' and sets e.Validated to False. The order matters because later checks rely on earlier
		''' ones, such as the invoice count before the tariff scan.
		''' </summary>
		Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
			If e Is Nothing Then
				Throw New System.ArgumentNullException("e")
			End If

			'Appel Base
			MyBase.OnValidating(e)

			'Contrôles aval
			If Me.Organisme Is Nothing Then
				UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'organisme émetteur de cette demande de facturation est obligatoire !")
				e.Validated = False
				Return
			End If

			If Me._Annee Is Nothing Then
				UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'année de cette demande de facturation est obligatoire !")
				e.Validated = False
				Return
			End If

			' Nothing here means Date.MinValue, the value used for an unset date.
			If Me._DtCreation = Nothing Then
				UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de création de cette demande de facturation est obligatoire !")
				e.Validated = False
				Return
			End If

			If String.IsNullOrEmpty(Me._ModeRegroupementFactures) Then
				UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le mode de regroupement des factures de cette demande de facturation est obligatoire !")
				e.Validated = False
				Return
			End If

			' The label is required only for requests whose creation date is later than the fixed
			' cutoff in the condition.
			If String.IsNullOrEmpty(Me._LibelleObjet) And Me._DtCreation > New Date(2008, 3, 9) Then
				UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le libelle objet de cette demande de facturation est obligatoire !")
				e.Validated = False
				Return
			End If

			' Factures loads the invoices if needed, so validating a loaded-from-row entity
			' queries its invoices.
			If Me.Factures.Count = 0 Then
				UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Une demande de facturation doit comporter au moins une facture !")
				e.Validated = False
				Return
			End If

			' For any type other than "P" and a year within the checked range, a tariff whose
			' TypeSpecial starts with "CVO" rejects the request. The tariffs come from the raw
			' invoice collection, not from the merged one used by the Tarifications property.
			If Me.Annee >= 2010 And Me.Annee <= 2020 And Me._TypeFacture <> "P" Then
				For Each kvp As TarifArticleForStats In Me.Factures.Tarifications.Values
					If Not String.IsNullOrEmpty(kvp.TypeSpecial) AndAlso kvp.TypeSpecial.StartsWith("CVO", StringComparison.Ordinal) Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "A compter de 2010 et jusqu'en 2020 inclus, une demande de facturation ne doit plus comporter de C.V.O, sauf s'il s'agit de prélèvements automatiques !")
						e.Validated = False
						Return
					End If
				Next
			End If

			' Date rules by type. "F" and "O" must have neither a due date nor a settlement date.
			Select Case Me._TypeFacture
				Case "F"
					If Me._DtEcheance <> Nothing Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune date d'échéance ne doit être fournie pour une demande de facturation de type 'Facture' !")
						e.Validated = False
						Return
					End If
					If Me._DtReglement <> Nothing Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune date de reglement ne doit être fournie pour une demande de facturation de type 'Facture' !")
						e.Validated = False
						Return
					End If
				Case "O"
					If Me._DtEcheance <> Nothing Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune date d'échéance ne doit être fournie pour une demande de facturation de type 'Facture' !")
						e.Validated = False
						Return
					End If
					If Me._DtReglement <> Nothing Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune date de reglement ne doit être fournie pour une demande de facturation de type 'Facture' !")
						e.Validated = False
						Return
					End If
				' Prélèvement ("P") requires both dates only once validated, and each date must
				' fall strictly after the validation date, with the due date strictly before the
				' settlement date. For example, validation day D, due D+5 and settlement D+10
				' passes, but due D+10 with settlement D+10 fails. Before validation the
				' validation date is Date.MinValue, so any date set passes the after-validation
				' checks.
				Case "P"
					If Me._DtEcheance = Nothing And Me._DtValidation <> Nothing Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Une date d'échéance est obligatoire pour une demande de facturation de type 'Prél. auto.' validée pour la comptabilité !")
						e.Validated = False
						Return
					End If
					If Me._DtReglement = Nothing And Me._DtValidation <> Nothing Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Une date de règlement est obligatoire pour une demande de facturation de type 'Prél. auto.' validée pour la comptabilité !")
						e.Validated = False
						Return
					End If
					If Me._DtEcheance <> Nothing And Me._DtEcheance <= Me._DtValidation Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Une date d'échéance pour une demande de facturation de type 'Prél. auto.' ne peut être inférieure ou égale à la date de validation !")
						e.Validated = False
						Return
					End If
					If Me._DtReglement <> Nothing And Me._DtReglement <= Me._DtValidation Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Une date de règlement pour une demande de facturation de type 'Prél. auto.' ne peut être inférieure ou égale à la date de validation !")
						e.Validated = False
						Return
					End If

					If Me._DtEcheance <> Nothing And Me._DtReglement <> Nothing And Me._DtEcheance >= Me._DtReglement Then
						UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Une date d'échange pour une demande de facturation de type 'Prél. auto.' ne peut être supérieure ou égale à la date de règlement !")
						e.Validated = False
						Return
					End If

				' In a VB Select Case, a Nothing string equals String.Empty, so a missing type
				' also lands in this case.
				Case String.Empty
					UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de demande de facturation est obligatoire !")
					e.Validated = False
					Return
				Case Else
					UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de demande de facturation <{0}> n'est pas valide !", Me._TypeFacture)
					e.Validated = False
					Return
			End Select

			'Contrôle "specifiques" : ils dépendent de règles dites "non commutatives". Il y a donc un niveau de priorité pour les contrôles.
			If Me.DataState <> GallaTor.Objets.Core.DataState.ToBeDeleted Then
				If Me.Factures Is Nothing OrElse Me.Factures.Count = 0 Then
					UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Cette demande de facturation doit comporter au moins une facture à faire !")
					e.Validated = False
					Return
				ElseIf Not Me.FacturesHaveSameRemise Then
					UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Le taux de remise appliqué au niveau des articles de certaines des factures de cette demande doit être uniforme.")
					e.Validated = False
					Return
				End If
			End If

		End Sub

		''' <summary>
		''' A validated request cannot be deleted, and the method returns False after showing the
		''' message.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			'Test pour ne pas supprimer une facture de evsarel deja transferee a la comptabilite
			If Me._DtValidation <> Nothing Then
				UserMessage.MessageCritical(Me.WarnTitleSuppressionImpossible, "Cette demande de facturation ne peut être supprimée car elle possède une date de transmission à la comptabilité !")
				Return False
			End If

			'Suppression de l'idDemFact dans les factures : Evite une violation de contrainte de clé étrangère dans la BDD
			If Me.Factures.Count > 0 Then
				' Factures loads the collection if needed. After the invoices are detached, the
				' base Delete runs, and DependanceUpdateBeforeDeleting saves the dirty invoices
				' before the header row is deleted.
				For Each fact In Me.Factures
					fact.OterDemandeFacturationCA67()
				Next
			End If

			Return MyBase.Delete
		End Function

#End Region

#Region "Propriétés mappées en base implémentation ###ForStats"

		''' <summary>
		''' The business identity is the numeric key formatted with the invariant culture.
		''' </summary>
		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
				Return Me.IdDemandeFacturation.ToNumberInvariantString
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Demande de facturation"
			End Get
		End Property

		Public ReadOnly Property IdDemandeFacturation() As Integer
			Get
				' The base primary key value is cast to Integer.
				Return CType(MyBase.DatabasePrimaryKeyValue, Integer)
			End Get
		End Property

		Public Property Annee() As Annee
			Get
				Return Me._Annee
			End Get
			Set(ByVal value As Annee)
				' The setters here raise change events only when Object.Equals finds a different
				' value, so assigning the same value leaves the entity untouched.
				If Not Object.Equals(Me._Annee, value) Then
					MyBase.OnPropertyChanging("Annee")
					Me._Annee = value
					MyBase.OnPropertyChanged("Annee")
				End If
			End Set
		End Property

		Public ReadOnly Property NumeroDemande() As Short
			Get
				Return Me._NumDemande
			End Get
		End Property

		''' <summary>
		''' A zero number shows "N/A". Any other number is formatted at a fixed width of 3.
		''' </summary>
		Public ReadOnly Property LibelleNumeroDemande() As String
			Get
				If Me._NumDemande = 0 Then
					Return "N/A"
				Else
					Return Me._NumDemande.ToNumberFixedString(3)
				End If
			End Get
		End Property

		Public ReadOnly Property LibelleNumeroDemandeComplet() As String
			Get
				If Me.Organisme Is Nothing OrElse Me.Organisme.HasComptabilite = False OrElse Me._Annee Is Nothing OrElse Me._NumDemande = 0 Then
					Return "N/A"
				End If

				' Builds "DF" plus the number label, a dash, the accounting code and the two-digit
				' year. For example, label "012", code "X1" and year "09" give "DF012-X109".
				Return "DF{0}-{1}{2}".ToFormatInvariant(Me.LibelleNumeroDemande, Me.Organisme.CodeComptabilite, Me._Annee.Notation2Chiffres)
			End Get
		End Property

		Public ReadOnly Property DateValidation() As Date
			Get
				Return Me._DtValidation
			End Get
		End Property

		Public ReadOnly Property DateCreation() As Date
			Get
				Return Me._DtCreation
			End Get
		End Property

		Public Property TypeFacture() As String
			Get
				Return Me._TypeFacture
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(Me._TypeFacture, value) Then
					' The derived labels and flags are announced together so that views bound to
					' them refresh along with TypeFacture.
					MyBase.OnPropertyChanging("TypeFacture", "LibelleTypeFacture", "EstDemandeTitres", "EstDemandePrelevement", "EstDemandeBellemex")
					Me._TypeFacture = value
					MyBase.OnPropertyChanged("TypeFacture", "LibelleTypeFacture", "EstDemandeTitres", "EstDemandePrelevement", "EstDemandeBellemex")
				End If
			End Set
		End Property

		''' <summary>
		''' An empty or null type gives an empty label. Any other code is looked up with the
		''' dictionary indexer, without a ContainsKey check.
		''' </summary>
		Public ReadOnly Property LibelleTypeFacture() As String
			Get
				If String.IsNullOrEmpty(Me._TypeFacture) = False Then
					Return TypeFactureDictionary.NewInstance()(Me._TypeFacture).LibRef
				End If

				Return String.Empty
			End Get
		End Property

		Public Property DateEcheance() As Date
			Get
				Return Me._DtEcheance
			End Get
			Set(ByVal value As Date)
				If Not Object.Equals(Me._DtEcheance, value) Then
					MyBase.OnPropertyChanging("DateEcheance")
					Me._DtEcheance = value
					MyBase.OnPropertyChanged("DateEcheance")
				End If
			End Set
		End Property

		Public Property DateReglement() As Date
			Get
				Return Me._DtReglement
			End Get
			Set(ByVal value As Date)
				If Not Object.Equals(Me._DtReglement, value) Then
					MyBase.OnPropertyChanging("DateReglement")
					Me._DtReglement = value
					MyBase.OnPropertyChanged("DateReglement")
				End If
			End Set
		End Property

		Public Property LibelleObjet() As String
			Get
				Return Me._LibelleObjet
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(Me._LibelleObjet, value) Then
					MyBase.OnPropertyChanging("LibelleObjet")
					Me._LibelleObjet = value
					MyBase.OnPropertyChanged("LibelleObjet")
				End If
			End Set
		End Property

		Public Property Observations() As String
			Get
				Return Me._Observations
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(Me._Observations, value) Then
					MyBase.OnPropertyChanging("Observations")
					Me._Observations = value
					MyBase.OnPropertyChanged("Observations")
				End If
			End Set
		End Property

		Public ReadOnly Property HasTransmission() As Boolean
			Get
				' True once any transmission date is set, meaning it differs from Date.MinValue.
				Return Me._DtTransmission <> Nothing
			End Get
		End Property

		Public Property DateTransmission() As Date
			Get
				Return Me._DtTransmission
			End Get
			Set(ByVal value As Date)
				If Not Object.Equals(Me._DtTransmission, value) Then
					' Changing the transmission date also announces HasTransmission and
					' IconeTransmission, which are derived from it.
					MyBase.OnPropertyChanging("DateTransmission", "HasTransmission", "IconeTransmission")
					Me._DtTransmission = value
					MyBase.OnPropertyChanged("DateTransmission", "HasTransmission", "IconeTransmission")
				End If
			End Set
		End Property

		<SortType(SortType.NotDescending, "HasTransmission")> Public ReadOnly Property IconeTransmission() As Integer
			Get
				' Shows the warning icon until a transmission date exists.
				If Me.HasTransmission = False Then
					Return BasicIcons.Warning
				Else
					Return BasicIcons.Ok
				End If
			End Get
		End Property

		Public Property ModeTransmission() As String
			Get
				Return Me._ModeTransmission
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(Me._ModeTransmission, value) Then
					MyBase.OnPropertyChanging("ModeTransmission", "LibelleModeTransmission")
					Me._ModeTransmission = value
					MyBase.OnPropertyChanged("ModeTransmission", "LibelleModeTransmission")
				End If
			End Set
		End Property

		''' <summary>
		''' Returns an empty string for a null code or a code that is not in the dictionary, instead
		''' of failing.
		''' </summary>
		Public ReadOnly Property LibelleModeTransmission() As String
			Get
				Dim d As ModeTransmissionDictionary = ModeTransmissionDictionary.NewInstance
				If Me._ModeTransmission Is Nothing OrElse d.ContainsKey(Me._ModeTransmission) = False Then
					Return String.Empty
				End If
				Return d.Item(Me._ModeTransmission).LibRef
			End Get
		End Property

		Public Property UtilisateurTransmission() As String
			Get
				Return Me._UserTransmission
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(Me._UserTransmission, value) Then
					MyBase.OnPropertyChanging("UtilisateurTransmission")
					Me._UserTransmission = value
					MyBase.OnPropertyChanged("UtilisateurTransmission")
				End If
			End Set
		End Property

		Public Property ModeRegroupementFactures() As String
			Get
				Return Me._ModeRegroupementFactures
			End Get
			Set(ByVal value As String)
				If Not Object.Equals(Me._ModeRegroupementFactures, value) Then
					MyBase.OnPropertyChanging("ModeRegroupementFactures", "LibelleModeRegroupementFactures")
					Me._ModeRegroupementFactures = value
					MyBase.OnPropertyChanged("ModeRegroupementFactures", "LibelleModeRegroupementFactures")
				End If
			End Set
		End Property

		Public ReadOnly Property LibelleModeRegroupementFactures() As String
			Get
				Dim d As ModeRegroupementFacturesDictionary = ModeRegroupementFacturesDictionary.NewInstance
				If Me._ModeRegroupementFactures Is Nothing OrElse d.ContainsKey(Me._ModeRegroupementFactures) = False Then
					Return String.Empty
				End If
				Return d.Item(Me._ModeRegroupementFactures).LibRef
			End Get
		End Property

		''' <summary>
		''' The organisme and its code are stored in the base class, and these properties only
		''' forward to it.
		''' </summary>
		Public Property Organisme() As InterServices.Objets.Organisme
			Get
				Return MyBase.Organisme
			End Get
			Set(ByVal value As InterServices.Objets.Organisme)
				MyBase.Organisme = value
			End Set
		End Property

		Public Property CodeOrganisme() As String
			Get
				Return MyBase.CodeOrganisme
			End Get
			Set(ByVal value As String)
				MyBase.CodeOrganisme = value
			End Set
		End Property

		''' <summary>
		''' Every access calls LoadRelatedFactures, which queries the database only while
		''' _Loaded_Factures is False.
		''' </summary>
		Public ReadOnly Property Factures() As FactureCollection
			Get
				LoadRelatedFactures()

				Return Me._Factures
			End Get
		End Property

		''' <summary>
		''' The stored counter, which can lag behind Factures.Count until the invoices or statistics
		''' are reloaded.
		''' </summary>
		Public ReadOnly Property NombreFactures() As Integer
			Get
				Return Me._NbFactures
			End Get
		End Property

		Public ReadOnly Property NombreCommandesBellemexValides() As Integer
			Get
				Return Me._NbCdeBellemexValides
			End Get
		End Property

		Public ReadOnly Property LibelleNombreCommandesBellemexValides() As String
			Get
				' The count is shown only for type "O" requests.
				If Not Me.EstDemandeBellemex Then
					Return String.Empty
				End If

				Return Me._NbCdeBellemexValides.ToNumberString
			End Get
		End Property

		Public ReadOnly Property HasFactureWithCommandeBellemex() As Boolean
			Get
				Return Me.NombreCommandesBellemexValides > 0
			End Get
		End Property

		Public ReadOnly Property CommandesBellemexCompletes() As Boolean
			Get
				' True when every counted invoice has a valid command. With zero invoices and zero
				' commands this is True, but the icon below is shown only for type "O".
				Return Me.NombreCommandesBellemexValides = Me.NombreFactures
			End Get
		End Property

		<SortType(SortType.NotDescending, "CommandesBellemexCompletes")> Public ReadOnly Property IconeCommandesBellemexCompletes() As Integer
			Get
				If Not Me.EstDemandeBellemex Then
					Return BasicIcons.NoIcon
				End If

				If Me.CommandesBellemexCompletes Then
					Return BasicIcons.Ok
				Else
					Return BasicIcons.Warning
				End If
			End Get
		End Property

		Public ReadOnly Property NombreTitresRenseignes() As Integer
			Get
				Return Me._NbTitresRenseignes
			End Get
		End Property

		Public ReadOnly Property HasFactureWithTitre() As Boolean
			Get
				Return Me.NombreTitresRenseignes > 0
			End Get
		End Property

		Public ReadOnly Property TitresCompletes() As Boolean
			Get
				' A request with no invoices counts as complete for titles.
				If Me.NombreFactures = 0 Then
					Return True
				ElseIf Me.NombreFactures = Me.NombreTitresRenseignes Then
					Return True
				Else
					Return False
				End If
			End Get
		End Property

		<SortType(SortType.NotDescending, "TitresCompletes")> Public ReadOnly Property IconeTitresCompletes() As Integer
			Get
				If Me.TitresCompletes Then
					Return BasicIcons.Ok
				Else
					Return BasicIcons.Warning
				End If
			End Get
		End Property

		Public ReadOnly Property HasValidation() As Boolean
			Get
				Return Me._DtValidation <> Nothing
			End Get
		End Property

		Public ReadOnly Property EstDemandePrelevement() As Boolean
			Get
				Return Me._TypeFacture = "P"
			End Get
		End Property

		Public ReadOnly Property EstDemandeTitres() As Boolean
			Get
				Return Me._TypeFacture = "F"
			End Get
		End Property

		Public ReadOnly Property EstDemandeBellemex() As Boolean
			Get
				Return Me._TypeFacture = "O"
			End Get
		End Property

		''' <summary>
		''' This property and those below call LoadRelatedStats first. If _Factures was never
		''' loaded, that call returns at once and these properties return the stored or default
		''' values.
		''' </summary>
		Public ReadOnly Property FacturesHaveSameRemise() As Boolean
			Get
				LoadRelatedStats()

				Return Me._HasSameRemise
			End Get
		End Property

		Public ReadOnly Property TauxRemiseMaximumFactures() As Decimal
			Get
				LoadRelatedStats()

				Return Me._TauxRemiseMax
			End Get
		End Property

		Public ReadOnly Property NombreTiers() As Integer
			Get
				LoadRelatedStats()

				Return Me._NbTiers
			End Get
		End Property

		Public ReadOnly Property TotalHT() As Decimal
			Get
				LoadRelatedStats()
				Return Me._TotalHT
			End Get
		End Property

		''' <summary>
		''' The totals are held as Decimal and converted to Double for display.
		''' </summary>
		Public ReadOnly Property TotalTva() As Double
			Get
				LoadRelatedStats()
				Return CType(Me._TotalTVA, Double)
			End Get
		End Property

		Public ReadOnly Property TotalTtc() As Double
			Get
				LoadRelatedStats()
				Return CType(Me._TotalTTC, Double)
			End Get
		End Property

		Public ReadOnly Property LibelleTotalTtc() As String
			Get
				Return Me.TotalTtc.ToCurrencyString(2)
			End Get
		End Property

		Friend ReadOnly Property FacturesRegroupementMuse() As FactureCollection
			Get
				LoadRelatedStats()

				Return Me._FacturesRegroupementMuse
			End Get
		End Property

		Friend ReadOnly Property TypeDemandeFacturation() As ModeDemandeFacturation
			Get
				Return Me._TypeDemandeFact
			End Get
		End Property

		Public ReadOnly Property BilanCvo() As ITotauxCvo
			Get
				' A fresh TotalCvo is built on every call by adding each invoice with the flag
				' True. The result is not cached.
				Dim totCvo As New TotalCvo
				For Each f In Me.Factures
					totCvo.AddCvo(f, True)
				Next
				Return totCvo
			End Get
		End Property

		Public ReadOnly Property Tarifications() As TarifArticleForStatsDictionary
			Get
				' Tariffs and accounting imputations are read from the merged collection, so they
				' follow the grouping mode.
				Return Me.FacturesRegroupementMuse.Tarifications
			End Get
		End Property

		Public ReadOnly Property ImputationsComptables() As BilanImputationComptaDictionary
			Get
				Return Me.FacturesRegroupementMuse.ImputationsComptables
			End Get
		End Property

		Public Sub LoadFactures()
			LoadRelatedFactures()
		End Sub

		''' <summary>
		''' The handler is removed from the old collection before it is replaced, so a discarded
		''' collection no longer raises Factures notifications. A Nothing result from Load becomes
		''' an empty collection. _NbFactures is updated here without a change event.
		''' </summary>
		Private Sub LoadRelatedFactures()
			If _Loaded_Factures = False Then
				If _Factures IsNot Nothing Then
					RemoveHandler Me._Factures.ListChanged, AddressOf HandleSubCollectionsListChanged
				End If

				_Factures = FactureCollection.Load(Me)
				If _Factures Is Nothing Then
					_Factures = FactureCollection.NewInstance
				End If

				AddHandler Me._Factures.ListChanged, AddressOf HandleSubCollectionsListChanged

				_NbFactures = _Factures.Count

				_Loaded_Factures = True
			End If
		End Sub

		''' <summary>
		''' Forces both the invoices and the statistics to reload, wrapped in change events for the
		''' two dictionaries that depend on them.
		''' </summary>
		Public Sub RecalculateBilan()
			MyBase.OnPropertyChanging("ImputationsComptables", "Tarifications")

			Me._Loaded_Factures = False
			Me.LoadFactures()

			Me.LoadStatitiques(True)

			MyBase.OnPropertyChanged("ImputationsComptables", "Tarifications")
		End Sub

		''' <summary>
		''' With False, this loads the statistics only if they are not loaded yet. With True, it
		''' recomputes them.
		''' </summary>
		Public Sub LoadStatitiques(ByVal bForceReload As Boolean)
			If bForceReload Then
				_Loaded_Stats = False
			End If

			LoadRelatedStats()
		End Sub

		Private Sub LoadRelatedStats()
			' The field is tested instead of the Factures property, so computing statistics never
			' triggers an invoice load.
			If _Loaded_Stats OrElse _IsLoadingStats OrElse Me._Factures Is Nothing Then
				Return
			End If

			_IsLoadingStats = True
			Try

			'Mise à jour de l'attribut _NbFactures
			If Object.Equals(Me._NbFactures, Me._Factures.Count) = False Then
				MyBase.OnPropertyChanging("NombreFactures")
				Me._NbFactures = Me._Factures.Count
				MyBase.OnPropertyChanged("NombreFactures")
			End If

			'Constitution de la collection qui ne peut comporter qu'une Facture par Tiers (hors échantillonage) 
			'il y a donc besoin de fondre les factureMuseInfo pour un même Tiers dans une seule
			Dim dHash As New Dictionary(Of String, FactureRegroupementMuse)

			' Each invoice is merged into one row per key according to the grouping mode. A key
			' that is not yet present creates a FactureRegroupementMuse from that invoice.
			For Each fact In Me._Factures
				Select Case Me._ModeRegroupementFactures
					Case "COMP" 'Regroupement par tiers
						' The key tested here is fact.CodeBellemex, but the key added below is
						' t.CodeBellemex. Later invoices of the same account merge into one row
						' only when these two codes agree. Dictionary.Add throws if t.CodeBellemex
						' is already a key.
						If dHash.ContainsKey(fact.CodeBellemex) Then
							' Merges the invoice into the existing row through the + operator of
							' the row type, and the result replaces the stored row.
							dHash.Item(fact.CodeBellemex) = dHash.Item(fact.CodeBellemex) + fact
						Else
							'Recherche du tiers mapper par Bellemex
							Dim t = Bellemex.Objets.EntrepriseBellemex.LoadCodeBellemex(fact.CodeBellemex)
							' Falls back to the invoice's own Tiers when the lookup by code
							' returns nothing.
							If t Is Nothing Then
								t = fact.Tiers
							End If

							'On recréer simplement le tiers par son numéro de tiers qui ne sera pas le bon mais ce n'est pas grave car on utilsera le libelle (code bellemex)
							Dim f As New FactureRegroupementMuse(fact) With {.NumeroTiers = t.NumeroTiers}
							dHash.Add(t.CodeBellemex, f)
						End If
					Case "CHEP" 'Regroupement par cheptel
						' Invoices with the same cheptel number merge into one row, which keeps
						' the first invoice's tiers number.
						If dHash.ContainsKey(fact.NumeroCheptel) Then
							dHash.Item(fact.NumeroCheptel) = dHash.Item(fact.NumeroCheptel) + fact
						Else
							Dim f As New FactureRegroupementMuse(fact) With {.NumeroTiers = fact.NumeroTiers}
							dHash.Add(fact.NumeroCheptel, f)
						End If
					Case "NORG" 'Pas de regroupement. Chaque facture est une clé différentes. 
						' With no grouping, each invoice gets its own row, keyed by its IdFacture
						' text.
						dHash.Add(fact.IdFacture.ToString, New FactureRegroupementMuse(fact))
					Case Else
						Throw New InvalidOperationException("Le mode de regroupement des factures '{0}' n'est pas géré.".ToFormatInvariant(Me._ModeRegroupementFactures))
				End Select
			Next fact

			' The merged collection is rebuilt from scratch on each recomputation.
			Me._FacturesRegroupementMuse = FactureCollection.NewInstance
			For Each tmpF In dHash.Values
				Me._FacturesRegroupementMuse.Add(tmpF)
			Next

			'Calcul du "Total Demande " (facturation) 
			MyBase.OnPropertyChanging("TotalHT", "TotalTva", "TotalTtc", "LibelleTotalTtc")
			' The totals are reset before summing, so a recomputation never accumulates on top of
			' the previous values.
			Me._TotalHT = 0
			Me._TotalTVA = 0
			Me._TotalTTC = 0

			' Rows are grouped by CodeDemandeFacturation and each group's sums are added, so the
			' totals equal the sums of Net over all merged rows. For example, rows 100/20/120 and
			' 50/10/60 give HT 150, TVA 30 and TTC 180.
			For Each dcB In (From fact In Me._FacturesRegroupementMuse Group By fact.CodeDemandeFacturation Into TotHT = Sum(fact.Net.HT), TotTVA = Sum(fact.Net.Tva), TotTTC = Sum(fact.Net.Ttc) Select TotHT, TotTVA, TotTTC)
				Me._TotalHT += dcB.TotHT
				Me._TotalTVA += dcB.TotTVA
				Me._TotalTTC += dcB.TotTTC
			Next
			' The totals use the keep-datastate notification, while the changed counters below go
			' through OnPropertyChanged.
			MyBase.OnPropertyChangedWithKeepDatastate("TotalHT", "TotalTva", "TotalTtc", "LibelleTotalTtc")

			'Détermination de la présence ou l'absence d'une remise sur les factures composant cette demande de facturation.
			If Me._Factures.Count = 0 Then
				' Zero or one invoice counts as a uniform discount. Otherwise every invoice must
				' report ArticlesHaveSameRemise.
				Me._HasSameRemise = True
			ElseIf Me._Factures.Count = 1 Then
				Me._HasSameRemise = True
			Else
				Dim c = From fact In Me._Factures Where fact.ArticlesHaveSameRemise = False Select fact.IdFacture
				Me._HasSameRemise = Not c.Any
			End If

			'Calcul du taux de remise maximum appliqué aux factures composant cette demande de facturation.
			Me._TauxRemiseMax = If(Me._Factures.Count = 0, 0D, Me._Factures.Max(Function(f) f.TauxRemiseFacture))

			'Calcul du nombre de tiers, de demandes Ouverture Bellemex et Commande OK
			Dim c1 = From fact In Me._FacturesRegroupementMuse Group By fact.Tiers.CodeBellemex Into g = Group Select CdBellemex = CodeBellemex, CompteTiers = g.Count
			' The tiers count is the number of distinct tiers codes among the merged rows. In
			' "NORG" mode, two invoices for the same account therefore count once.
			Dim c2 = From g In c1 Select g.CdBellemex, g.CompteTiers
			Me._NbTiers = c2.Count

			' Only invoices whose Bellemex commands have a consistent amount count as valid
			' commands.
			Dim iNbCdeBellemex As Integer = (From f In Me._Factures Where f.HasCommandesBellemex And f.CommandesBellemexMontantIncoherent = False).Count
			' Each counter raises events only when its value changes. The IsDirty check below then
			' decides whether the entity is saved.
			If Object.Equals(Me._NbCdeBellemexValides, iNbCdeBellemex) = False Then
				MyBase.OnPropertyChanging("NombreCommandesBellemexValides", "LibelleNombreCommandesBellemexValides", "HasFactureWithCommandeBellemex", "CommandesBellemexCompletes", "IconeCommandesBellemexCompletes")
				Me._NbCdeBellemexValides = iNbCdeBellemex
				MyBase.OnPropertyChanged("NombreCommandesBellemexValides", "LibelleNombreCommandesBellemexValides", "HasFactureWithCommandeBellemex", "CommandesBellemexCompletes", "IconeCommandesBellemexCompletes")
			End If

			'Calcul du nombre de TitresRenseignés 
			Dim nbTitres As Integer = (From f In Me._Factures Where f.HasTitre).Count
			If Object.Equals(Me._NbTitresRenseignes, nbTitres) = False Then
				MyBase.OnPropertyChanging("NombreTitresRenseignes", "TitresCompletes", "IconeTitresCompletes")
				Me._NbTitresRenseignes = nbTitres
				MyBase.OnPropertyChanged("NombreTitresRenseignes", "TitresCompletes", "IconeTitresCompletes")
			End If

			'Ajout du 16/10/2012 : Persistance des données si besoin après chargement 
			If Me.IsDirty Then
				' A failed automatic save only shows a message. The statistics are still marked as
				' loaded.
				If Not MyBase.SaveToDatabase Then
					UserMessage.MessageCritical("Enregistrement de la demande de facturation [ID : {0}]".ToFormatInvariant(Me.IdDemandeFacturation), "L'enregistrement automatique des statistique de cette demande de facturation ne s'est pas déroulé correctement.")
				End If
			End If
			' The flags are set after the save, so any statistics access during the save returns
			' early through _IsLoadingStats instead of recursing.
			Me._IsLoadingStats = False
			Me._Loaded_Stats = True
			Finally
				' If an exception occurs, _Loaded_Stats stays False, so the next access tries the
				' computation again.
				Me._IsLoadingStats = False
			End Try
		End Sub

		''' <summary>
		''' A "P" request needs a due date strictly after today. The validation date becomes today,
		''' and nothing is saved here.
		''' </summary>
		Public Function ValiderDemande() As Boolean
			If Me._TypeFacture = "P" Then
				If Me._DtEcheance = Nothing Then
					UserMessage.MessageCritical("Validation impossible", "La validation de cette demande de facturation de type 'Prélèvement automatique' n'est pas autorisée car il manque une date d'échéance !")
					Return False
				ElseIf Me._DtEcheance <= Date.Now.Date Then
					UserMessage.MessageCritical("Validation impossible", "La date d'échéance de cette demande de facturation de type 'Prélèvement automatique' ne peut être inférieure ou égale à la date de validation !")
					Return False
				End If
			End If

			MyBase.OnPropertyChanging("DateValidation", "HasValidation")

			Me._DtValidation = Date.Now.Date

			MyBase.OnPropertyChanged("DateValidation", "HasValidation")

			Return True
		End Function

		''' <summary>
		''' Refused when the stored counters show valid Bellemex commands or issued titles. These
		''' counters are refreshed only by the stats computation. Validation and all transmission
		''' data are cleared together, so a request is never left transmitted but unvalidated.
		''' </summary>
		Public Function OterValidationDemande() As Boolean
			If Me.HasFactureWithCommandeBellemex Then
				UserMessage.MessageCritical("Retrait de validation impossible", "Le retrait de la validation de cette demande de facturation n'est pas possible car elle comporte des factures ayant donné lieu à la génération d'une commande sous Bellemex")
				Return False
			End If

			If Me.HasFactureWithTitre Then
				UserMessage.MessageCritical("Retrait de validation impossible", "Le retrait de la validation de cette demande de facturation n'est pas possible car elle comporte des factures ayant donné lieu à l'émission d'un titre")
				Return False
			End If

			MyBase.OnPropertyChanging("DateValidation", "HasValidation", "DateTransmission", "HasTransmission", "IconeTransmission", "ModeTransmission", "LibelleModeTransmission", "UtilisateurTransmission")

			' The fields are cleared directly so that a single batch of change events covers all
			' of them.
			Me._DtValidation = Nothing
			Me._DtTransmission = Nothing
			Me._ModeTransmission = String.Empty
			Me._UserTransmission = String.Empty

			MyBase.OnPropertyChanged("DateValidation", "HasValidation", "DateTransmission", "HasTransmission", "IconeTransmission", "ModeTransmission", "LibelleModeTransmission", "UtilisateurTransmission")

			Return True
		End Function

		''' <summary>
		''' Each invoice is reloaded from the database, has its totals recomputed and is saved, and
		''' the save results are not checked. This request's own statistics are not refreshed here;
		''' RecalculateBilan does that.
		''' </summary>
		Public Sub EvaluateStatutFactures()
			If Me.Factures Is Nothing OrElse Me.Factures.Count = 0 Then
				Return
			End If

			For Each f In Me.Factures
				'Forçage du rechargement sur la base des données
				f.Reload()

				'Lancement de la méthode de recalcul des totaux
				f.RecalculTotaux()
				f.SaveToDatabase()
			Next
		End Sub

		Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
			' Events are ignored while statistics are being computed and when they come from any
			' collection other than the current _Factures.
			If Me._IsLoadingStats OrElse sender IsNot Me._Factures Then
				Return
			End If

			' When GetElementIsProcessingMajSync reports True for the event, the keep-datastate
			' variant of the notification is used.
			If GetElementIsProcessingMajSync(e) Then
				MyBase.OnPropertyChangedWithKeepDatastate("Factures")
			Else
				MyBase.OnPropertyChanged("Factures")
			End If
		End Sub

#End Region

#Region "Méthodes Shared"

		Private Shared Function ReadData(ByVal idDemFact As Integer) As DataRow
			' Fetches one row by its key through the read procedure.
			Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "dbo.sp_get_FAC_DEMANDE_FACTURATION", New Microsoft.Data.SqlClient.SqlParameter("@IdDemFact", idDemFact))
		End Function

		Public Shared Function Load(ByVal idDemFact As Integer) As DemandeFacturation
			' A non-positive key returns Nothing without querying the database, and a missing row
			' also returns Nothing.
			If idDemFact <= 0 Then
				Return Nothing
			End If

			Dim dRow = DemandeFacturation.ReadData(idDemFact)
			If dRow Is Nothing Then
				Return Nothing
			End If

			Return New DemandeFacturation(dRow, 1)
		End Function

#End Region

	End Class
End Namespace
