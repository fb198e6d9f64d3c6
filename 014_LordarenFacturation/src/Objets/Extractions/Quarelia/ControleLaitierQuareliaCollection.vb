' Builds a collection of ControleLaitierQuarelia entries, one per cheptel, from the infocentre.
' Both public Load overloads check their required arguments and forward to LoadPeriode.
' LoadPeriode runs a stored procedure through an InterServicesDataWorker, turns the resulting
' table into ContratPeseeCL contracts and groups them by NumeroCheptel. Each group is then joined
' with its UniteLaitiere and Cheptel and added to the collection, and groups missing either are
' reported to the user and left out. The caller's handler is attached to data-processing events
' only while the query runs and while the collection is filled.
Option Explicit On
Option Strict On
Option Infer Off

Imports GallaTor.Data
Imports GallaTor.Extensions.StringExtensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.Facturation.Objets

Namespace Objets.Extractions.Quarelia
	''' <summary>
	''' Représente une collection immutable d'objets de type ControleLaitierQuarelia.
	''' Ces objets sont des objets constitués à partir de l'infocentre.
	''' </summary>
	<Serializable()> _
	Public NotInheritable Class ControleLaitierQuareliaCollection
		Inherits BaseDataEntityCollection(Of ControleLaitierQuarelia)

#Region " Constructeurs "

		''' <summary>
		''' Private, like the serialization constructor, so instances come only from NewInstance or
		''' Load.
		''' </summary>
		Private Sub New()
			MyBase.New()
		End Sub

		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
						ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

#End Region

		''' <summary>
		''' Adds nothing of its own to the serialized data; the override only passes through to the
		''' base.
		''' </summary>
		<Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#Region " Méthodes Partagées - Factory "

		Public Shared Function NewInstance() As ControleLaitierQuareliaCollection
			Return New ControleLaitierQuareliaCollection()
		End Function

		''' <summary>
		''' Builds a collection from an already computed sequence through the base
		''' InitializeCollection, without touching the database.
		''' </summary>
		Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of ControleLaitierQuarelia)) As ControleLaitierQuareliaCollection
			Dim coll As ControleLaitierQuareliaCollection = ControleLaitierQuareliaCollection.NewInstance()
			coll.InitializeCollection(queryResult)
			Return coll
		End Function

		''' <summary>
		''' Same as the next overload with a Nothing handler. Only an and prest are checked;
		''' departement may be any value.
		''' </summary>
		Public Shared Function Load(ByVal an As Annee, _
									ByVal prest As Prestation, _
									ByVal departement As Departement, _
									ByVal nbMax As Integer, _
									ByVal periode As String, _
									ByVal dtDebPeriode As Date, _
									ByVal dtFinPeriode As Date) As ControleLaitierQuareliaCollection

			If an Is Nothing Then Throw New ArgumentNullException("an")
			If prest Is Nothing Then Throw New ArgumentNullException("prest")

			Return LoadPeriode(an, prest, departement, nbMax, periode, dtDebPeriode, dtFinPeriode, Nothing)
		End Function

		Public Shared Function Load(ByVal an As Annee, _
									ByVal prest As Prestation, _
									ByVal departement As Departement, _
									ByVal nbMax As Integer, _
									ByVal periode As String, _
									ByVal dtDebPeriode As Date, _
									ByVal dtFinPeriode As Date, _
									ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ControleLaitierQuareliaCollection

			If an Is Nothing Then Throw New ArgumentNullException("an")
			If prest Is Nothing Then Throw New ArgumentNullException("prest")

			Return LoadPeriode(an, prest, departement, nbMax, periode, dtDebPeriode, dtFinPeriode, handler)
		End Function

		Private Shared Function LoadPeriode(ByVal an As Annee, _
											ByVal prest As Prestation, _
											ByVal dep As Departement, _
											ByVal nbMax As Integer, _
											ByVal periode As String, _
											ByVal dtDebPeriode As Date, _
											ByVal dtFinPeriode As Date, _
											ByVal handler As EventHandler(Of DataProcessingEventArgs)) As ControleLaitierQuareliaCollection

			Dim strDepartement As String
			' DalteRio and Haut-Rhin map to the patterns 67% and 68%; any other department value
			' sends %.
			If dep = Departement.DalteRio Then
				strDepartement = "67%"
			ElseIf dep = Departement.HautRhin Then
				strDepartement = "68%"
			Else
				strDepartement = "%"
			End If

			Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			' This first collection only receives the worker's events during the query; it is
			' never returned, being replaced by a fresh collection or set to Nothing afterwards.
			Dim _coll As ControleLaitierQuareliaCollection = ControleLaitierQuareliaCollection.NewInstance()

			' Connect and Disconnect stay paired around GetDataTable so the handler is not left
			' attached to the worker after the query.
			ConnectDataProcessingEvents(_coll, dw, handler)
			Dim dt As DataTable = dw.GetDataTable(handler, _
				CommandType.StoredProcedure, _
				"dbo.sp_extract_cheptel_for_Controle_Laitier_Quarelia", _
				New Microsoft.Data.SqlClient.SqlParameter("@CdAnnee", an.Notation2Chiffres), _
				New Microsoft.Data.SqlClient.SqlParameter("@CdPrestation", prest.IdPrestation), _
				New Microsoft.Data.SqlClient.SqlParameter("@Departement", strDepartement), _
				New Microsoft.Data.SqlClient.SqlParameter("@MaxElev", nbMax), _
				New Microsoft.Data.SqlClient.SqlParameter("@Periode", an.Notation4Chiffres + periode), _
				New Microsoft.Data.SqlClient.SqlParameter("@DtDebPeriode", dtDebPeriode), _
				New Microsoft.Data.SqlClient.SqlParameter("@DtFinPeriode", dtFinPeriode))

			DisconnectDataProcessingEvents(_coll, dw, handler)

			' A Nothing table gives a Nothing result rather than an empty collection, so callers
			' have to test for both.
			If dt Is Nothing Then
				_coll = Nothing
			Else
				Dim dico As New Dictionary(Of IdentifiantCheptel, List(Of ContratPeseeCL))

				Dim contrats As ContratPeseeCLCollection = ContratPeseeCLCollection.NewInstance
				contrats.Fill(True, dt)

				' With no contracts there is nothing to group; the empty collection is returned
				' before any UniteLaitiere or Cheptel lookup.
				If contrats Is Nothing OrElse contrats.Count = 0 Then
					Return New ControleLaitierQuareliaCollection
				End If

				' Contracts are grouped with IdentifiantCheptel's equality so each cheptel yields
				' one entry carrying all its contracts: three contracts for cheptel A and one for
				' B give two keys with lists of 3 and 1.
				For Each contrat As ContratPeseeCL In contrats
					Dim clef As IdentifiantCheptel = contrat.NumeroCheptel
					If dico.ContainsKey(clef) Then
						'' Ajouter le contrat pesée à la liste existante
						dico(clef).Add(contrat)
					Else
						'' Créer la liste et ajouter le contrat pesée
						dico.Add(clef, New List(Of ContratPeseeCL))
						dico(clef).Add(contrat)
					End If
				Next

				_coll = New ControleLaitierQuareliaCollection
				' This time only the collection is connected; the worker's query is already
				' finished.
				ConnectDataProcessingEvents(_coll, handler)

				Dim indice As Integer = 0
				Dim guidChargement As Guid = Guid.NewGuid
				For Each kvp As KeyValuePair(Of IdentifiantCheptel, List(Of ContratPeseeCL)) In dico
					' Both lookups run for every key, the Cheptel one as of dtFinPeriode, before
					' either result is checked.
					Dim ul As UniteLaitiere = UniteLaitiere.Load(kvp.Key)
					Dim chep As Cheptel = Cheptel.Load(kvp.Key, dtFinPeriode)
					' A missing UniteLaitiere is reported first; the Cheptel check only applies
					' once the UniteLaitiere was found, so each cheptel gives at most one message.
					If ul Is Nothing Then
						UserMessage.MessageCritical("Incohérence de données dans l'InfoCentre", _
								"Aucun enregistrement (Vue CL_UL) n'a été trouvé pour le cheptel {0}." + Environment.NewLine + _
								"Le chargement de la facturation de ce cheptel va être ignoré.", _
								kvp.Key)
					ElseIf chep Is Nothing Then
						UserMessage.MessageCritical("Incohérence de données dans l'InfoCentre", _
								"Aucun enregistrement (Table TIERS) à la date du {1} n'a été trouvé pour le cheptel {0} ." + Environment.NewLine + _
								"Le chargement de la facturation de ce cheptel va être ignoré.", _
								kvp.Key, dtFinPeriode.ToShortDateString())
					Else
						Dim cl As New ControleLaitierQuarelia(ul, chep, kvp.Value, periode, dtDebPeriode, dtFinPeriode)
						_coll.Fill(True, cl, indice, dico.Count, guidChargement)
					End If
					' indice advances for skipped keys too: with three keys and the second
					' skipped, Fill is called with indices 0 and 2 and a total of 3.
					indice += 1
				Next

				DisconnectDataProcessingEvents(_coll, handler)
			End If

			Return _coll
		End Function

#End Region

	End Class
End Namespace
