Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer

Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Tools

Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Imports Microsoft.Data.SqlClient

Namespace Objets
	''' -----------------------------------------------------------------------------
	''' Project	 : Lordaren.Facturation.Core
	''' Class	 : BordereauCollection
	''' 
	''' -----------------------------------------------------------------------------
	<Serializable()> _
	Public NotInheritable Class BordereauCollection
		Inherits BaseUpdatableDataEntityCollection(Of Bordereau)

#Region " AdditionalDataCollection "

		''' <summary>
		''' When True, CheckElementLoading makes each slip recompute its totals. It is set only for
		''' the length of a Fill call.
		''' </summary>
		Private _ForceLoadTotaux As Boolean
		''' <summary>
		''' This is the cache flag for SommeTotale and NombreTotalPaiements. While it is False, the
		''' getters recompute them.
		''' </summary>
		Private _Loaded_Totaux As Boolean
		''' <summary>
		''' This is the re-entrancy guard for LoadRelatedTotaux and RefreshTotaux.
		''' </summary>
		Private _CalculTotaux_EnCours As Boolean
		' Les totaux
		Private _SommeTotale As Decimal
		Private _TotalPaiements As Integer

#End Region

#Region " Constructors "

		''' <summary>
		''' The constructor is private, so instances are created through NewInstance or the Load
		''' methods.
		''' </summary>
		Private Sub New()
		End Sub

#End Region

#Region " Serialization "

		''' <summary>
		''' This is the deserialization constructor. The base restores the items, and this class
		''' adds no fields of its own to the SerializationInfo.
		''' </summary>
		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
						ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
							ByVal context As System.Runtime.Serialization.StreamingContext)
			'no specific serizalization data to store
			MyBase.GetObjectData(info, context)
		End Sub

		'********************************************************************************************
		' Propriétés rajoutées par cette classe
		'********************************************************************************************
		Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
			' The writer is checked before the base is called, so a missing writer fails before
			' anything is written.
			If writer Is Nothing Then
				Throw New ArgumentNullException("writer")
			End If

			'Call the mother class.
			MyBase.InternalSerializeOwnedData(writer, context)

			' TOTAUX
			writer.Write(_ForceLoadTotaux)
			' The write order must match the read order in InternalDeserializeOwnedData exactly,
			' and each WriteOptimized call must pair with the matching ReadOptimized call.
			writer.Write(_Loaded_Totaux)
			writer.Write(_CalculTotaux_EnCours)
			writer.WriteOptimized(_SommeTotale)
			writer.WriteOptimized(_TotalPaiements)
		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
			If reader Is Nothing Then
				Throw New ArgumentNullException("reader")
			End If

			'Call the mother class.
			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				' TOTAUX
				_ForceLoadTotaux = .ReadBoolean
				' Read in the same order as written: the three flags, then the sum, then the
				' count.
				_Loaded_Totaux = .ReadBoolean
				_CalculTotaux_EnCours = .ReadBoolean
				_SommeTotale = .ReadOptimizedDecimal
				_TotalPaiements = .ReadOptimizedInt32
			End With
		End Sub

#End Region

#Region " Properties "

		Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
			Get
				' A new worker is returned on each read.
				Return InterServicesDataWorker.NewInstance
			End Get
		End Property

#End Region

#Region " Methods partagees "

		''' <summary>
		''' Cette collection surcharge la methode Fill pour calculer les totaux des bordereaux après la lecture des datas.
		''' </summary>
		Public Overrides Sub Fill(bClearCollectionBefore As Boolean, bAutoValidateOnElementLoading As Boolean, _
								dTable As DataTable)
			' This overload never asks slips to recompute and does not call RefreshTotaux itself.
			_ForceLoadTotaux = False
			MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)
		End Sub

		''' <summary>
		''' Cette collection surcharge la methode Fill pour calculer les totaux des bordereaux après la lecture des datas.
		''' </summary>
		''' <param name="bClearCollectionBefore">==True pour vider la collection avant de charger les data, 
		''' ==False sinon.</param>
		''' <param name="bAutoValidateOnElementLoading">==True pour relire en mode Insert les objets dans la collection, 
		''' ==False sinon.</param>
		''' <param name="dTable">Table à lire pour charger les objets dans la collection.</param>
		''' <param name="bForceLoadTotaux">Pour forcer le calcul des Totaux de tous les Bordereaux.</param>
		Public Overloads Sub Fill(bClearCollectionBefore As Boolean, bAutoValidateOnElementLoading As Boolean, _
								dTable As DataTable, bForceLoadTotaux As Boolean)
			' The flag must be set before the base Fill, because CheckElementLoading reads it for
			' every loaded slip.
			_ForceLoadTotaux = bForceLoadTotaux
			MyBase.Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable)
			' The collection totals are summed once, after all slips are loaded.
			RefreshTotaux()
			' The flag is reset so that slips added later are not asked to recompute their totals.
			_ForceLoadTotaux = False
		End Sub

		''' <param name="bClearCollectionBefore">==True pour vider la collection avant de charger les data, 
		''' ==False sinon.</param>
		''' <param name="bAutoValidateOnElementLoading">==True pour relire en mode Update les objets dans la collection qui n'ont pas passé 
		''' avec succès la routine CheckElementLoading, ==False sinon.
		''' </param>
		''' <param name="elements">Collection contenant des objets du même type que ceux de cette collection.</param>
		Public Overloads Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, _
								ByVal elements As IEnumerable(Of Bordereau), ByVal bForceLoadTotaux As Boolean)
			_ForceLoadTotaux = bForceLoadTotaux
			Fill(bClearCollectionBefore, bAutoValidateOnElementLoading, elements)
			RefreshTotaux()
			_ForceLoadTotaux = False
		End Sub

		Protected Overrides Function CheckElementLoading(element As Bordereau) As Boolean
			If element Is Nothing Then
				Throw New ArgumentNullException("element")
			End If

			' This flag is True only inside the Fill overloads that take bForceLoadTotaux. Each
			' slip recomputes its own totals here, before the base check, so MontantTotal and
			' NombrePaiements are current when the collection sums them.
			If _ForceLoadTotaux Then
				element.CalculerTotaux()
			End If

			Return MyBase.CheckElementLoading(element)
		End Function

		Protected Overrides Sub OnListChanged(e As System.ComponentModel.ListChangedEventArgs)
			' The totals are recomputed before the base raises the event, so handlers that read
			' SommeTotale or NombreTotalPaiements get the new values.
			RefreshTotaux()
			MyBase.OnListChanged(e)
		End Sub

		''' <summary>
		''' Le nombre de paiement total de la collection
		''' </summary>
		Public ReadOnly Property NombreTotalPaiements() As Integer
			Get
				' The totals are computed lazily on first read after a reset.
				If Not _Loaded_Totaux Then LoadRelatedTotaux()
				Return _TotalPaiements
			End Get
		End Property

		''' <summary>
		''' La somme des montants des bordereaux de cette collection
		''' </summary>
		Public ReadOnly Property SommeTotale() As Decimal
			Get
				If Not _Loaded_Totaux Then LoadRelatedTotaux()
				Return _SommeTotale
			End Get
		End Property

		''' <summary>
		''' Retourne le bilan de la collection de bordereau sous la forme d'une collection de Cvo.
		''' </summary>
		''' <remarks>Pas de gestion de la nature du bordereau pour l'instant.</remarks>
		Public ReadOnly Property BilanCvo() As ITotauxCvo
			Get
				Dim total As New TotalCvo
				' This walks ActiveItems, not Items as the totals do.
				For Each bord As Bordereau In ActiveItems
					total.AddCvo(bord, True)
				Next
				Return total
			End Get
		End Property

		Public Sub RefreshTotaux()
			' This returns at once while LoadRelatedTotaux is running, which stops list changes
			' raised during the sum from recursing.
			If _CalculTotaux_EnCours Then Exit Sub
			' Clearing the cache flag makes LoadRelatedTotaux sum again even if it already ran.
			_Loaded_Totaux = False
			LoadRelatedTotaux()
		End Sub

		Private Sub LoadRelatedTotaux()
			' The calculation guard is raised and list-changed events are locked before anything
			' is touched. Item changes made while summing then cannot call RefreshTotaux and start
			' a second, nested pass.
			If _Loaded_Totaux OrElse _CalculTotaux_EnCours Then Exit Sub

			_CalculTotaux_EnCours = True
			Dim nLock As Guid = LockListChangedEvent()

			' Both Changing notifications are raised before the fields are zeroed, so listeners
			' see the old totals first.
			OnPropertyChanging("NombreTotalPaiements")
			OnPropertyChanging("SommeTotale")

			_SommeTotale = 0
			_TotalPaiements = 0

			' On passe ici, que cette collection ait d'abord été remplie ou pas
			For Each bloc As Bordereau In Items
				_SommeTotale += bloc.MontantTotal
				_TotalPaiements += bloc.NombrePaiements
			Next

			OnPropertyChanged("NombreTotalPaiements")
			OnPropertyChanged("SommeTotale")

			UnlockListChangedEvent(nLock)
			_CalculTotaux_EnCours = False
			' The flag is set only after the sums are complete, so a getter read during the loop
			' triggers no second pass. Example: slips with MontantTotal 120.50 and 79.50 and
			' NombrePaiements 3 and 2 give SommeTotale 200.00 and NombreTotalPaiements 5.
			_Loaded_Totaux = True
		End Sub

#End Region

#Region " Factory Methods "

		Public Shared Function NewInstance() As BordereauCollection
			Return New BordereauCollection
		End Function

		Public Shared Function NewInstance(queryResult As IEnumerable(Of Bordereau)) As BordereauCollection
			Dim collection As BordereauCollection = NewInstance()
			collection.InitializeCollection(queryResult)
			' The totals are summed from the given slips as they stand. The slips are not asked to
			' recompute first.
			collection.RefreshTotaux()
			Return collection
		End Function

#Region " Load "

		''' <summary>
		''' Charge tous les bordereaux 
		''' </summary>
		''' <remarks>
		''' Procedures stockees utilisees:
		'''		dbo.sp_getcol_FAC_BORDEREAU_All
		''' </remarks>
		Public Shared Function Load(bForceLoadTotaux As Boolean) As BordereauCollection
			Return Load_Bord(bForceLoadTotaux, Nothing)
		End Function

		Public Shared Function Load(ByVal bForceLoadTotaux As Boolean, _
									handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			Return Load_Bord(bForceLoadTotaux, handler)
		End Function

		''' <summary>
		''' Charge tous les bordereaux 
		''' </summary>
		''' <param name="anneeCompta">Annee sur 2 positions correspondant à celle du champ DATE_REGLEMENT de la table paiement</param>
		'''<param name="orga">Organisme auquel appartiennent ces bordereaux.</param>
		''' <remarks>
		''' Procedures stockees utilisees:
		'''		dbo.sp_getcol_FAC_BORDEREAU
		''' </remarks>
		Public Shared Function Load(anneeCompta As Annee, orga As Organisme, ByVal bForceLoadTotaux As Boolean) As BordereauCollection
			Return Load_Bord(anneeCompta, orga, bForceLoadTotaux, Nothing)
		End Function

		Public Shared Function Load(ByVal anneeCompta As Annee, orga As Organisme, ByVal bForceLoadTotaux As Boolean, _
									handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			Return Load_Bord(anneeCompta, orga, bForceLoadTotaux, handler)
		End Function

		''' <summary>
		''' Charge tous les bordereaux d'un bordereauAtm 
		''' </summary>
		''' <param name="bordAtm">BordereauATM dont les bordereaux sont à charger. 
		''' Ne peut pas être Nothing.</param>
		''' <remarks>
		''' Procedures stockees utilisees:
		'''		dbo.sp_getcol_FAC_BORDEREAU_BordereauATM
		''' </remarks>
		Public Shared Function Load(bordAtm As BordereauAtm, ByVal bForceLoadTotaux As Boolean) As BordereauCollection
			Return Load_Bord(bordAtm, bForceLoadTotaux, Nothing)
		End Function

		Public Shared Function Load(ByVal bordAtm As BordereauAtm, ByVal bForceLoadTotaux As Boolean, _
									handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			Return Load_Bord(bordAtm, bForceLoadTotaux, handler)
		End Function

		''' <summary>
		'''	Charge la collection des bordereaux SANS NumEtatRecap affectés 
		'''	(CAD CouleurNumEtatRecap#"GRIS") ET avec DocNatureBordereauAuto affecté 
		'''	(CAD différent de NATURE_BORDEREAU#"AUCUN")
		'''	D'une année de compta et d'une comptabilité donnée 
		'''	ET dont le type est "titre non encore payé" 
		''' </summary>
		''' <remarks>
		''' Procedures stockees utilisees: 
		''' dbo.sp_getcol_FAC_BORDEREAU_TitresCompletes
		''' </remarks>
		Public Shared Function LoadTitresCompletes(anneeCompta As Annee, compta As Comptabilite, _
												ByVal bAvecNumFactRenseigne As Boolean, ByVal bForceLoadTotaux As Boolean) _
												As BordereauCollection
			Return Load_BordTitresCompletes(anneeCompta, compta, bAvecNumFactRenseigne, bForceLoadTotaux, Nothing)
		End Function

		Public Shared Function LoadTitresCompletes(anneeCompta As Annee, compta As Comptabilite, _
												ByVal bAvecNumFactRenseigne As Boolean, ByVal bForceLoadTotaux As Boolean, _
												handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			Return Load_BordTitresCompletes(anneeCompta, compta, bAvecNumFactRenseigne, bForceLoadTotaux, handler)
		End Function

		''' <summary>
		'''	Charge la collection de bordereaux d'une année de compta donnée et pour un organisme donné 
		'''	dont :
		'''		-	 les bordereaux PAS encore affectés à un bordereauATM 
		'''		-	 ET dont les MouvementCaisse associés peuvent conduire à faire un versement ATM
		'''	à une date donnée dtMaxBordereau
		''' </summary>
		Public Shared Function LoadDispoForReversementAtm(anneeCompta As Annee, orga As Organisme, ByVal dtMaxBordereau As Date, _
										ByVal bForceLoadTotaux As Boolean) As BordereauCollection
			Return Load_BordDispoForReversementAtm(anneeCompta, orga, dtMaxBordereau, bForceLoadTotaux, Nothing)
		End Function

		Public Shared Function LoadDispoForReversementAtm(anneeCompta As Annee, orga As Organisme, ByVal dtMaxBordereau As Date, _
										ByVal bForceLoadTotaux As Boolean, _
										handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			Return Load_BordDispoForReversementAtm(anneeCompta, orga, dtMaxBordereau, bForceLoadTotaux, handler)
		End Function

#Region " Factorisation "

		Private Shared Function Load_Bord(bForceLoadTotaux As Boolean, _
										handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim collection As BordereauCollection = NewInstance()
			' The handler is connected before the query, so it receives the worker's processing
			' events. It is disconnected afterwards.
			BaseDataEntityCollection(Of Bordereau).ConnectDataProcessingEvents(collection, dbWorker, handler)

			' Each loader returns Nothing when the worker gives no table, so callers must test the
			' result for Nothing.
			Dim table As DataTable = dbWorker.GetDataTable(handler, CommandType.Text, _
														"dbo.sp_getcol_FAC_BORDEREAU_All")
			If table Is Nothing Then
				collection = Nothing
			Else
				' The collection is cleared before the rows are loaded, and the slips are not
				' auto-validated while loading.
				collection.Fill(True, False, table, bForceLoadTotaux)
			End If

			BaseDataEntityCollection(Of Bordereau).DisconnectDataProcessingEvents(collection, dbWorker, handler)
			Return collection
		End Function

		Private Shared Function Load_Bord(anneeCompta As Annee, orga As Organisme, _
										bForceLoadTotaux As Boolean, _
										handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			If anneeCompta Is Nothing Then Throw New ArgumentNullException("anneeCompta")
			If orga Is Nothing Then Throw New ArgumentNullException("orga")

			Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim collection As BordereauCollection = NewInstance()
			BaseDataEntityCollection(Of Bordereau).ConnectDataProcessingEvents(collection, dbWorker, handler)

			Dim table As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, _
														"dbo.sp_getcol_FAC_BORDEREAU", _
														New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
														New SqlParameter("@AnneeCompta", anneeCompta.Notation2Chiffres))
			If table Is Nothing Then
				collection = Nothing
			Else
				collection.Fill(True, False, table, bForceLoadTotaux)
			End If

			BaseDataEntityCollection(Of Bordereau).DisconnectDataProcessingEvents(collection, dbWorker, handler)
			Return collection
		End Function

		Private Shared Function Load_Bord(bordAtm As BordereauAtm, _
										bForceLoadTotaux As Boolean, _
										handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			If bordAtm Is Nothing Then Throw New ArgumentNullException("bordAtm")
			Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim collection As BordereauCollection = NewInstance()
			BaseDataEntityCollection(Of Bordereau).ConnectDataProcessingEvents(collection, dbWorker, handler)

			Dim table As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, _
														"dbo.sp_getcol_FAC_BORDEREAU_BordereauATM", _
														New SqlParameter("@CdBordereauATM", bordAtm.IdBordereauAtm))
			If table Is Nothing Then
				collection = Nothing
			Else
				collection.Fill(True, False, table, bForceLoadTotaux)
			End If

			BaseDataEntityCollection(Of Bordereau).DisconnectDataProcessingEvents(collection, dbWorker, handler)
			Return collection
		End Function

		Private Shared Function Load_BordTitresCompletes(anneeCompta As Annee, compta As Comptabilite, _
														ByVal bAvecNumFactRenseigne As Boolean, ByVal bForceLoadTotaux As Boolean, _
														handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			If anneeCompta Is Nothing Then Throw New ArgumentNullException("anneeCompta")
			If compta Is Nothing Then Throw New ArgumentNullException("compta")

			Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim collection As BordereauCollection = NewInstance()
			BaseDataEntityCollection(Of Bordereau).ConnectDataProcessingEvents(collection, dbWorker, handler)

			Dim table As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, _
														"dbo.sp_getcol_FAC_BORDEREAU_TitresCompletes", _
														New SqlParameter("@CdComptabilite", compta.IdComptabilite), _
														New SqlParameter("@AnneeCompta", anneeCompta.Notation2Chiffres), _
														New SqlParameter("@AvecNumFactRenseigne", bAvecNumFactRenseigne))
			If table Is Nothing Then
				collection = Nothing
			Else
				collection.Fill(True, False, table, bForceLoadTotaux)
			End If

			BaseDataEntityCollection(Of Bordereau).DisconnectDataProcessingEvents(collection, dbWorker, handler)
			Return collection
		End Function

		Private Shared Function Load_BordDispoForReversementAtm(anneeCompta As Annee, orga As Organisme, _
																ByVal dtMaxBordereau As Date, _
																ByVal bForceLoadTotaux As Boolean, _
																handler As EventHandler(Of DataProcessingEventArgs)) As BordereauCollection
			If anneeCompta Is Nothing Then Throw New ArgumentNullException("anneeCompta")
			If orga Is Nothing Then Throw New ArgumentNullException("orga")
			' Date is a value type, so this compares against the default Date of 1 January 0001,
			' and only that value is rejected.
			If dtMaxBordereau = Nothing Then Throw New ArgumentNullException("dtMaxBordereau")

			Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim collection As BordereauCollection = NewInstance()
			BaseDataEntityCollection(Of Bordereau).ConnectDataProcessingEvents(collection, dbWorker, handler)

			Dim table As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, _
														"dbo.sp_getcol_FAC_BORDEREAU_DisponibleATM", _
														New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
														New SqlParameter("@DtMaxBordereau", dtMaxBordereau), _
														New SqlParameter("@TypeSpecial", "CVO%"), _
														New SqlParameter("@AnneeCompta", anneeCompta.Notation2Chiffres))
			If table Is Nothing Then
				collection = Nothing
			Else
				collection.Fill(True, False, table, bForceLoadTotaux)
			End If

			BaseDataEntityCollection(Of Bordereau).DisconnectDataProcessingEvents(collection, dbWorker, handler)
			Return collection
		End Function

#End Region

#End Region

#End Region

	End Class
End Namespace
