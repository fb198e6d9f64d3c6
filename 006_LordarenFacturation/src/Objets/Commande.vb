' Defines the billing order entity, which wraps one order row and lazily loads its articles, third
' party, order batch, invoice and print history on first access. FillEntityFromDataRow fills the
' persisted fields from a row and clears every _Loaded_ flag; each related property then calls its
' LoadRelated method, which loads once and raises change notifications. Changes to articles,
' invoice type, discount or value date funnel into RecalculTotaux, which pushes discounts into
' articles and recomputes totals and counts. Saving runs validation, the
' dbo.Action_FAC_CDE_COMMANDE procedure and the Dependance hooks that regenerate and save the
' invoice and the articles. The custom serializer writes and reads every field, cache flags
' included, in one fixed order.
Option Explicit On
Option Infer Off
Option Strict On
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient
Imports System.ComponentModel


Namespace Objets

	''' <summary>
	''' Sealed entity that also exposes third-party display data (ITiersInformation), value copying
	''' (ICopyable) and the invoice-facing contract (IFactureEntity) that Facture uses to rebuild
	''' its content from this order.
	''' </summary>
	<Serializable>
	Public NotInheritable Class Commande
		Inherits BaseLordarenUpdatableDataEntity
		Implements ITiersInformation, ICopyable(Of Commande), IFactureEntity

#Region " Variables de la class "

		''' <summary>
		''' Order number within its year and organisme; 0 means not numbered, shown as "N/A" by
		''' BuildNumeroCommande.
		''' </summary>
		Private _NumCommande As Short
        Private _Annee As Annee

        ''' <summary>
        ''' Identifier of the ordering third party; LoadRelatedTiers can replace it with the
        ''' identifier of the Tiers it actually found, or set it to Nothing when none is found.
        ''' </summary>
        Private _NumeroTiers As IdentifiantTiers
        Private _DtCreation As Date
        Private _CdFabricant As String
        ''' <summary>
        ''' Reference entry looked up from _CdFabricant; stays Nothing for an empty or unknown code,
        ''' and OnValidating rejects a non-empty code whose reference is Nothing.
        ''' </summary>
        Private _RefCdFabricant As RefFacturationDivers
        ''' <summary>
        ''' One-letter invoice type; the Est* properties map "F", "R", "P", "G" and "O" to their
        ''' flags, and only "R" keeps a payment type.
        ''' </summary>
        Private _TypeFacture As String
        Private _RefTypeFacture As RefFacturationDivers
        Private _TypePaiement As String
        Private _RefTypePaiement As RefFacturationDivers
        Private _DetailPaiement As String
        Private _Commentaire As String ' Ajout le 21/04/2009
        Private _CdLotCommandes As Integer
        Private _CdPrestation As Integer
        Private _CanHaveCarnets As Boolean
        Private _CanHaveFeuillets As Boolean
        Private _CanHaveBouclesR97OC As Boolean
        ''' <summary>
        ''' CL year and month are stored apart but persisted together as one six-character value
        ''' (see AnneeMoisCL); a month of "00" means no CL month.
        ''' </summary>
        Private _AnneeCL As Annee
        Private _MoisCL As String
		Private _SecteurCL As String ' CL les plus récentes
		''' <summary>
		''' Le prélèvement, la facturation ou les octrois de gratuit d'office sont fait à cette date
		''' </summary>
		Private _DtValeur As Date
		Private _DtRealisationPrestation As Date
		Private _BonCommandeUid As String
		''' <summary>
		''' Discount held as a fraction (0.10 for ten percent); TauxRemiseForUser exposes it as a
		''' percentage.
		''' </summary>
		Private _TauxRemise As Decimal

		' Variables temporaires de travail
		Private _CalculStatistiques_EnCours As Boolean
		''' <summary>
		''' Re-entrancy guard for EvaluateCommandeValidee, whose reads of the lot, editions and
		''' invoice may raise notifications that evaluate it again.
		''' </summary>
		Private _EvaluationCommandeValidee_EnCours As Boolean

		' Articles de la commande
		Private _Loaded_Articles As Boolean
		Private _CdeArticles As CdeArticleCollection

		' Tiers de la commande
		Private _Loaded_Tiers As Boolean
		''' <summary>
		''' Cached third party, filled by LoadRelatedTiers from _NumeroTiers and _DtValeur.
		''' </summary>
		Private _Tiers As Tiers

        ' Lot des commandes
        Private _Loaded_Lot As Boolean
		Private _Lot As LotCde

		' Facture dans laquelle va apparaître la commande
		Private _Loaded_Facture As Boolean
        ''' <summary>
        ''' Invoice id and cancellation fields are copies taken from the loaded Facture by
        ''' LoadRelatedFacture; the FactureAnnule family of setters edit these copies.
        ''' </summary>
        Private _CdFacture As Integer
        Private _Facture As Facture
        Private _Annule As Boolean
		Private _DtAnnulation As Date
		Private _MotifAnnulation As String
        Private _UserAnnulation As String

        ' Editions
        Private _Loaded_Editions As Boolean
        Private _EditViews As EditHistoViewFactCollection
        ''' <summary>
        ''' Subset of _EditViews limited to manufacturer order form prints, highest Rang first;
        ''' _DtEditBonFabricant holds the date of its first entry.
        ''' </summary>
        Private _EditionsBonFabricant As EditHistoViewFactCollection
        Private _DtEditBonFabricant As Date

        ' Statistiques sur la commande
        Private _Loaded_Statistiques As Boolean
		''' <summary>
		''' Totals and counts below are computed by LoadRelatedStatistiques from the articles that
		''' carry a tariff and are reset each time it runs.
		''' </summary>
		Private _Total As Montant
		Private _NbArticles As Integer
		Private _NbCarnets As Decimal
		Private _NbFeuillets As Decimal
		Private _HasBouclesR97OC As Boolean
		Private _NbCarnets2012 As Decimal
		''' <summary>
		''' Result of the last EvaluateCommandeValidee run; the CommandeValidee property
		''' re-evaluates before returning it.
		''' </summary>
		Private _CommandeValidee As Boolean

#End Region 'Variables de la class

#Region " New "

#Region " New Public "

		''' <summary>
		''' Builds a new, unsaved order dated today with empty codes, month "00" and no discount,
		''' then runs RecalculTotaux so totals and counters start at zero.
		''' </summary>
		Public Sub New()
			MyBase.New(RegleAutorisationEntite.AutorisationComplete,
				   RegleAutorisationEntite.ValeurParDefaut,
				   RegleAutorisationEntite.ValeurParDefaut,
				   RegleAutorisationEntite.ValeurParDefaut)
			_DtCreation = Date.Now.Date
            _DtValeur = Date.Now.Date
            _MoisCL = "00"
            _TypeFacture = String.Empty
			_TypePaiement = String.Empty
            _CdFabricant = String.Empty
            _TauxRemise = 0D
            _Total = New Montant
			RecalculTotaux()
		End Sub

#End Region 'New Public

#Region " New Private "

		''' <summary>
		''' Used by the shared Load functions to build an order from a row read by one of the lookup
		''' procedures.
		''' </summary>
		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(RegleAutorisationEntite.AutorisationComplete,
					   RegleAutorisationEntite.ValeurParDefaut,
					   RegleAutorisationEntite.ValeurParDefaut,
					   RegleAutorisationEntite.ValeurParDefaut,
					   dRow, rowPosition)
		End Sub

		''' <summary>
		''' Deserialization constructor paired with GetObjectData; all state handling is left to the
		''' base class.
		''' </summary>
		Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

#End Region 'New Private

#End Region 'New

#Region " GetObjectData "

		<System.Security.SecurityCritical>
		Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region 'GetObjectData

#Region " SerializeData "

		''' <summary>
		''' Writes every field, the _Loaded_ flags, the working flags and the cached related
		''' objects, so a deserialized copy keeps what was already loaded; the order here must match
		''' InternalDeserializeOwnedData item by item, and a new field must be added at the same
		''' position in both.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
			' Base data is written before this class's fields, so the reader must also call its
			' base first.
			If writer Is Nothing Then Throw New ArgumentNullException("writer")
			MyBase.InternalSerializeOwnedData(writer, context)

			' Propriétés persistantes de l'objet
			writer.WriteOptimized(_NumCommande)
			writer.WriteObject(_Annee)
			writer.WriteObject(_NumeroTiers)
			writer.WriteOptimized(_DtCreation)
			writer.WriteOptimized(_CdFabricant)
			writer.WriteObject(_RefCdFabricant)
			writer.WriteOptimized(_TypeFacture)
			writer.WriteObject(_RefTypeFacture)
			writer.WriteOptimized(_TypePaiement)
			writer.WriteObject(_RefTypePaiement)
			writer.WriteOptimized(_DetailPaiement)
			writer.WriteOptimized(_Commentaire)
            writer.WriteOptimized(_CdLotCommandes)
            writer.WriteOptimized(_CdPrestation)
            writer.Write(_CanHaveCarnets)
            writer.Write(_CanHaveFeuillets)
            writer.Write(_CanHaveBouclesR97OC)
            writer.WriteObject(_AnneeCL)
            writer.WriteOptimized(_MoisCL)
			writer.WriteOptimized(_SecteurCL)
			writer.WriteOptimized(_DtValeur)
            writer.WriteOptimized(_DtRealisationPrestation)
            writer.WriteOptimized(_BonCommandeUid)
            writer.WriteOptimized(_TauxRemise)

			' Variables temporaires de travail
            writer.Write(_CalculStatistiques_EnCours)
            writer.Write(_EvaluationCommandeValidee_EnCours)

			' Articles de la commande
            writer.Write(_Loaded_Articles)
            writer.WriteObject(_CdeArticles)

			' Tiers de la commande
            writer.Write(_Loaded_Tiers)
            writer.WriteObject(_Tiers)

            ' Lot des commandes
            writer.Write(_Loaded_Lot)
            writer.WriteObject(_Lot)

			' Facture
			writer.WriteOptimized(_CdFacture)
            writer.Write(_Loaded_Facture)
			writer.WriteObject(_Facture)
            writer.Write(_Annule)
			writer.WriteOptimized(_DtAnnulation)
			writer.WriteOptimized(_MotifAnnulation)
            writer.WriteOptimized(_UserAnnulation)

            ' Editions
            writer.Write(_Loaded_Editions)
            writer.WriteObject(_EditViews)
            writer.WriteObject(_EditionsBonFabricant)
            writer.WriteOptimized(_DtEditBonFabricant)

			' Statistiques sur la commande
            writer.Write(_Loaded_Statistiques)
            writer.WriteObject(_Total)
            writer.WriteOptimized(_NbArticles)
            writer.WriteOptimized(_NbCarnets)
            writer.WriteOptimized(_NbFeuillets)
            writer.Write(_HasBouclesR97OC)
            writer.WriteOptimized(_NbCarnets2012)
            writer.Write(_CommandeValidee)
        End Sub

		''' <summary>
		''' Reads the fields back in exactly the order InternalSerializeOwnedData wrote them; any
		''' shift in this order or in the types read misassigns every value that follows.
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
			If reader Is Nothing Then Throw New ArgumentNullException("reader")
			MyBase.InternalDeserializeOwnedData(reader, context)

			' Each Read call must use the counterpart of its Write: ReadOptimizedInt16 for the
			' Short order number, ReadObject with a DirectCast for objects, ReadBoolean for flags.
			With reader
				' Propriétés persistantes de l'objet
				_NumCommande = .ReadOptimizedInt16
                _Annee = DirectCast(.ReadObject, Annee)
                _NumeroTiers = DirectCast(.ReadObject, IdentifiantTiers)
                _DtCreation = .ReadOptimizedDateTime
				_CdFabricant = .ReadOptimizedString
				_RefCdFabricant = DirectCast(.ReadObject, RefFacturationDivers)
				_TypeFacture = .ReadOptimizedString
				_RefTypeFacture = DirectCast(.ReadObject, RefFacturationDivers)
				_TypePaiement = .ReadOptimizedString
				_RefTypePaiement = DirectCast(.ReadObject, RefFacturationDivers)
				_DetailPaiement = .ReadOptimizedString
				_Commentaire = .ReadOptimizedString
                _CdLotCommandes = .ReadOptimizedInt32
                _CdPrestation = .ReadOptimizedInt32
                _CanHaveCarnets = .ReadBoolean
                _CanHaveFeuillets = .ReadBoolean
                _CanHaveBouclesR97OC = .ReadBoolean
                _AnneeCL = DirectCast(.ReadObject, Annee)
                _MoisCL = .ReadOptimizedString
				_SecteurCL = .ReadOptimizedString
				_DtValeur = .ReadOptimizedDateTime
                _DtRealisationPrestation = .ReadOptimizedDateTime

                _BonCommandeUid = .ReadOptimizedString

                _TauxRemise = .ReadOptimizedDecimal


				' Variables temporaires de travail
                _CalculStatistiques_EnCours = .ReadBoolean
                _EvaluationCommandeValidee_EnCours = .ReadBoolean

				' Articles de la commande
                _Loaded_Articles = .ReadBoolean
                _CdeArticles = DirectCast(.ReadObject, CdeArticleCollection)

				' Tiers de la commande
                _Loaded_Tiers = .ReadBoolean
                _Tiers = DirectCast(.ReadObject, Tiers)

                ' Lot des commandes
                _Loaded_Lot = .ReadBoolean
                _Lot = DirectCast(.ReadObject, LotCde)

				' Facture
                _CdFacture = .ReadOptimizedInt32
                _Loaded_Facture = .ReadBoolean
                _Facture = DirectCast(.ReadObject, Facture)
                _Annule = .ReadBoolean
                _DtAnnulation = .ReadOptimizedDateTime
                _MotifAnnulation = .ReadOptimizedString
                _UserAnnulation = .ReadOptimizedString

                ' Editions
                _Loaded_Editions = .ReadBoolean
                _EditViews = DirectCast(.ReadObject, EditHistoViewFactCollection)
                _EditionsBonFabricant = DirectCast(.ReadObject, EditHistoViewFactCollection)
                _DtEditBonFabricant = .ReadOptimizedDateTime

				' Statistiques sur la commande
                _Loaded_Statistiques = .ReadBoolean
                _Total = DirectCast(.ReadObject, Montant)
                _NbArticles = .ReadOptimizedInt32
				_NbCarnets = .ReadOptimizedDecimal
				_NbFeuillets = .ReadOptimizedDecimal
                _HasBouclesR97OC = .ReadBoolean
                _NbCarnets2012 = .ReadOptimizedDecimal
                _CommandeValidee = .ReadBoolean
            End With
		End Sub

#End Region 'SerializeData

#Region " Functions "

		''' <summary>
		''' Copies through the base CopyCore and casts the result back to Commande.
		''' </summary>
		Public Function Copy() As Commande Implements ICopyable(Of Commande).Copy
			Return DirectCast(CopyCore(), Commande)
		End Function

#End Region 'Functions

#Region " Properties "

#Region " Interface ITiersInformation "

        ''' <summary>
        ''' Goes through the Tiers property, so the first call loads the third party; an unresolved
        ''' third party yields an empty string.
        ''' </summary>
        Public ReadOnly Property DenominationTiers() As String Implements ITiersInformation.DenominationTiers
            Get
                If Me.Tiers IsNot Nothing Then
                    Return Me.Tiers.DenominationTiers
                Else
                    Return String.Empty
                End If
            End Get
        End Property

		Public ReadOnly Property DenominationCourteTiers() As String Implements ITiersInformation.DenominationCourteTiers
			Get
				If Me.Tiers IsNot Nothing Then
					Return Me.Tiers.DenominationCourteTiers
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public ReadOnly Property CommuneTiers() As String Implements ITiersInformation.CommuneTiers
			Get
				If Me.Tiers IsNot Nothing Then
					Return Me.Tiers.Commune
				Else
					Return String.Empty
				End If
			End Get
		End Property

		''' <summary>
		''' Reads the number straight from the stored identifier, without loading the Tiers.
		''' </summary>
		Public ReadOnly Property IdentifiantTiers() As String Implements ITiersInformation.IdentifiantTiers
			Get
				Return _NumeroTiers.Numero
			End Get
		End Property

#End Region 'Interface ITiersInformation

#Region " Implémentation of BaseLordarenUpdatableDataEntity "

		''' <summary>
		''' Reloading re-reads the row by the current IdCommande through ReadData.
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
			Get
				Return ReadData(IdCommande)
			End Get
		End Property

		''' <summary>
		''' Database worker the base class uses for saving; it is the same InterServices worker that
		''' ReadData and Load query.
		''' </summary>
		Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
			Get
                Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance
            End Get
		End Property

		''' <summary>
		''' Maps a row from the order procedures onto the fields; the order matters because the CL
		''' year fallback reads Annee set just above and MajCaracteristiquesPrestation at the end
		''' needs both _CdPrestation and _Annee.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
			If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
			' The database key comes first so IdCommande is valid for any later lookup that uses
			' it.
			SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdCommande")))

			_NumCommande = CShort(dRow.Item("NumCommande"))
            _Annee = New Annee(dRow.Item("CdAnnee").ToString)

            _CdPrestation = CInt(dRow.Item("CdPrestation"))
            Dim eTypeTiers As TypeTiersEnum = CType(CInt(dRow.Item("TypeTiers")), TypeTiersEnum)
            ' A cheptel third party with a holder number gets a three-part identifier with the
            ' holder number trimmed; every other case uses number and type only.
            If eTypeTiers = TypeTiersEnum.Cheptel And Not dRow.IsNull("NumDetenteur") Then
                _NumeroTiers = New IdentifiantTiers(dRow.Item("NumeroTiers").ToString, eTypeTiers, dRow.Item("NumDetenteur").ToString.Trim)
            Else
                _NumeroTiers = New IdentifiantTiers(dRow.Item("NumeroTiers").ToString, eTypeTiers)
            End If

            _DtCreation = CDate(dRow.Item("DtCreation"))
			If Not dRow.IsNull("CdFabricant") Then
				_CdFabricant = dRow.Item("CdFabricant").ToString
				' Unlike the CodeFabricant setter, this lookup reads the dictionary without a
				' ContainsKey check.
				Dim fabricantDictionary As DictionarySpecialized.FabricantDictionary = DictionarySpecialized.FabricantDictionary.NewInstance
				_RefCdFabricant = fabricantDictionary.Item(_CdFabricant)
			Else
				_CdFabricant = String.Empty
				_RefCdFabricant = Nothing
			End If
			_TypeFacture = dRow.Item("TypeFacture").ToString
            Dim typeFactureDictionary As DictionarySpecialized.TypeFactureDictionary = DictionarySpecialized.TypeFactureDictionary.NewInstance
            _RefTypeFacture = typeFactureDictionary.Item(_TypeFacture)
            If Not dRow.IsNull("TypePaiement") Then
				_TypePaiement = dRow.Item("TypePaiement").ToString
				Dim typePaiementDictionary As DictionarySpecialized.TypePaiementDictionary = DictionarySpecialized.TypePaiementDictionary.NewInstance
				_RefTypePaiement = typePaiementDictionary.Item(_TypePaiement)
			Else
				_TypePaiement = String.Empty
				_RefTypePaiement = Nothing
			End If
            _DetailPaiement = If(Not dRow.IsNull("DetailPaiement"), dRow.Item("DetailPaiement").ToString, String.Empty)
            _Commentaire = If(Not dRow.IsNull("Commentaire"), dRow.Item("Commentaire").ToString, String.Empty)
            CodeOrganisme = dRow.Item("CdOrganisme").ToString

            _CdLotCommandes = If(Not dRow.IsNull("CdLotCommandes"), CInt(dRow.Item("CdLotCommandes")), 0)
            ' A six-character value is split four plus two: the first four characters build the CL
            ' Annee and the last two become the month; a missing or other-length value falls back
            ' to the order's year with month "00".
            If Not dRow.IsNull("MoisCL") Then
                Dim sTemp As String = dRow("MoisCL").ToString().Trim()
                If sTemp.Length = 6 Then
                    _AnneeCL = New Annee(sTemp.Substring(0, 4))
                    _MoisCL = sTemp.Substring(4, 2)
                Else
                    _AnneeCL = Annee
                    _MoisCL = "00"
                End If
            Else
                _AnneeCL = Annee
                _MoisCL = "00"
            End If
            _SecteurCL = If(Not dRow.IsNull("SectCL"), dRow.Item("SectCL").ToString, String.Empty)
			_DtValeur = CDate(dRow.Item("DtValeur"))
            ' A missing completion date is kept as Date.MinValue, the value the rest of the class
            ' treats as unset.
            _DtRealisationPrestation = If(Not dRow.IsNull("DtRealisationPrestation"), CDate(dRow.Item("DtRealisationPrestation")), Date.MinValue)
            _BonCommandeUid = If(Not dRow.IsNull("BonCommandeUid"), dRow.Item("BonCommandeUid").ToString(), String.Empty)

            _TauxRemise = CDec(dRow.Item("TauxRemise"))


            ' Every related object is marked unloaded so the next access reloads it against this
            ' row's values instead of reusing stale data.
            _Loaded_Articles = False
            _Loaded_Tiers = False
            _Loaded_Lot = False
    		_Loaded_Facture = False

            _Loaded_Editions = False 'Prendre en compte 1er Chargement à la 1ere demande

            _Loaded_Statistiques = False

            ' Recomputes the carnets, feuillets and R97OC flags from the prestation category and
            ' year just read.
            MajCaracteristiquesPrestation()
        End Sub

		''' <summary>
		''' Mise à jour de la commande par dbo.Action_FAC_CDE_COMMANDE. Le lot 0 et les codes vides de
		''' fabricant, de paiement et de détenteur partent à NULL, comme ils sont lus.
		''' </summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			' InputOutput so the same parameter carries the existing key on update and returns the
			' created key on insert, where DBNull is sent.
			Dim pIdCommande As New SqlParameter("@IdCommande", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdCommande))}
			' ProcessEntityWithUpdateResults turns the procedure's outcome into the success flag
			' returned below.
			Dim success As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_CDE_COMMANDE",
				New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
				New SqlParameter("@CdComptabilite", SqlDbType.VarChar, 3) With {.Value = FillParameter(CodeComptabilite)},
				pIdCommande,
				New SqlParameter("@CdAnnee", SqlDbType.Char, 2) With {.Value = FillParameter(_Annee.Notation2Chiffres)},
				New SqlParameter("@CdPrestation", SqlDbType.Int) With {.Value = FillParameter(_CdPrestation)},
				New SqlParameter("@TypeTiers", SqlDbType.Int) With {.Value = FillParameter(CInt(_NumeroTiers.TypeTiers))},
				New SqlParameter("@CdFabricant", SqlDbType.VarChar, 1) With {.Value = If(String.IsNullOrEmpty(_CdFabricant), DBNull.Value, CObj(_CdFabricant))},
				New SqlParameter("@TypeFacture", SqlDbType.Char, 1) With {.Value = FillParameter(_TypeFacture)},
				New SqlParameter("@TypePaiement", SqlDbType.VarChar, 1) With {.Value = If(String.IsNullOrEmpty(_TypePaiement), DBNull.Value, CObj(_TypePaiement))},
				New SqlParameter("@DetailPaiement", SqlDbType.VarChar, 50) With {.Value = FillParameter(_DetailPaiement)},
				New SqlParameter("@Commentaire", SqlDbType.VarChar, 255) With {.Value = FillParameter(_Commentaire)},
				New SqlParameter("@CdOrganisme", SqlDbType.Char, 5) With {.Value = FillParameter(CodeOrganisme)},
				New SqlParameter("@CdLotCommandes", SqlDbType.Int) With {.Value = If(_CdLotCommandes = 0, DBNull.Value, CObj(_CdLotCommandes))},
				New SqlParameter("@MoisCL", SqlDbType.VarChar, 6) With {.Value = FillParameter(AnneeMoisCL)},
				New SqlParameter("@SectCL", SqlDbType.VarChar, 3) With {.Value = FillParameter(_SecteurCL)},
				New SqlParameter("@DtValeur", SqlDbType.DateTime) With {.Value = FillParameter(_DtValeur)},
				New SqlParameter("@DtRealisationPrestation", SqlDbType.DateTime) With {.Value = FillParameter(_DtRealisationPrestation)},
				New SqlParameter("@NumDetenteur", SqlDbType.VarChar, 12) With {.Value = If(String.IsNullOrEmpty(_NumeroTiers.NumeroDetenteur), DBNull.Value, CObj(_NumeroTiers.NumeroDetenteur))},
				New SqlParameter("@BonCommandeUid", SqlDbType.VarChar, 20) With {.Value = FillParameter(_BonCommandeUid)},
				New SqlParameter("@TauxRemise", SqlDbType.Decimal) With {.Precision = 5, .Scale = 2, .Value = FillParameter(_TauxRemise)},
				New SqlParameter("@NumeroTiers", SqlDbType.VarChar, 16) With {.Value = FillParameter(_NumeroTiers.Numero)}))
			' Sur une insertion, la procédure rend la clé créée.
			If success AndAlso mode = ModeInsert AndAlso TypeOf pIdCommande.Value Is Integer Then SetObjectDatabasePrimaryKeyValue(pIdCommande.Value)
			' The key is set only when the insert succeeded and the output value is an Integer;
			' otherwise the key stays unset and IdCommande reads 0.
			Return success
		End Function

        ''' <summary>
        ''' After an insert, regenerates and saves the invoice and only then saves each article that
        ''' is not deleted, giving it the new IdCommande first; articles cannot be saved earlier
        ''' because the order key does not exist before the insert, and any failed step returns
        ''' False.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
            If RegenererFacture() Then
                If Me.Facture Is Nothing Then
                    Return False
                Else
                    If Me.Facture.SaveToDatabase Then
                        ' Si la mise à jour de la commande a généré des modifications sur la facture, la facture doit être mise à jour.
                        For Each Article As CdeArticle In Articles
                            If Article.DataState <> DataState.Deleted Then
                                Article.CodeCommande = Me.IdCommande
                                If Not Article.SaveToDatabase Then Return False
                            End If
                        Next
                        Return MyBase.DependanceUpdateAfterAdding()
                    Else
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Before an update, attempts an invoice regeneration, whose result is ignored, saves any
        ''' existing invoice, then saves dirty articles only if they were loaded and the order is
        ''' not validated, so a validated order never rewrites its articles here.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            Call RegenererFacture()

            ' Code et mise à jour de la facture avant la commande
            ' La commande se fiche royalement des articles déjà facturés !
            If Me.Facture IsNot Nothing Then
                If Me.Facture.SaveToDatabase Then
                    ' Si la mise à jour de la commande a généré des modifications sur la facture, la facture doit être mise à jour.
                Else
                    Return False
                End If
            End If

            If _Loaded_Articles And Not Me.CommandeValidee AndAlso Articles IsNot Nothing Then
                If Articles.IsDirty Then
                    If Not Articles.SaveToDatabase Then
                        Return False
                    Else
                        ' Si la mise à jour des articles a généré des modifications sur la commande, la commande doit être mise à jour.
                    End If
                End If
            End If

            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        ''' <summary>
        ''' Before a delete, saves the invoice first and then any dirty article changes, including
        ''' the deletions marked by Delete; a failure in either returns False.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
            ' La commande se fiche royalement des articles déjà facturés !
            If Me.Facture IsNot Nothing Then
                If Not Me.Facture.SaveToDatabase Then
                    Return False
                Else
                    ' Si la mise à jour de la commande a généré des modifications sur la facture, la facture doit être mise à jour.
                End If
            End If

            If Articles IsNot Nothing Then
                If Articles.IsDirty Then
                    If Not Articles.SaveToDatabase Then
                        Return False
                    Else
                        ' Si la mise à jour des articles a généré des modifications sur la commande, la commande doit être mise à jour.
                    End If
                End If
            End If

            Return MyBase.DependanceUpdateBeforeDeleting()
        End Function

        ''' <summary>
        ''' Checks run in a fixed order and the first failure shows a warning, sets Validated to
        ''' False and stops; only a fully valid order reaches the invoice type confirmation and the
        ''' authorization check at the end.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            If _Annee Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'année de la commande n'est pas définie !")
                e.Validated = False
                Exit Sub
            End If

            If String.IsNullOrEmpty(_TypeFacture) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de facture n'est pas défini !")
                e.Validated = False
                Exit Sub
            Else
                ' For type "R", the payment type is required.
                If _TypeFacture = "R" Then
                    If String.IsNullOrEmpty(_TypePaiement) Then
                        UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de paiement n'est pas défini pour un facturation de type <Reçu> !")
                        e.Validated = False
                        Exit Sub
                    End If
                End If
            End If

            ' Prestation must be resolved here because ConfirmFacturationType reads
            ' Me.Prestation.Categorie without a null check.
            If Me.Prestation Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le type de commande n'est pas défini !")
                e.Validated = False
                Exit Sub
            End If

            If Me.Tiers Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le tiers qui passe commande n'est pas défini !")
                e.Validated = False
                Exit Sub
            Else
                ' A cheptel third party needs a holder number, matching how FillEntityFromDataRow
                ' builds cheptel identifiers.
                If Me.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel And String.IsNullOrEmpty(Me.Tiers.NumeroTiers.NumeroDetenteur) Then
                    UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Un numéro de détenteur doit être associé à un tiers de type cheptel !")
                    e.Validated = False
                    Exit Sub
                End If
            End If

            If _DtCreation = Date.MinValue Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date de saisie de la commande n'est pas définie !")
                e.Validated = False
                Exit Sub
            End If

            If _DtValeur = Date.MinValue Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "La date de valeur de la commande n'est pas définie !")
                e.Validated = False
                Exit Sub
            Else
                ' The value date may equal the creation date but never be later than it.
                If _DtValeur > _DtCreation Then
                    UserMessage.MessageWarning(WarnTitleSaisieNonValide, "La date de valeur de la commande ne peut pas être supérieur à la date de saisie !")
                    e.Validated = False
                    Exit Sub
                End If
            End If

            If Me.Organisme Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'organisme gèrant la commande n'est pas défini !")
                e.Validated = False
                Exit Sub
            Else
                ' An organisme without an accounting setup is rejected because saving sends its
                ' CodeComptabilite and the full order label needs it.
                If Not Me.Organisme.HasComptabilite Then
                    UserMessage.MessageWarning(WarnTitleSaisieNonValide, "L'organisme rattaché à cette commande n'est pas valide car il n'a pas de comptabilité définie !")
                    e.Validated = False
                    Exit Sub
                End If
            End If

            If Not String.IsNullOrEmpty(_CdFabricant) And _RefCdFabricant Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "Le code référence du fabriquant '{0}' n'est pas valide car il n'existe pas dans la table de référence !", _CdFabricant)
                e.Validated = False
                Exit Sub
            End If

            If Not String.IsNullOrEmpty(_TypeFacture) And _RefTypeFacture Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "Le type de facture '{0}' n'est pas valide car il n'existe pas dans la table de référence !", _TypeFacture)
                e.Validated = False
                Exit Sub
            End If

            If Not String.IsNullOrEmpty(_TypePaiement) And _RefTypePaiement Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, "Le type de paiement '{0}' n'est pas valide car il n'existe pas dans la table de référence !", _TypePaiement)
                e.Validated = False
                Exit Sub
            End If

            ' Through the TypeFacture setter, so a changed type also refreshes payment fields,
            ' article discounts and totals; a cancelled invoice keeps its type.
            If Not Me.FactureAnnule Then TypeFacture = ConfirmFacturationType(_TypeFacture)

			' When the authorization check fails, the order is reloaded from the database,
			' discarding the user's pending edits, and marked invalid.
			If Not CheckAutorisationWhileValidation() Then
				Reload()
				e.Validated = False
			End If
        End Sub

		''' <summary>
		''' Refuses deletion for a validated order, and for one whose invoice refuses
		''' DeleteWithCommande, in which case the invoice is reloaded so the cached cancellation
		''' fields match the database; otherwise marks all articles deleted before the base delete.
		''' </summary>
		Public Overrides Function Delete() As Boolean
            Dim titre As String = "Commande - Suppression non autorisée [ID: {0}]".ToFormatInvariant(IdCommande)
			If Me.CommandeValidee Then
                UserMessage.MessageWarning(titre, "La suppression de cette commande n'est pas autorisée car elle a été validée !")
                Return False
            ElseIf _Facture IsNot Nothing AndAlso Not _Facture.DeleteWithCommande(Me) Then
                UserMessage.MessageWarning(titre, "La suppression de cette commande n'est pas autorisée car elle est associée à des éléments de facturation non supprimables !")
				_Loaded_Facture = False
                LoadRelatedFacture()
                Return False
            Else
                Me.Articles.DeleteAll()
                Return MyBase.Delete()
            End If
        End Function

		''' <summary>
		''' Identity shown for this entity is the numeric key as an invariant string.
		''' </summary>
		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
                Return IdCommande.ToNumberInvariantString
            End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Commande"
			End Get
		End Property

#End Region 'Implémentation of BaseLordarenUpdatableDataEntity

#Region " Commande "

        ''' <summary>
        ''' Zero until the order is saved; LoadRelatedFacture and RegenererFacture test for this
        ''' value.
        ''' </summary>
        Public ReadOnly Property IdCommande() As Integer
            Get
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

		Public ReadOnly Property NumeroCommande() As Short
			Get
				Return _NumCommande
			End Get
		End Property

		Public ReadOnly Property LibelleNumeroCommande() As String
			Get
				Return BuildNumeroCommande(_NumCommande)
			End Get
		End Property

		''' <summary>
		''' Depends on the organisme, the year and the number; see BuildNumeroCommandeComplet for
		''' the "N/A" cases.
		''' </summary>
		Public ReadOnly Property LibelleNumeroCommandeComplet() As String
            Get
                Return BuildNumeroCommandeComplet(Me.Organisme, _Annee, _NumCommande)
            End Get
        End Property

        ''' <summary>
        ''' Setter raises change notifications for Annee, CodeAnnee and LibelleAnnee together
        ''' because all three are read from _Annee.
        ''' </summary>
        Public Property Annee() As Annee
            Get
                Return _Annee
            End Get
            Set(ByVal value As Annee)
                If Object.Equals(_Annee, value) Then Exit Property
                OnPropertyChanging(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
                _Annee = value
                OnPropertyChanged(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
            End Set
        End Property

        Public Property CodeAnnee() As String
            Get
                Return If(_Annee Is Nothing, String.Empty, _Annee.Notation2Chiffres)
            End Get
            Set(ByVal value As String)
                ' Compares against the current two-digit notation, with an empty string standing
                ' for no year, so setting the same code is a no-op.
                If Object.Equals(If(_Annee Is Nothing, String.Empty, _Annee.Notation2Chiffres), value) Then Exit Property
                OnPropertyChanging(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
                ' Builds a new Annee from the given code.
                _Annee = New Annee(value)
                OnPropertyChanged(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
            End Set
        End Property

        Public ReadOnly Property LibelleAnnee() As String
            Get
                If _Annee IsNot Nothing Then
                    Return _Annee.Notation4Chiffres
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Changing the identifier marks the Tiers unloaded, so the next Tiers access loads the
        ''' third party that matches the new value.
        ''' </summary>
        Public Property NumeroTiers() As IdentifiantTiers Implements IFactureEntity.NumeroTiers
            Get
                Return _NumeroTiers
            End Get
            Set(ByVal value As IdentifiantTiers)
                If Object.Equals(_NumeroTiers, value) Then Exit Property
                OnPropertyChanging(New String() {"Tiers", "NumeroTiers", "AdresseCourrierFormatted", "AdresseFacturationFormatted", "CiviliteTiers", "NomTiers", "NomCompletTiers", "CommuneTiers", "IdentifiantTiers", "Departement"})
                _NumeroTiers = value
                _Loaded_Tiers = False
                OnPropertyChanged(New String() {"Tiers", "NumeroTiers", "AdresseCourrierFormatted", "AdresseFacturationFormatted", "CiviliteTiers", "NomTiers", "NomCompletTiers", "CommuneTiers", "IdentifiantTiers", "Departement"})
            End Set
        End Property

		Public ReadOnly Property DateCreation() As Date
			Get
				Return _DtCreation
			End Get
		End Property

        ''' <summary>
        ''' Returns only the date part, with Date.MinValue kept as the unset marker.
        ''' </summary>
        Public Property DateValeur() As Date Implements IFactureEntity.DateValeur
            Get
                If _DtValeur <> Date.MinValue Then Return _DtValeur.Date
                Return Date.MinValue
            End Get
            Set(ByVal value As Date)
                ' Compares against the full stored value, time included; the stored value is
                ' always truncated to its date.
                If Object.Equals(_DtValeur, value) Then Exit Property
                OnPropertyChanging("DateValeur")
                _DtValeur = If(value = Date.MinValue, Date.MinValue, value.Date)
                OnPropertyChanged("DateValeur")
                ' Totals are recomputed because the value date is part of the order data the
                ' articles are evaluated against.
                RecalculTotaux()
            End Set
        End Property

        ''' <summary>
        ''' Resolves the reference entry at once; an unknown code leaves it Nothing, which
        ''' OnValidating then reports.
        ''' </summary>
        Public Property CodeFabricant() As String
            Get
                Return _CdFabricant
            End Get
            Set(ByVal value As String)
                If Object.Equals(_CdFabricant, value) Then Exit Property
                OnPropertyChanging(New String() {"CodeFabricant", "LibelleCodeFabricant"})
                _CdFabricant = value
                If Not String.IsNullOrEmpty(value) Then
                    Dim fabricantDictionary As DictionarySpecialized.FabricantDictionary = DictionarySpecialized.FabricantDictionary.NewInstance
                    _RefCdFabricant = If(fabricantDictionary.ContainsKey(value), fabricantDictionary.Item(value), Nothing)
                Else
                    _RefCdFabricant = Nothing
                End If
                OnPropertyChanged(New String() {"CodeFabricant", "LibelleCodeFabricant"})
            End Set
        End Property

        Public ReadOnly Property LibelleCodeFabricant() As String
            Get
                If _RefCdFabricant IsNot Nothing Then
                    Return _RefCdFabricant.LibRef
                Else
                    Return String.Empty
                End If
            End Get
        End Property

		''' <summary>
		''' The setter keeps the payment fields consistent with the type and then updates article
		''' discounts, since "P" changes the discount each article receives.
		''' </summary>
		Public Property TypeFacture() As String Implements IFactureEntity.TypeFacture
			Get
				Return _TypeFacture
			End Get
			Set(ByVal value As String)
				If Object.Equals(_TypeFacture, value) Then Exit Property
				OnPropertyChanging(New String() {"TypeFacture", "LibelleTypeFacture", "TypePaiement", "LibelleTypePaiement", "DetailPaiement", "EstFacture", "EstRecu", "EstPrelevement", "EstGratuit", "EstBellemex"})
				_TypeFacture = value
				'Si argument nécessaire, rajouter une propriété à cet objet !
				If value <> "R" Then
					_TypePaiement = String.Empty
					_RefTypePaiement = Nothing
                    _DetailPaiement = String.Empty
                ElseIf String.IsNullOrEmpty(_TypePaiement) Then
                    _TypePaiement = "C"
                    Dim pDictionary As DictionarySpecialized.TypePaiementDictionary = DictionarySpecialized.TypePaiementDictionary.NewInstance
                    _RefTypePaiement = If(pDictionary.ContainsKey(_TypePaiement), pDictionary.Item(_TypePaiement), Nothing)
                End If
				If Not String.IsNullOrEmpty(value) Then
					Dim fDictionary As DictionarySpecialized.TypeFactureDictionary = DictionarySpecialized.TypeFactureDictionary.NewInstance
					_RefTypeFacture = If(fDictionary.ContainsKey(value), fDictionary.Item(value), Nothing)
				Else
					_RefTypeFacture = Nothing
				End If
				OnPropertyChanged(New String() {"TypeFacture", "LibelleTypeFacture", "TypePaiement", "LibelleTypePaiement", "DetailPaiement", "EstFacture", "EstRecu", "EstPrelevement", "EstGratuit", "EstBellemex"})

                ' Must run before RecalculTotaux; RecalculTotaux also calls it, so the articles
                ' are updated twice on this path.
                MajArticleWithRemise()

                RecalculTotaux()
            End Set
		End Property

		Public ReadOnly Property LibelleTypeFacture() As String
			Get
				If _RefTypeFacture IsNot Nothing Then
					Return _RefTypeFacture.LibRef
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public ReadOnly Property EstFacture() As Boolean Implements IFactureEntity.EstFacture
			Get
				Return _TypeFacture = "F"
			End Get
		End Property

		Public ReadOnly Property EstRecu() As Boolean Implements IFactureEntity.EstRecu
			Get
				Return _TypeFacture = "R"
			End Get
        End Property

        Public ReadOnly Property EstPrelevement() As Boolean Implements IFactureEntity.EstPrelevement
            Get
                Return _TypeFacture = "P"
            End Get
        End Property

		Public ReadOnly Property EstGratuit() As Boolean Implements IFactureEntity.EstGratuit
			Get
				Return _TypeFacture = "G"
			End Get
		End Property

		Public ReadOnly Property EstBellemex() As Boolean Implements IFactureEntity.EstBellemex
			Get
				Return _TypeFacture = "O"
			End Get
		End Property

        ''' <summary>
        ''' Code and reference are compared and notified separately, so a value whose reference
        ''' lookup gives the same result raises only the TypePaiement notification.
        ''' </summary>
        Public Property TypePaiement() As String
            Get
                Return _TypePaiement
            End Get
            Set(ByVal value As String)
                Dim newRefTypePaiement As RefFacturationDivers
                If Not String.IsNullOrEmpty(value) Then
                    Dim pDictionary As DictionarySpecialized.TypePaiementDictionary = DictionarySpecialized.TypePaiementDictionary.NewInstance
                    newRefTypePaiement = If(pDictionary.ContainsKey(value), pDictionary.Item(value), Nothing)
                Else
                    newRefTypePaiement = Nothing
                End If

                If Not Object.Equals(_TypePaiement, value) Then
                    OnPropertyChanging("TypePaiement")
                    _TypePaiement = value
                    OnPropertyChanged("TypePaiement")
                End If

                If Not Object.Equals(_RefTypePaiement, newRefTypePaiement) Then
                    OnPropertyChanging("LibelleTypePaiement")
                    _RefTypePaiement = newRefTypePaiement
                    OnPropertyChanged("LibelleTypePaiement")
                End If
            End Set
        End Property

		Public ReadOnly Property LibelleTypePaiement() As String
			Get
				If _RefTypePaiement IsNot Nothing Then
					Return _RefTypePaiement.LibRef
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public Property DetailPaiement() As String
			Get
				Return _DetailPaiement
			End Get
			Set(ByVal value As String)
				If Object.Equals(_DetailPaiement, value) Then Exit Property
				OnPropertyChanging("DetailPaiement")
				_DetailPaiement = value
				OnPropertyChanged("DetailPaiement")
			End Set
		End Property

		Public Property Commentaire() As String
			Get
				Return _Commentaire
			End Get
			Set(ByVal value As String)
				If Object.Equals(_Commentaire, value) Then Exit Property
				OnPropertyChanging("Commentaire")
				_Commentaire = value
				OnPropertyChanged("Commentaire")
			End Set
		End Property

		''' <summary>
		''' Re-exposes the base Organisme; LibelleNumeroCommandeComplet and BonCommandeOrganismeUid
		''' depend on it.
		''' </summary>
		Public Shadows Property Organisme() As Organisme
			Get
				Return MyBase.Organisme
			End Get
			Set(ByVal value As Organisme)
				MyBase.Organisme = value
			End Set
		End Property

		Public Shadows Property CodeOrganisme() As String
            Get
                Return MyBase.CodeOrganisme
            End Get
            Set(ByVal value As String)
                MyBase.CodeOrganisme = value
            End Set
        End Property

        ''' <summary>
        ''' Changing the batch code drops the cached LotCde so LotCommandes loads the new batch on
        ''' its next access.
        ''' </summary>
        Public Property CodeLotCommandes() As Integer
            Get
                Return _CdLotCommandes
            End Get
            Set(ByVal value As Integer)
                If Object.Equals(_CdLotCommandes, value) Then Exit Property
                OnPropertyChanging("CodeLotCommandes")
                _CdLotCommandes = value
                _Loaded_Lot = False
                _Lot = Nothing
                OnPropertyChanged("CodeLotCommandes")
            End Set
        End Property

        Public ReadOnly Property CodePrestation() As Integer
            Get
                Return _CdPrestation
            End Get
        End Property

        ''' <summary>
        ''' The getter resolves the prestation through Prestation.GetPrestation on every access, so
        ''' derived properties copy it into a local variable to call it once.
        ''' </summary>
        Public Property Prestation() As Prestation Implements IFactureEntity.Prestation
            Get
                Return Prestation.GetPrestation(_CdPrestation)
            End Get
            Set(ByVal value As Prestation)
                ' Nothing is stored as code 0.
                Dim iCodePrestation As Integer = If(value Is Nothing, 0, value.IdPrestation)

                If Object.Equals(_CdPrestation, iCodePrestation) Then Exit Property
                OnPropertyChanging(New String() {"Prestation", "CodePrestation", "TypePrestation", "LibelleTypePrestation", "CodeCategoriePrestation"})
                _CdPrestation = iCodePrestation
                OnPropertyChanged(New String() {"Prestation", "CodePrestation", "TypePrestation", "LibelleTypePrestation", "CodeCategoriePrestation"})

                ' A new prestation can change the automatic-debit discount rate and the category,
                ' so article discounts and the carnets, feuillets and R97OC flags are refreshed.
                MajArticleWithRemise()
                MajCaracteristiquesPrestation()
            End Set
        End Property

        Public ReadOnly Property TypePrestation() As String
            Get
                Dim _prestation As Prestation = Me.Prestation
                If _prestation IsNot Nothing Then
                    Return _prestation.CodePrestation
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property LibelleTypePrestation() As String
            Get
                Dim _prestation As Prestation = Me.Prestation
                If _prestation IsNot Nothing Then
                    Return _prestation.LibellePrestation
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property CodeCategoriePrestation() As String
            Get
                Dim _prestation As Prestation = Me.Prestation
                If _prestation IsNot Nothing Then
                    Return _prestation.CodeCategorie
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public ReadOnly Property CanHaveCarnets() As Boolean
            Get
                Return _CanHaveCarnets
            End Get
        End Property

        Public ReadOnly Property CanHaveFeuillets() As Boolean
            Get
                Return _CanHaveFeuillets
            End Get
        End Property

        Public ReadOnly Property CanHaveBouclesR97OC() As Boolean
            Get
                Return _CanHaveBouclesR97OC
            End Get
        End Property

        ''' <summary>
        ''' When no CL year is set, the getter adopts the order's year and stores it, so the
        ''' fallback persists.
        ''' </summary>
        Public Property AnneeCL() As Annee
            Get
                If _AnneeCL Is Nothing Then
                    _AnneeCL = _Annee
                End If
                Return _AnneeCL
            End Get
            Set(ByVal value As Annee)
                If Object.Equals(_AnneeCL, value) Then Exit Property
                OnPropertyChanging({"AnneeCL", "MoisCL", "AnneeMoisCL"})
                _AnneeCL = value
                OnPropertyChanged({"AnneeCL", "MoisCL", "AnneeMoisCL"})
            End Set
        End Property

        Public Property MoisCL() As String
            Get
                Return _MoisCL
            End Get
            Set(ByVal value As String)
                ' Anything other than a two-character string is normalized to "00", the no-month
                ' marker; for example "3" becomes "00".
                If String.IsNullOrEmpty(value) OrElse value.Length <> 2 Then value = "00"
                If Object.Equals(_MoisCL, value) Then Exit Property
                OnPropertyChanging({"AnneeCL", "MoisCL", "AnneeMoisCL"})
                _MoisCL = value
                OnPropertyChanged({"AnneeCL", "MoisCL", "AnneeMoisCL"})
            End Set
        End Property

        Public ReadOnly Property AnneeMoisCL() As String
            Get
                If _AnneeCL Is Nothing Then _AnneeCL = Me.Annee
                If _AnneeCL Is Nothing Or _MoisCL.Length <> 2 Or _MoisCL = "00" Then Return String.Empty
                Return _AnneeCL.Notation4Chiffres & _MoisCL
            End Get
        End Property

        Public Property SecteurCL() As String
            Get
                Return _SecteurCL
            End Get
            Set(ByVal value As String)
                If Object.Equals(_SecteurCL, value) Then Exit Property
                OnPropertyChanging("SecteurCL")
                _SecteurCL = value
                OnPropertyChanged("SecteurCL")
            End Set
        End Property

        Public Property DateRealisationPrestation() As Date
            Get
                Return _DtRealisationPrestation
            End Get
            Set(ByVal value As Date)
                ' Only the date part counts, so changing just the time of day does nothing.
                If Object.Equals(_DtRealisationPrestation.Date, value.Date) Then Exit Property
                OnPropertyChanging("DateRealisationPrestation")
                _DtRealisationPrestation = value.Date
                OnPropertyChanged("DateRealisationPrestation")
            End Set
        End Property

        Public Property BonCommandeUid() As String
            Get
                Return _BonCommandeUid
            End Get
            Set(ByVal value As String)
                If Object.Equals(_BonCommandeUid, value) Then Exit Property
                OnPropertyChanging(New String() {"BonCommandeUid", "ModeleBonCommande", "BonCommandeOrganismeUid"})
                _BonCommandeUid = value
                OnPropertyChanged(New String() {"BonCommandeUid", "ModeleBonCommande", "BonCommandeOrganismeUid"})
            End Set
        End Property

        ''' <summary>
        ''' Builds the key used to look up the order form template: the organisme code, "*", then
        ''' the form uid, or an empty string when either part is empty.
        ''' </summary>
        Public ReadOnly Property BonCommandeOrganismeUid() As String
            Get
                If String.IsNullOrEmpty(Me.CodeOrganisme) Or String.IsNullOrEmpty(Me.BonCommandeUid) Then
                    Return String.Empty
                Else
                    Return Me.CodeOrganisme & "*" & Me.BonCommandeUid
                End If
            End Get
        End Property

        Public Property TauxRemise() As Decimal
            Get
                Return _TauxRemise 'lecture en base
            End Get
            Set(ByVal value As Decimal)
                ' The recalculation runs before the PropertyChanged notification, so listeners see
                ' totals that already include the new rate.
                If Object.Equals(_TauxRemise, value) Then Exit Property
                OnPropertyChanging(New String() {"TauxRemise", "TauxRemiseForUser"})
                _TauxRemise = value 'sauvegarde personnalisée
                RecalculTotaux()
                OnPropertyChanged(New String() {"TauxRemise", "TauxRemiseForUser"})
            End Set
        End Property

        ''' <summary>
        ''' Percentage view of TauxRemise: setting 10 stores 0.10 and reading gives back 10.
        ''' </summary>
        Public Property TauxRemiseForUser() As Decimal
            Get
                Return TauxRemise * 100D
            End Get
            Set(ByVal value As Decimal)
                If Object.Equals(TauxRemiseForUser, value) Then Exit Property
                OnPropertyChanging(New String() {"TauxRemise", "TauxRemiseForUser"})
                TauxRemise = value / 100D
                OnPropertyChanged(New String() {"TauxRemise", "TauxRemiseForUser"})
            End Set
        End Property

#End Region 'Commande

#Region " Propriétés liées aux articles de la commande "

		''' <summary>
		''' Lazy: the first access loads the articles and subscribes to their list changes.
		''' </summary>
		Public ReadOnly Property Articles() As CdeArticleCollection
			Get
				LoadRelatedArticles()
				Return _CdeArticles
			End Get
        End Property

#End Region 'Propriétés liées aux articles de la commande

#Region " Propriétés liées au tiers "

        Public ReadOnly Property Tiers() As Tiers Implements IFactureEntity.Tiers
            Get
                LoadRelatedTiers()
                Return _Tiers
            End Get
		End Property

		''' <summary>
		''' Returns the formatted mail address of the loaded third party, or an empty string when
		''' the third party or its address is missing.
		''' </summary>
		Public ReadOnly Property AdresseCourrierFormatted() As String
			Get
				If Tiers IsNot Nothing AndAlso Tiers.AdresseCourrier IsNot Nothing Then
					Return Tiers.AdresseCourrier.AdresseCompleteFormatted
				End If
				Return String.Empty
			End Get
		End Property

		Public ReadOnly Property AdresseFacturationFormatted() As String
			Get
				If Tiers IsNot Nothing AndAlso Tiers.AdresseFacturation IsNot Nothing Then
					Return Tiers.AdresseFacturation.AdresseCompleteFormatted
				End If
				Return String.Empty
			End Get
		End Property

        ''' <summary>
        ''' A department exists only for a cheptel identifier; for any other type the result is
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property Departement() As Departement
            Get
                If _NumeroTiers IsNot Nothing AndAlso _NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                    Return _NumeroTiers.ToDepartement
                Else
                    Return Nothing
                End If
            End Get
        End Property

#End Region 'Propriétés liées au tiers

#Region " Propriétés liées au lot de commandes "

        Public ReadOnly Property LotCommandes() As LotCde
            Get
                LoadRelatedLot()
                Return _Lot
            End Get
        End Property

        Public ReadOnly Property LibelleNumLotCommandes() As String
            Get
                Return If(Me.LotCommandes IsNot Nothing, Me.LotCommandes.LibelleNumeroLotComplet, String.Empty)
            End Get
        End Property

#End Region 'Propriétés liées au lot de commandes

#Region " Propriétés liées à la facture qui regroupe la commande "

        ''' <summary>
        ''' Every invoice-related property below first calls LoadRelatedFacture, so the cached
        ''' invoice fields are filled before they are read.
        ''' </summary>
        Public ReadOnly Property Facture() As Facture
            Get
                LoadRelatedFacture()
                Return _Facture
            End Get
        End Property

		''' <summary>
		''' Setting True stamps the current time and the current user name truncated to 10
		''' characters and clears the reason; setting False clears all three; both change only the
		''' local copies.
		''' </summary>
		Public Property FactureAnnule() As Boolean
			Get
                LoadRelatedFacture()
				Return _Annule
			End Get
			Set(ByVal value As Boolean)
                LoadRelatedFacture()
                If Object.Equals(_Annule, value) Then Exit Property
                OnPropertyChanging({"FactureAnnule", "FactureDateAnnulation", "FactureUserAnnulation", "FactureMotifAnnulation"})
                If value Then
                    _DtAnnulation = Date.Now
                    _UserAnnulation = CurrentUser.GetNomUtilisateurTruncated(10)
                    _MotifAnnulation = String.Empty
                Else
                    _DtAnnulation = Date.MinValue
                    _UserAnnulation = String.Empty
                    _MotifAnnulation = String.Empty
                End If
                _Annule = value
                OnPropertyChanged({"FactureAnnule", "FactureDateAnnulation", "FactureUserAnnulation", "FactureMotifAnnulation"})
            End Set
        End Property

        Public Property FactureDateAnnulation() As Date
            Get
                LoadRelatedFacture()
                Return _DtAnnulation
            End Get
            Set(ByVal value As Date)
                LoadRelatedFacture()
                If Object.Equals(_DtAnnulation, value) Then Exit Property
                OnPropertyChanging("FactureDateAnnulation")
                _DtAnnulation = value
                OnPropertyChanged("FactureDateAnnulation")
            End Set
        End Property

        Public Property FactureMotifAnnulation() As String
            Get
                LoadRelatedFacture()
                Return _MotifAnnulation
            End Get
            Set(ByVal value As String)
                LoadRelatedFacture()
                If Object.Equals(_MotifAnnulation, value) Then Exit Property
                OnPropertyChanging("FactureMotifAnnulation")
                _MotifAnnulation = value
                OnPropertyChanged("FactureMotifAnnulation")
            End Set
        End Property

        Public Property FactureUserAnnulation() As String
			Get
                LoadRelatedFacture()
				Return _UserAnnulation
			End Get
			Set(ByVal value As String)
                LoadRelatedFacture()
                If Object.Equals(_UserAnnulation, value) Then Exit Property
                OnPropertyChanging("FactureUserAnnulation")
                _UserAnnulation = value
                OnPropertyChanged("FactureUserAnnulation")
            End Set
        End Property

        Public ReadOnly Property CodeFacture() As Integer
            Get
                LoadRelatedFacture()
                Return _CdFacture
            End Get
        End Property

#Region " Editions recu "

        Public ReadOnly Property EditionRecu() As EditHistoFact
            Get
                LoadRelatedFacture()
                Return If(_Facture IsNot Nothing, _Facture.EditionRecu, Nothing)
            End Get
        End Property

        Public ReadOnly Property HasEditionRecu() As Boolean
            Get
                LoadRelatedFacture()
                Return _Facture IsNot Nothing AndAlso _Facture.HasEditionRecu
            End Get
        End Property

        Public ReadOnly Property DateEditionRecu() As Date
            Get
                LoadRelatedFacture()
                If _Facture IsNot Nothing Then
                    Return _Facture.DateEditionRecu
                Else
                    Return Date.MinValue
                End If
            End Get
        End Property

        <SortTypeAttribute(SortType.DateString)>
        Public ReadOnly Property LibelleDateEditionRecu() As String
            Get
                LoadRelatedFacture()
                If _Facture IsNot Nothing Then
                    Return _Facture.LibelleDateEditionRecu
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' A receipt can be printed only when the invoice is of type receipt and has no receipt
        ''' print yet.
        ''' </summary>
        Public ReadOnly Property CanEditRecu() As Boolean
            Get
                LoadRelatedFacture()
                Return _Facture IsNot Nothing AndAlso _Facture.EstRecu AndAlso
                       Not _Facture.HasEditionRecu
            End Get
        End Property

#End Region 'Editions recu

#Region " Editions Lettre d'anomalie "

        Public ReadOnly Property EditionLettreAnomalie() As EditHistoFact
            Get
                LoadRelatedFacture()
                Return If(_Facture IsNot Nothing, _Facture.EditionLettreAnomalie, Nothing)
            End Get
        End Property

        Public ReadOnly Property HasEditionLettreAnomalie() As Boolean
            Get
                LoadRelatedFacture()
                Return _Facture IsNot Nothing AndAlso _Facture.HasEditionLettreAnomalie
            End Get
        End Property

        Public ReadOnly Property DateEditionLettreAnomalie() As Date
            Get
                LoadRelatedFacture()
                If _Facture IsNot Nothing Then
                    Return _Facture.DateEditionLettreAnomalie
                Else
                    Return Date.MinValue
                End If
            End Get
        End Property

        <SortTypeAttribute(SortType.DateString)>
		Public ReadOnly Property LibelleDateEditionLettreAnomalie() As String
            Get
                LoadRelatedFacture()
                If _Facture IsNot Nothing Then
                    Return _Facture.LibelleDateEditionLettreAnomalie
                Else
                    Return String.Empty
                End If
			End Get
		End Property

#End Region 'Editions Lettre d'anomalie

#End Region 'Propriétés liées à la facture qui regroupe la commande

#Region " Propriétés liées à l'édition de la commande "

		''' <summary>
		''' ToutesEditions permet de connaître, par exemple, la date Première Edition, la date de dernière Edition
		''' </summary>
		''' <remarks>Pour afficher, dans la liste, doit être invoqué d'abord HasEditions()</remarks>
		Public ReadOnly Property Editions() As EditHistoViewFactCollection
			Get
				LoadRelatedEditions()
				Return _EditViews
			End Get
		End Property

		''' <summary>
		''' Reading Editions triggers the lazy load, so callers can check this before displaying the
		''' list.
		''' </summary>
		Public ReadOnly Property HasEditions() As Boolean
            Get
                Return If(Editions Is Nothing, False, Editions.Count > 0)
            End Get
        End Property

        ' Ajoutée le 08/04/2009 pour gérer la date de première édition du bon de commande fabricant
        Public ReadOnly Property EditionsBonFabricant() As EditHistoViewFactCollection
            Get
                LoadRelatedEditions()
                Return _EditionsBonFabricant
            End Get
        End Property

        Public ReadOnly Property HasEditionsBonFabricant() As Boolean
            Get
                LoadRelatedEditions()
                Return If(_EditionsBonFabricant Is Nothing, False, _EditionsBonFabricant.Count > 0)
            End Get
        End Property

        ' Utiliser l'objet EditionsBonFabricant pour prendre en compte les rééditions ultérieures
        Public ReadOnly Property DateEditionBonFabricant() As Date
            Get
                LoadRelatedEditions()
                Return _DtEditBonFabricant
            End Get
        End Property

        Public ReadOnly Property LibelleDateEditionBonFabricant() As String
            Get
                LoadRelatedEditions()
                ' Date.MinValue means no manufacturer order form print and shows as an empty
                ' string.
                If _DtEditBonFabricant = Date.MinValue Then
                    Return String.Empty
                Else
                    Return _DtEditBonFabricant.ToShortDateString
                End If
            End Get
        End Property

        ''' <summary>
        ''' Allows a first print only for an order with a manufacturer code and no earlier print;
        ''' CanReeditBonCommandeFabricant is its complement, requiring an earlier print.
        ''' </summary>
        Public ReadOnly Property CanEditBonCommandeFabricant() As Boolean
            Get
                Return Not String.IsNullOrEmpty(_CdFabricant) And Not Me.HasEditionsBonFabricant
            End Get
        End Property

        Public ReadOnly Property CanReeditBonCommandeFabricant() As Boolean
            Get
                Return Not String.IsNullOrEmpty(_CdFabricant) And Me.HasEditionsBonFabricant
            End Get
        End Property

#End Region 'Propriétés liées à l'édition de la commande

#Region " Propriétés liées aux statistiques de la commande "

		''' <summary>
		''' Totals come from the statistics pass, which runs on first access and again after each
		''' RecalculTotaux.
		''' </summary>
		Public ReadOnly Property TotalHT() As Decimal
			Get
                LoadRelatedStatistiques()
				Return _Total.HT
			End Get
		End Property

        Public ReadOnly Property TotalTva() As Decimal
            Get
                LoadRelatedStatistiques()
                Return _Total.Tva
            End Get
        End Property

        Public ReadOnly Property TotalTtc() As Decimal
            Get
                LoadRelatedStatistiques()
                Return _Total.Ttc
            End Get
        End Property

		Public ReadOnly Property NombreArticles() As Integer
			Get
				LoadRelatedStatistiques()
				Return _NbArticles
			End Get
		End Property

        Public ReadOnly Property NombreCarnets() As Decimal
            Get
                LoadRelatedStatistiques()
                Return _NbCarnets
            End Get
        End Property

        Public ReadOnly Property NombreFeuillets() As Decimal
            Get
                LoadRelatedStatistiques()
                Return _NbFeuillets
            End Get
        End Property

        Public ReadOnly Property LibelleNombreFeuillets() As String
            Get
                LoadRelatedStatistiques()
                If _NbFeuillets > 0 Then Return _NbFeuillets.ToNumberString(0)
                Return String.Empty
            End Get
        End Property

		Public ReadOnly Property NombreCarnets2012() As Decimal
			Get
				LoadRelatedStatistiques()
				Return _NbCarnets2012
			End Get
		End Property

        ''' <summary>
        ''' Formats old and new carnet counts together; for example 3 and 0 gives "3 anc.", 0 and 5
        ''' gives "5", and 3 and 5 gives "3 anc." and "5" on two lines.
        ''' </summary>
        Public ReadOnly Property LibelleNombreCarnets() As String
            Get
                Dim cmdeCarnets As Decimal = Me.NombreCarnets
                Dim cmdeCarnets2012 As Decimal = Me.NombreCarnets2012
                If cmdeCarnets = 0 And cmdeCarnets2012 = 0 Then
                    Return String.Empty
                ElseIf cmdeCarnets > 0 And cmdeCarnets2012 = 0 Then
                    Return cmdeCarnets.ToNumberString(0) & " anc."
                ElseIf cmdeCarnets = 0 And cmdeCarnets2012 > 0 Then
                    Return cmdeCarnets2012.ToNumberString(0)
                Else
                    Return ("{0:N0} anc." & Environment.NewLine & "{1:N0}").ToFormatInvariant(cmdeCarnets, cmdeCarnets2012)
                End If
            End Get
        End Property

		Public ReadOnly Property AvecBouclesR97OC() As Boolean
            Get
                LoadRelatedStatistiques()
                Return _HasBouclesR97OC
            End Get
        End Property

        Public ReadOnly Property LibelleAvecBouclesR97OC() As String
            Get
                ' Marker letter shown when any BC_1997 article has a positive count.
                If Not Me.AvecBouclesR97OC Then Return String.Empty
                Return "R"
            End Get
        End Property

		''' <summary>
		''' Re-evaluated on each read rather than served from the cached field, so a change to the
		''' batch, editions or invoice is reflected at once.
		''' </summary>
		Public ReadOnly Property CommandeValidee() As Boolean
			Get
                EvaluateCommandeValidee()
				Return _CommandeValidee
			End Get
		End Property

#End Region 'Propriétés liées aux statistiques de la commande

#End Region ' Properties

#Region " ModèleCmde "

        ''' <summary>
        ''' Looks for the order form template by the organisme-qualified uid first; when there is no
        ''' uid or no match, falls back to a lookup by prestation, year and value date.
        ''' </summary>
        Public ReadOnly Property ModeleBonCommande() As ModeleCommande.BonCommande
            Get
                Dim iBon As ModeleCommande.BonCommande = Nothing

                If Not String.IsNullOrEmpty(Me.BonCommandeUid) Then
                    iBon = ModeleCommande.CatalogueBonCommande.NewInstance.GetBon(Me.BonCommandeOrganismeUid)
                End If

                If iBon Is Nothing Then
                    iBon = ModeleCommande.CatalogueBonCommande.NewInstance.GetBon(Me.Prestation, Me.Annee, Me.DateValeur)
                End If

                Return iBon
            End Get
        End Property

#End Region 'ModèleCmde

#Region " Methods "

		''' <summary>
		''' Loads everything in dependency order; the invoice's own editions are loaded once the
		''' invoice exists, and validation status is evaluated last because it reads the batch, the
		''' editions and the invoice.
		''' </summary>
		Public Sub LoadAllRelated()
            LoadRelatedArticles()
            LoadRelatedEditions()
            LoadRelatedLot()
            LoadRelatedFacture()
            If Me.Facture IsNot Nothing Then Me.Facture.LoadRelatedEditions()
            LoadRelatedTiers()
			LoadRelatedStatistiques()
            EvaluateCommandeValidee()
		End Sub

#Region " Gestion du chargement des sous-éléments "

        ''' <summary>
        ''' The old collection's ListChanged handler is removed before replacement so a discarded
        ''' collection no longer triggers recalculations; a Nothing result from Load is replaced by
        ''' an empty collection, so Articles is never Nothing after loading.
        ''' </summary>
        Private Sub LoadRelatedArticles()
            If Not _Loaded_Articles Then
                OnPropertyChanging("Articles")

                If _CdeArticles IsNot Nothing Then RemoveHandler DirectCast(_CdeArticles, ComponentModel.IBindingList).ListChanged, AddressOf HandleSubCollectionsListChanged
                _CdeArticles = CdeArticleCollection.Load(Me)
                If _CdeArticles Is Nothing Then _CdeArticles = CdeArticleCollection.NewInstance
                AddHandler DirectCast(_CdeArticles, ComponentModel.IBindingList).ListChanged, AddressOf HandleSubCollectionsListChanged

                _Loaded_Articles = True
                ' The KeepDatastate notification is used for loads, while user-facing setters use
                ' OnPropertyChanged.
                OnPropertyChangedWithKeepDatastate("Articles")
            End If
        End Sub

        ''' <summary>
        ''' Resolves the third party from _NumeroTiers and then realigns _NumeroTiers with what was
        ''' found; an invalid identifier exits without setting the loaded flag, so the next access
        ''' tries again.
        ''' </summary>
        Private Sub LoadRelatedTiers()
            If Not _Loaded_Tiers Then
				OnPropertyChanging({"Tiers", "AdresseCourrierFormatted", "AdresseFacturationFormatted", "CiviliteTiers", "NomTiers", "NomCompletTiers", "CommuneTiers", "IdentifiantTiers", "Departement"})
                ' Chargement du tiers
				If _NumeroTiers Is Nothing Then
					_Tiers = Nothing
				Else
					If Not _NumeroTiers.IsValid Then
						_Tiers = Nothing
						Exit Sub
                    Else
                        ' A cheptel is first looked up as it was on the value date; a missing
                        ' result or one with another holder number triggers a lookup by the full
                        ' identifier, and if that also fails the user is warned and the last known
                        ' third party for number and type is loaded.
                        If _NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                            Dim tmp As Tiers = Tiers.LoadTiers(_NumeroTiers, _DtValeur)
                            If tmp Is Nothing OrElse tmp.NumeroTiers.NumeroDetenteur <> _NumeroTiers.NumeroDetenteur Then
                                ' Le tiers n'est pas le bon (détenteur différent) => il n'existe plus à la date de la commande
                                ' Il faut aller chercher la dernière version de la fiche tiers pour ce cheptel
                                _Tiers = Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers, _NumeroTiers.NumeroDetenteur))
                            Else
                                _Tiers = tmp
                            End If

                            If _Tiers Is Nothing Then
                                Call UserMessage.MessageWarning("Cheptel non actif à la date de commande !", "Le cheptel {0} n'est plus actif à la date de la commande n°{1}, à savoir le {2}. C'est le dernier tiers connu qui va être chargé !", _NumeroTiers.ToString, Me.IdCommande, _DtValeur.ToShortDateString)
                                _Tiers = Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers))
                            End If
                        Else
                            _Tiers = Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers))
                        End If
					End If
				End If

				' After loading, the stored identifier follows the loaded Tiers, or is cleared
				' when no Tiers was found, so NumeroTiers and Tiers do not disagree.
				If _Tiers Is Nothing Then
					If _NumeroTiers IsNot Nothing Then
						OnPropertyChanging("NumeroTiers")
						_NumeroTiers = Nothing
						OnPropertyChanged("NumeroTiers")
					End If
				Else
					If Not Object.Equals(_NumeroTiers, _Tiers.NumeroTiers) Then
						OnPropertyChanging("NumeroTiers")
						_NumeroTiers = _Tiers.NumeroTiers
						OnPropertyChanged("NumeroTiers")
					End If
				End If

                _Loaded_Tiers = True
				OnPropertyChangedWithKeepDatastate({"Tiers", "AdresseCourrierFormatted", "AdresseFacturationFormatted", "CiviliteTiers", "NomTiers", "NomCompletTiers", "CommuneTiers", "IdentifiantTiers", "Departement"})
			End If
		End Sub

        ''' <summary>
        ''' Loads the batch for the current code, including code 0, and caches the result until
        ''' CodeLotCommandes changes.
        ''' </summary>
        Private Sub LoadRelatedLot()
            If Not _Loaded_Lot Then
                OnPropertyChanging({"LotCommandes", "LibelleNumLotCommandes"})
                _Lot = LotCde.Load(_CdLotCommandes)
                _Loaded_Lot = True
                OnPropertyChangedWithKeepDatastate({"LotCommandes", "LibelleNumLotCommandes"})
            End If
        End Sub

		Private Sub LoadRelatedFacture()
			If Not _Loaded_Facture Then
				OnPropertyChanging({"Facture", "CodeFacture", "FactureAnnule", "FactureDateAnnulation", "FactureMotifAnnulation", "FactureUserAnnulation", "EditionRecu", "HasEditionRecu", "DateEditionRecu", "LibelleDateEditionRecu", "CanEditRecu", "EditionLettreAnomalie", "HasEditionLettreAnomalie", "DateEditionLettreAnomalie", "LibelleDateEditionLettreAnomalie"})

                ' An unsaved order, with IdCommande at 0, has no invoice and skips the database
                ' lookup.
                _Facture = If(IdCommande = 0, Nothing, Facture.Load(Me))

				' Without an invoice the cancellation fields are reset to their empty values; with
				' one they are copied from it, so the FactureAnnule family reflect the stored
				' invoice until edited.
				If _Facture Is Nothing Then
					_CdFacture = 0
					_Annule = False
					_DtAnnulation = Date.MinValue
					_MotifAnnulation = String.Empty
					_UserAnnulation = String.Empty
				Else
					_CdFacture = _Facture.IdFacture
					_Annule = _Facture.Annule
					_DtAnnulation = _Facture.DateAnnulation
					_MotifAnnulation = _Facture.MotifAnnulation
					_UserAnnulation = _Facture.UserAnnulation
				End If

				_Loaded_Facture = True
				OnPropertyChangedWithKeepDatastate({"Facture", "CodeFacture", "FactureAnnule", "FactureDateAnnulation", "FactureMotifAnnulation", "FactureUserAnnulation", "EditionRecu", "HasEditionRecu", "DateEditionRecu", "LibelleDateEditionRecu", "CanEditRecu", "EditionLettreAnomalie", "HasEditionLettreAnomalie", "DateEditionLettreAnomalie", "LibelleDateEditionLettreAnomalie"})
			End If
		End Sub

        ''' <summary>
        ''' Forces the print history to be re-read, for callers that have just printed something for
        ''' this order.
        ''' </summary>
        Public Sub ReloadRelatedEditions()
            _Loaded_Editions = False
            LoadRelatedEditions()
        End Sub

        Private Sub LoadRelatedEditions()
            If Not _Loaded_Editions Then
                OnPropertyChanging({"Editions", "HasEditions", "EditionsBonFabricant", "HasEditionsBonFabricant", "DateEditionBonFabricant", "LibelleDateEditionBonFabricant", "CanEditBonCommandeFabricant"})

                ' Récupération de l'historique des éditions
                Dim linkedObjectFact As New EditLinkedObjectFact(Me.IdCommande, LinkedObject.Commande)
                _EditViews = EditHistoViewFactCollection.Load(linkedObjectFact)

                ' Gestion spéciale du bon de commande fabricant
                If _EditViews Is Nothing Then
                    _EditionsBonFabricant = Nothing
                    _DtEditBonFabricant = Date.MinValue
                Else
                    ' Keeps only manufacturer order form prints, highest Rang first, so entry 0
                    ' below gives the date shown as DateEditionBonFabricant.
                    Dim editBCFabricants As IEnumerable(Of EditHistoViewFact) = From ed As EditHistoViewFact In _EditViews Where ed.Modele.TypeDocument = TypeDocEdit.BonCommandeFabricant Order By ed.Rang Descending
                    If editBCFabricants.Any Then
                        _EditionsBonFabricant = EditHistoViewFactCollection.NewInstance(editBCFabricants)
                        _DtEditBonFabricant = _EditionsBonFabricant(0).DateHeureEdition
                    Else
                        ' With no such prints, an empty collection is kept rather than Nothing, so
                        ' HasEditionsBonFabricant reads False.
                        _EditionsBonFabricant = EditHistoViewFactCollection.NewInstance
                        _DtEditBonFabricant = Date.MinValue
                    End If
                End If

                _Loaded_Editions = True
                Me.OnPropertyChangedWithKeepDatastate({"Editions", "HasEditions", "EditionsBonFabricant", "HasEditionsBonFabricant", "DateEditionBonFabricant", "LibelleDateEditionBonFabricant", "CanEditBonCommandeFabricant"})
            End If
        End Sub

        ''' <summary>
        ''' Runs only when the statistics are not loaded and no pass is in progress; reading
        ''' Articles or updating articles can raise list events that call RecalculTotaux again, and
        ''' the guard stops that nested run.
        ''' </summary>
        Private Sub LoadRelatedStatistiques()
            If Not _Loaded_Statistiques AndAlso Not _CalculStatistiques_EnCours Then
                _CalculStatistiques_EnCours = True

                OnPropertyChanging({"TotalHT", "TotalTva", "TotalTtc", "NombreArticles", "NombreCarnets", "LibelleNombreCarnets", "NombreCarnets2012", "NombreFeuillets", "LibelleNombreFeuillets", "AvecBouclesR97OC", "LibelleAvecBouclesR97OC"})

                _Total = New Montant
                _NbArticles = 0
                _NbCarnets = 0D
                _NbFeuillets = 0D
                _NbCarnets2012 = 0D
                _HasBouclesR97OC = False

                ' Only articles that carry a tariff count toward totals and counters; one without
                ' a tariff is skipped entirely.
                If Articles IsNot Nothing Then
                    For Each Article As CdeArticle In Articles
                        If Article.TarifArticle IsNot Nothing Then
                            ' SetParentElements pushes the creation date and invoice type into the
                            ' article; it is bracketed by LockDateStateValue and
                            ' UnlockDataStateValue, which restore the state captured before the
                            ' call.
                            Dim savedState As Guid = Me.LockDateStateValue
                            Article.SetParentElements(_DtCreation, _TypeFacture)
                            Me.UnlockDataStateValue(savedState)

                            _Total.Add(Article.Net)
                            _NbArticles += 1

                            If Article.TarifArticle.CodeReference = "OC_CARNET" Then
                                _NbCarnets += Article.NombreElement
                            End If

                            If Article.TarifArticle.CodeReference = "FEUILLETS" Then
                                _NbFeuillets += Article.NombreElement
                            End If

                            ' Carnets are split by tariff reference: OC_CARNET counts as old
                            ' carnets, while OC_CARN_A4, CARNET_10 and CARNET_10A all add to the
                            ' other carnet count.
                            If Article.TarifArticle.CodeReference = "OC_CARN_A4" Or Article.TarifArticle.CodeReference = "CARNET_10" Or Article.TarifArticle.CodeReference = "CARNET_10A" Then
                                _NbCarnets2012 += Article.NombreElement
                            End If

                            If Article.TarifArticle.CodeReference = "BC_1997" AndAlso Article.NombreElement > 0 Then
                                _HasBouclesR97OC = True
                            End If
                        End If
                    Next
                End If

                ' The guard is cleared before the loaded flag is set and before the notifications,
                ' so listeners reacting to them can start a new pass.
                _CalculStatistiques_EnCours = False
                _Loaded_Statistiques = True

                OnPropertyChangedWithKeepDatastate({"TotalHT", "TotalTva", "TotalTtc", "NombreArticles", "NombreCarnets", "LibelleNombreCarnets", "NombreCarnets2012", "NombreFeuillets", "LibelleNombreFeuillets", "AvecBouclesR97OC", "LibelleAvecBouclesR97OC"})
            End If
        End Sub

        ''' <summary>
        ''' An added, unsaved order is never validated; otherwise the first rule that holds wins: a
        ''' batch code, any print of the order, or an invoice that is in a billing request
        ''' (non-"R"), in a payment batch ("R"), or printed.
        ''' </summary>
        Private Sub EvaluateCommandeValidee()
            If Not _EvaluationCommandeValidee_EnCours Then
                Dim newStateCommandeValidee As Boolean

                If DataState <> DataState.Added Then
                    _EvaluationCommandeValidee_EnCours = True

                    ' Validation par lotage
                    If CodeLotCommandes <> 0 Then
                        newStateCommandeValidee = True
                    ElseIf HasEditions Then
                        newStateCommandeValidee = True
                    ElseIf Facture IsNot Nothing Then
                        If TypeFacture <> "R" And Facture.CodeDemandeFacturation <> 0 Then
                            newStateCommandeValidee = True
                        ElseIf TypeFacture = "R" And Facture.CodeLotPaiements <> 0 Then
                            newStateCommandeValidee = True
                        ElseIf Facture.HasEditions Then
                            newStateCommandeValidee = True
                        End If
                    End If
                End If

                ' Notifies only on an actual change of status.
                If Not Object.Equals(_CommandeValidee, newStateCommandeValidee) Then
                    OnPropertyChanging("CommandeValidee")
                    _CommandeValidee = newStateCommandeValidee
                    OnPropertyChangedWithKeepDatastate("CommandeValidee")
                End If

                _EvaluationCommandeValidee_EnCours = False
            End If
        End Sub

#End Region 'Gestion du chargement des sous-éléments

		''' <summary>
		''' Régénère une facture suite au calcul des articles<br/>
		''' Mise à jour du nombre d'éléments, donc du prix HT et postérieurement du montant TVA
		''' </summary>
        Public Function RegenererFacture() As Boolean
            ' Returns False for an order not yet saved; callers that save after an insert depend
            ' on this check.
            If IdCommande = 0 Or Me.DataState = DataState.Added Then Return False

            ' Modif du 19/01/2011 pour ajuster la nouvelle règle :
            ' 1. on régénère la facture associée à la commande normalement
            ' 2. on n'a plus besoin de vérifier que le lot de paiement est nul

            LoadRelatedFacture()
            ' Regeneration stops when any existing payment has no payment incident and a type
            ' other than "Z"; an order with no invoice gets a new Facture to fill.
            If _Facture IsNot Nothing Then
                For Each infoPaiement As Paiement In _Facture.Paiements
                    If infoPaiement.HasIncidentPaiement Or infoPaiement.CodeTypePaiement = "Z" Then
                        ' Ok
                    Else
                        Return False
                    End If
                Next
            Else
                _Facture = New Facture
            End If

            ' 2.
            ' Facture.LoadFactureFromCommande(Me) :
            ' => Va tester en interne si la facture est supprimable => si ok, on régénère, sinon on ne fait rien

            If Not _Facture.LoadFactureFromCommande(Me) Then Return False

            ' La commande est susceptible de changer si la régénération de la facture génère des changements
			If Not _Facture.SaveToDatabase Then Return False
            ' After saving, the invoice is reloaded from the database so the cached invoice and
            ' cancellation fields match what was stored; the result is True only if that reload
            ' finds an invoice.
            _Loaded_Facture = False
            LoadRelatedFacture()
            Return _Facture IsNot Nothing
        End Function

		''' <summary>
		''' Marks the statistics stale, pushes discounts into the articles and recomputes; skipped
		''' while a statistics pass is running so nested calls do not restart it.
		''' </summary>
		Public Sub RecalculTotaux() Implements IFactureEntity.RecalculTotaux
			If Not _CalculStatistiques_EnCours Then
				_Loaded_Statistiques = False
				MajArticleWithRemise()
				LoadRelatedStatistiques()
			End If
		End Sub

#Region "Prélèvement automatique"

        ''' <summary>
        ''' Vérifie si le tiers a souscrit un prélèvement automatique. Si oui, le tiers est noté P.
        ''' </summary>
        ''' <returns>True si un prélèvement automatique a été trouvé et le tiers passé en prélèvement</returns>
        Public Function DeterminerPrelevementAuto() As Boolean Implements IFactureEntity.DeterminerPrelevementAuto
            ' Appel de la fonction partagée Facture.MettrePrelevementAuto()
            ' Passage ByRef pour que la commande et la facture soient synchronisées
            Dim iFactInfos As IFactureEntity = Me
            ' The shared Facture method works on the interface, so it reads and sets the invoice
            ' type through this order's IFactureEntity members.
            Return Facture.MettrePrelevementAuto(iFactInfos)
        End Function

#End Region 'Prélèvement automatique

		''' <summary>
		''' Sets each article's discount: a discountable tariff on a "P" order gets the prestation's
		''' automatic-debit rate plus the order rate, anything else gets the order rate alone; for
		''' example 0.02 and 0.05 give 0.07 or 0.05, and nothing changes when no prestation is set.
		''' </summary>
		Private Sub MajArticleWithRemise()
            'Si on a une prestation
            If Me.Prestation IsNot Nothing Then
                'Pour chaque article
                For Each Article As CdeArticle In Articles
                    'Si c'est un article remisable et on fait du prélèvement automatique, on ajoute la prime
                    Article.TauxRemise = If(Article.TarifArticleRemisable And _TypeFacture = "P",
                                            Me.Prestation.TauxRemisePrelAuto + TauxRemise,
                                            TauxRemise)
                Next
            End If
		End Sub

        ''' <summary>
        ''' Derives which article kinds the order may carry from the prestation category; for OVCAP
        ''' and IPGOC exactly one of feuillets and R97OC loops is allowed depending on the order
        ''' year, for PORCS and IPGPO only carnets, and nothing for any other category or with no
        ''' prestation.
        ''' </summary>
        Private Sub MajCaracteristiquesPrestation()
            OnPropertyChanging({"CanHaveCarnets", "CanHaveFeuillets", "CanHaveBouclesR97OC"})
            If Me.Prestation Is Nothing Then
                _CanHaveCarnets = False
                _CanHaveFeuillets = False
                _CanHaveBouclesR97OC = False
            Else
                Select Case Me.Prestation.CodeCategorie
                    Case "OVCAP", "IPGOC" ' Option Vente Carnets Anciens
                        _CanHaveCarnets = True
                        _CanHaveFeuillets = Me.Annee >= 2020
                        _CanHaveBouclesR97OC = Me.Annee < 2020

                    Case "PORCS", "IPGPO" ' Prestation optionnelle
                        _CanHaveCarnets = True
                        _CanHaveFeuillets = False
                        _CanHaveBouclesR97OC = False

                    Case Else
                        _CanHaveCarnets = False
                        _CanHaveFeuillets = False
                        _CanHaveBouclesR97OC = False
                End Select
            End If
            OnPropertyChangedWithKeepDatastate({"CanHaveCarnets", "CanHaveFeuillets", "CanHaveBouclesR97OC"})
        End Sub

		''' <summary>
		''' Confirms the invoice type at validation: "R", "O" and "G", and any type on a validated
		''' order, are kept as they are; otherwise the count of automatic-debit subscriptions for
		''' the tiers, prestation category and value date decides.
		''' </summary>
		Private Function ConfirmFacturationType(ByVal newType As String) As String
			If newType = "R" Then
				' Ok
				Return newType
			ElseIf newType = "O" Then
				Return newType
			ElseIf newType = "G" Then
				Return newType
			ElseIf Me.CommandeValidee Then
				Return newType
			Else
                Dim QtePass As Integer = AdhesionPrelAuto.GetCount(Me.NumeroTiers, Me.Prestation.Categorie, _DtValeur, True)

                ' "F" with a subscription asks the user and gives "P" on Yes, otherwise "F"; any
                ' other type becomes "F" with a warning when there is no subscription, and "P"
                ' when there is one.
                If newType = "F" Then
                    If QtePass > 0 Then
                        ' Si c'est un prélèvement automatique qui a été modifié par erreur en facture
                        ' alors l'utilisateur a un message de confirmation
                        Dim r As UserMessageResponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Prélèvement automatique possible.",
                                                                                  "Cette commande/prestation est notée en facturation alors qu'un prélèvement automatique est possible." & Environment.NewLine & "Voulez-vous passer cette commande/prestation en prélèvement automatique ?")
                        Return If(r = UserMessageResponse.Yes, "P", "F")
                    Else
                        Return "F"
                    End If
                ElseIf QtePass = 0 Then
                    UserMessage.MessageWarning("Prélèvement automatique impossible.",
                                                "Cette commande/prestation est notée en prélèvement alors qu'aucun prélèvement automatique n'est enregistré pour cette catégorie." & Environment.NewLine & "Cette commande/prestation sera mise d'office à facturer.")
                    Return "F"
                Else
                    Return "P"
                End If
            End If
		End Function

#Region " Handlers "

		''' <summary>
		''' A change in the article list recomputes totals and notifies Articles; during a MajSync
		''' propagation the KeepDatastate variant is used so changes coming up from the invoice side
		''' do not disturb it.
		''' </summary>
		Private Sub HandleSubCollectionsListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
			Dim IsMajSyncProcess As Boolean = GetElementIsProcessingMajSync(e)

            If sender Is _CdeArticles Then
                RecalculTotaux()
                ' Ne pas gêner lors des propagations "bottom-top" des éléments dans la facture
                If IsMajSyncProcess Then
                    OnPropertyChangedWithKeepDatastate("Articles")
                Else
                    OnPropertyChanged("Articles")
                End If
                Exit Sub
            End If
        End Sub

#End Region 'Handlers

#End Region 'Methods

#Region " Public Shared Methods "

        ''' <summary>
        ''' Order number 0 is shown as "N/A"; any other number is formatted to five positions by
        ''' ToNumberFixedString.
        ''' </summary>
        Public Shared Function BuildNumeroCommande(ByVal numCommande As Short) As String
            If numCommande = 0 Then
                Return "N/A"
            Else
                Return numCommande.ToNumberFixedString(5)
            End If
        End Function

        ''' <summary>
        ''' Returns "N/A" when the organisme is missing or has no accounting setup, when the year is
        ''' missing, or when the number is 0; otherwise, for example, number 42 gives "C00042-"
        ''' followed by the accounting code and the two-digit year.
        ''' </summary>
        Public Shared Function BuildNumeroCommandeComplet(ByVal org As Organisme, ByVal an As Annee, ByVal numCommande As Short) As String
            If org Is Nothing OrElse Not org.HasComptabilite Then
                Return "N/A"
            ElseIf an Is Nothing Then
                Return "N/A"
            ElseIf numCommande = 0 Then
                Return "N/A"
            Else
                Return "C{0:D5}-{1}{2}".ToFormatInvariant(numCommande, org.CodeComptabilite, an.Notation2Chiffres)
            End If
        End Function

#End Region 'Public Shared Methods

#Region " Private Shared Methods "

		''' <summary>
		''' Reads one order row by key; ReloadDataRow and the first Load overload both use it.
		''' </summary>
		Private Shared Function ReadData(ByVal idCommande As Integer) As DataRow
			Return Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow( _
				System.Data.CommandType.StoredProcedure, _
			    "dbo.sp_get_FAC_CDE_COMMANDE_Id", _
			    New SqlParameter("@IdCommande", idCommande))
		End Function

#End Region 'Private Shared Methods

#Region " Load "

		''' <summary>
		''' Keys of 0 or less return Nothing without querying; a key with no row also returns
		''' Nothing.
		''' </summary>
		Public Shared Function Load(ByVal idCommande As Integer) As Commande
			If idCommande <= 0 Then Return Nothing

			Dim cmdeRow As DataRow = ReadData(idCommande)
			Return If(cmdeRow Is Nothing, Nothing, New Commande(cmdeRow, rowPosition:=1))
		End Function

		''' <summary>
		''' Finds an order by number, year code and the organisme's accounting code; the organisme
		''' is required because its CodeComptabilite is part of the lookup.
		''' </summary>
		Public Shared Function Load(ByVal iNumCommande As Short, ByVal cdAnnee As String, ByVal orga As Organisme) As Commande
			If orga Is Nothing Then Throw New ArgumentNullException("orga")

			Dim cmdeRow As DataRow = Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow( _
				System.Data.CommandType.StoredProcedure, _
				"dbo.sp_get_FAC_CDE_COMMANDE_Num", _
				New SqlParameter("@NumCommande", iNumCommande), _
				New SqlParameter("@CdAnnee", cdAnnee), _
				New SqlParameter("@CodeComptabilite", orga.CodeComptabilite))

			If cmdeRow Is Nothing Then
				Return Nothing
			Else
                Return New Commande(cmdeRow, 1)
			End If
		End Function

#End Region 'Load

	End Class

End Namespace
