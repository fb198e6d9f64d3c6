' Builds per-farm billing orders for one service, covering weighed cows, advisory, base fee and
' related articles, in three steps. Rechercher loads the rows for a year and bimonthly period into
' _Elements. FieldsInfo describes the grid columns for that year. GenerateCommandes turns each
' selected, complete row into a Commande with priced articles and saves it. _Elements is the state
' all these calls share: each search replaces it, and each saved order removes its row, so the
' grid keeps only rows still to bill. The years 2013, 2014 and 2015 each have their own column
' layout and order builder, picked by matching the year, and a special subsidy mode changes both
' the layout and the articles.
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Elevage
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports Lordaren.Elevage.Objets.GestionCheptel
Imports Lordaren.Elevage.UI
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.Extractions
Imports Lordaren.Facturation.Objets.Extractions.FenbeLor
Imports Lordaren.InterServices.Objets

Namespace Process.Extractions.FenbeLor
	''' <summary>
	''' Implements ICommandeExtractor on top of BaseExtractPrestation. InternalOrganisme,
	''' InternalPrestation, EstFacturationSpeciale and HandleBaseFormEvents are used here without
	''' being declared in this class, so they come from the base class.
	''' </summary>
	Public Class ControleLaitierFenbeLorExtractor
		Inherits BaseExtractPrestation
		Implements ICommandeExtractor

#Region "Membres privés"

		''' <summary>
		''' Rows shown in the grid. Rechercher replaces the whole collection, the generators remove
		''' saved rows from it, and every property below reads from it.
		''' </summary>
		Private _Elements As ControleLaitierFenbeLorCollection

#End Region '/Membres privés

#Region "Constructeur"

		Public Sub New()
			' The base class gets the service and the prestation code "CONT_LAIT".
			' InternalPrestation and InternalOrganisme, which every search and generation checks,
			' are then read through the base class.
			MyBase.New(FenbeLorGlobals.ServiceElevageCara, "CONT_LAIT")

			' Starts with a fresh collection so that Data, the counts and the selection methods
			' have something to work on before the first search.
			_Elements = ControleLaitierFenbeLorCollection.NewInstance
		End Sub

#End Region '/Constructeur

#Region "Propriétés"

		''' <summary>
		''' The grid binds to this object. After Rechercher it is a different instance, so callers
		''' must read it again rather than keep an old reference.
		''' </summary>
		ReadOnly Property Data() As Object Implements ICommandeExtractor.Data
			Get
				Return _Elements
			End Get
		End Property

		''' <summary>
		''' Delegates to the collection, so it follows SelectAll, SelectNone and row removal after
		''' saving without any bookkeeping here.
		''' </summary>
		ReadOnly Property NombreSelectionne() As Integer Implements ICommandeExtractor.NombreSelectionne
			Get
				Return _Elements.NombreTotalSelectionne
			End Get
		End Property

		''' <summary>
		''' Falls as orders are saved, because each saved row is removed from _Elements.
		''' </summary>
		ReadOnly Property NombreTotal() As Integer Implements ICommandeExtractor.NombreTotal
			Get
				Return _Elements.Count
			End Get
		End Property

		''' <summary>
		''' Returns Nothing when no year is given, so the caller can show no columns. Otherwise the
		''' year is matched against 2013, 2014 and 2015. Only 2014 and 2015 pass the period on,
		''' because their layouts add columns depending on it.
		''' </summary>
		Function FieldsInfo(ByVal an As Annee, ByVal periode As String) As DataFieldInfoCollection Implements ICommandeExtractor.FieldsInfo
			If an Is Nothing Then
				Return Nothing
			Else
				Select Case an
					Case 2013
						Return FieldInfo_2013()
					Case 2014
						Return FieldInfo_2014(periode)
					Case 2015
						Return FieldInfo_2015(periode)
					Case Else
						' Any year outside the three handled layouts is a hard error here, while
						' Rechercher rejects such years with a user message instead.
						Throw New InvalidOperationException("L'année '{0}' n'est pas gérée pour la génération des colonnes de la grille.".ToFormatInvariant(an))
				End Select
			End If
		End Function

		ReadOnly Property UseCategorieCheptelPanel() As Boolean Implements ICommandeExtractor.UseCategorieCheptelPanel
			Get
				Return False
			End Get
		End Property

		ReadOnly Property ShowErrorsPanel() As Boolean Implements ICommandeExtractor.ShowErrorsPanel
			Get
				Return True
			End Get
		End Property

		''' <summary>
		''' Periods handled in this class are bimonthly codes; the code below tests "00", "B0",
		''' "B1", "B2" and "B5".
		''' </summary>
		ReadOnly Property PeriodeFacturation() As TypePeriodeFacturation Implements ICommandeExtractor.PeriodeFacturation
			Get
				Return TypePeriodeFacturation.Bimensuel
			End Get
		End Property

		ReadOnly Property Organisme() As Lordaren.InterServices.Objets.Organisme Implements ICommandeExtractor.Organisme
			Get
				Return InternalOrganisme
			End Get
		End Property

		ReadOnly Property Prestation() As Lordaren.Facturation.Objets.Prestation Implements ICommandeExtractor.Prestation
			Get
				Return InternalPrestation
			End Get
		End Property

		''' <summary>
		''' The years Rechercher accepts. It is built from the same bounds, 2013 and 2015, as the
		''' years FieldsInfo and GenerateCommandes can dispatch.
		''' </summary>
		ReadOnly Property Annees() As AnneeCollection Implements ICommandeExtractor.Annees
			Get
				Return Annee.GetAnnees(2013, 2015)
			End Get
		End Property
#End Region '/Propriétés

#Region "Méthodes"

		''' <summary>
		''' Only changes selection flags. Rows stay in the collection, and GenerateCommandes bills
		''' only the selected ones.
		''' </summary>
		Sub SelectAll() Implements ICommandeExtractor.SelectAll
			_Elements.SelectAll()
		End Sub

		Sub SelectNone() Implements ICommandeExtractor.SelectNone
			_Elements.SelectNone()
		End Sub

		''' <summary>
		''' The search loads the rows to bill for one year and period and stores them in _Elements.
		''' The later GenerateCommandes call works on exactly this set. The four adhesion flags and
		''' the Departement are taken but only the Departement and nbMax reach the collection load.
		''' </summary>
		Sub Rechercher(ByVal an As Annee, ByVal periode As String, ByVal departement As Departement, ByVal nbMax As Integer, ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean) Implements ICommandeExtractor.Rechercher
			' Without a prestation the call returns silently and keeps the current rows.
			If InternalPrestation IsNot Nothing Then

				If an Is Nothing Then
					Throw New ArgumentNullException("an")
				Else
					' Computed before the year and period are validated, because the special mode
					' decides whether the user must confirm the subsidy lists below.
					Dim bEstFacturationSpeciale As Boolean = EstFacturationSpeciale(an, periode)

					' A year outside Annees gets a critical message and an early return, leaving
					' _Elements unchanged.
					If Not Annees.Contains(an) Then
						UserMessage.MessageCritical("Année non valide", "L'extraction n'est pas permise pour l'année {0}.", an.Notation4Chiffres)
						Return
					ElseIf String.IsNullOrEmpty(periode) Or periode = "00" Or periode = "B0" Then
						UserMessage.MessageCritical("Période non valide", "L'extraction n'est pas permise pour la période ('{0}') sélectionnée.", periode)
						Return
					Else
						' The period code sets the date range. The last day also serves as the
						' reference date for the subsidy lists.
						Dim dateDebut As DateTime = an.DonnePremierJourPeriode(periode)
						Dim dateFin As DateTime = an.DonneDernierJourPeriode(periode)

						If bEstFacturationSpeciale Then
							Dim nbPlaine As Integer = 0
							Dim nbMontagne As Integer = 0

							' Counts the farms in the two subsidy lists, "FACL_FAM_P" and
							' "FACL_FAM_M", as they stand on the last day of the period. A list
							' that loads as Nothing counts as zero. For example, 12 and 5 listed
							' farms show as 12 and 5 in the warning.
							Dim oColl As ComplementCheptelCollection = ComplementCheptelCollection.Load(TypeComplementCheptel.Load("FACL_FAM_P", FenbeLorGlobals.ServiceElevageCara), dateFin)
							If oColl IsNot Nothing Then
								nbPlaine = oColl.Count
							End If

							oColl = ComplementCheptelCollection.Load(TypeComplementCheptel.Load("FACL_FAM_M", FenbeLorGlobals.ServiceElevageCara), dateFin)
							If oColl IsNot Nothing Then
								nbMontagne = oColl.Count
							End If

							oColl = Nothing

							' Placeholders {0}, {1} and {2} take the period, the plain count and
							' the mountain count, so the user can check the lists before the rows
							' are loaded with them.
							UserMessage.MessageWarning("ATTENTION : Facturation subvention FAM", "Le bimestre ('{0}') sélectionné est défini pour la réalisation de la facturation des subventions France Agrimer sur le conseil." & Environment.NewLine & Environment.NewLine & _
								"Assurez-vous d'avoir correctement mis à jour la liste des élevages subventionnables, sinon la subvention ne sera pas appliquée correctement." & Environment.NewLine & Environment.NewLine & "Pour cette facturation, on dispose actuellement de : " & Environment.NewLine & _
								"- {1} élevage(s) subventionnable(s) dans le liste 'Plaine'." & Environment.NewLine & _
								"- {2} élevage(s) subventionnable(s) dans la liste 'Montagne'.", periode, nbPlaine, nbMontagne)


							' Any answer other than Yes stops the search before loading, so the
							' previous rows stay in the grid.
							If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Facturation subvention FAM", "Voulez-vous poursuivre la recherche des éléments à facturer ?") <> UserMessageResponse.Yes Then Return
						End If

						' Replaces the whole collection. Earlier selections and edits in the grid
						' are discarded, and the special flag tells the load to fill the subsidy
						' fields used by the 2014 and 2015 generators.
						_Elements = ControleLaitierFenbeLorCollection.Load(an, InternalPrestation, departement, nbMax, periode, dateDebut, dateFin, bEstFacturationSpeciale, AddressOf HandleBaseFormEvents)
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' Empties the current collection in place, so Data keeps returning the same instance until
		''' the next search.
		''' </summary>
		Sub ClearData() Implements ICommandeExtractor.ClearData
			_Elements.Clear()
		End Sub

		''' <summary>
		''' Does nothing when the organisme, the prestation or the year is missing. Otherwise it
		''' sends the work to the builder for that year, and each builder checks the year again
		''' before touching _Elements.
		''' </summary>
		Sub GenerateCommandes(ByVal an As Annee, ByVal periode As String) Implements ICommandeExtractor.GenerateCommandes
			If InternalOrganisme IsNot Nothing AndAlso InternalPrestation IsNot Nothing AndAlso an IsNot Nothing Then
				Select Case an
					Case 2013
						GenerateCommandes_2013(an, periode)
					Case 2014
						GenerateCommandes_2014(an, periode)
					Case 2015
						GenerateCommandes_2015(an, periode)
					' Same set of years as FieldsInfo, so a year that has columns can always be
					' billed.
					Case Else
						Throw New InvalidOperationException("L'année '{0}' n'est pas gérée pour la génération des prestations.".ToFormatInvariant(an))
				End Select
			End If
		End Sub

		''' <summary>
		''' Shared because, unlike the 2014 and 2015 layouts, it has no period-dependent columns and
		''' needs no instance state.
		''' </summary>
		Private Shared Function FieldInfo_2013() As DataFieldInfoCollection
			Dim o As New DataFieldInfoCollection

			Dim oProtocoles As New TypageProtocolePeseeCLComboItemCollection
			' Protocol choices are sorted by their label. Advisory choices just below keep the
			' order in which the dictionary enumerates them.
			For Each kv As KeyValuePair(Of TypageProtocolePeseeCL, String) In New TypeProtocolePeseeCLDictionary(New Annee(2013)).OrderBy(Function(p) p.Value)
				oProtocoles.Add(kv.Key, kv.Value)
			Next
			Dim oConseil As New TypageConseilCLComboItemCollection
			For Each kv As KeyValuePair(Of TypageConseilCL, String) In New TypeConseilCLDictionary(New Annee(2013))
				oConseil.Add(kv.Key, kv.Value)
			Next

			' The first two columns are the error icon and the selection checkbox. The selection
			' checkbox drives the Selected flag that every generator tests first.
			o.Add("!", 20, "ErrorIcon", False, True, FieldSortMode.NotSortable, FieldVisualType.ErrorImage)
			o.Add("*", 20, "Selected", False, True, FieldSortMode.NotSortable, FieldVisualType.CheckBox)
			o.Add("Type facture", 75, "LibelleTypeFacture", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Cheptel", 100, "NumeroCheptel", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nom", 150, "NomEleveur", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Commune", 100, "Commune", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Sect.", 45, "SecteurCl", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			' Three passage columns, each with a date, a count and a protocol, show the source
			' data behind the calculated protocol and advisory columns.
			o.Add("Dt. 1", 63, "LibelleDatePassage1", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 1", 30, "LibelleNombreVPPassage1", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 1", 70, "LibelleProtocolePassage1", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Dt. 2", 63, "LibelleDatePassage2", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 2", 30, "LibelleNombreVPPassage2", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 2", 70, "LibelleProtocolePassage2", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Dt. 3", 63, "LibelleDatePassage3", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 3", 30, "LibelleNombreVPPassage3", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 3", 70, "LibelleProtocolePassage3", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nb Moy.", 50, "LibelleNombreVachesMoyenne", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Protocole", 75, "LibelleTypeProtocoleCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nb Cons.", 75, "LibelleNombreConseilCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Conseil", -1, "LibelleTypeConseilCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			' From here on the columns show the billed values that GenerateCommandes_2013 reads,
			' such as the cow count, the protocol, SansPesee and the advisory type.
			o.Add("Ballmann", -1, "BallmannDemiCotisationBase", True, False, FieldSortMode.NotSortable, FieldVisualType.CheckBox)
			o.Add("Cot. Base", -1, "LibelleNombreCotisationBase", False, False, FieldSortMode.NotSortable, FieldColorStyle.Different, FieldVisualType.Value)
			o.Add("Nb VL Fact.", -1, "LibelleNombreVachesFacturees", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, FieldVisualType.Value)
			' This column takes the protocol combo list built above, so the billed protocol is
			' picked among the 2013 protocol entries.
			o.Add("Prot. Fact.", -1, "TypeProtocoleFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, oProtocoles)
			o.Add("Sans Pesée", -1, "SansPesee", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, FieldVisualType.CheckBox)
			o.Add("Nb Cons. Fact.", -1, "LibelleNombreConseilFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.SecondValue, FieldVisualType.Value)
			o.Add("Conseil Fact.", -1, "TypeConseilFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.SecondValue, oConseil)
			' The 2013 rental columns feed the sampler rental article, which is billed with the
			' count from the second column. The later layouts replace them with a single exemption
			' checkbox.
			o.Add("Loc. Préleveur", -1, "LocationPreleveurRobot", False, False, FieldSortMode.NotSortable, FieldColorStyle.Visitor, FieldVisualType.CheckBox)
			o.Add("Nb. Loc. Préleveur", -1, "LibelleNombreLocationPreleveurRobot", False, False, FieldSortMode.NotSortable, FieldColorStyle.Visitor, FieldVisualType.Value)
			o.Add("Observations", 400, "Commentaire", False, False, FieldSortMode.NotSortable, FieldColorStyle.ExportXls, FieldVisualType.Text)
			Return o
		End Function

		''' <summary>
		''' Same base layout as 2013 with the 2014 protocol and advisory lists. It adds the subsidy
		''' columns when EstFacturationSpeciale holds for 2014 and this period, which per the
		''' override below means period B5.
		''' </summary>
		Private Function FieldInfo_2014(ByVal periode As String) As DataFieldInfoCollection
			Dim o As New DataFieldInfoCollection
			Dim oProtocoles As New TypageProtocolePeseeCLComboItemCollection
			For Each kv As KeyValuePair(Of TypageProtocolePeseeCL, String) In New TypeProtocolePeseeCLDictionary(New Annee(2014)).OrderBy(Function(p) p.Value)
				oProtocoles.Add(kv.Key, kv.Value)
			Next
			Dim oConseil As New TypageConseilCLComboItemCollection
			For Each kv As KeyValuePair(Of TypageConseilCL, String) In New TypeConseilCLDictionary(New Annee(2014))
				oConseil.Add(kv.Key, kv.Value)
			Next

			' NonDefini is shown as "?" while the other three states get their converter label. In
			' the special mode the generators skip a row left at NonDefini.
			Dim oSubventionsFam As New TypeSubventionFamComboItemCollection
			oSubventionsFam.Add(TypeSubventionFam.NonDefini, "?")
			oSubventionsFam.Add(TypeSubventionFam.Aucun, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Aucun))
			oSubventionsFam.Add(TypeSubventionFam.Plaine, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Plaine))
			oSubventionsFam.Add(TypeSubventionFam.Montagne, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Montagne))

			Dim bEstFacturationSpeciale As Boolean = EstFacturationSpeciale(New Annee(2014), periode)

			o.Add("!", 20, "ErrorIcon", False, True, FieldSortMode.NotSortable, FieldVisualType.ErrorImage)
			o.Add("*", 20, "Selected", False, True, FieldSortMode.NotSortable, FieldVisualType.CheckBox)
			o.Add("Type facture", 75, "LibelleTypeFacture", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Cheptel", 100, "NumeroCheptel", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nom", 150, "NomEleveur", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Commune", 100, "Commune", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Sect.", 45, "SecteurCl", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Dt. 1", 63, "LibelleDatePassage1", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 1", 30, "LibelleNombreVPPassage1", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 1", 70, "LibelleProtocolePassage1", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Dt. 2", 63, "LibelleDatePassage2", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 2", 30, "LibelleNombreVPPassage2", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 2", 70, "LibelleProtocolePassage2", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Dt. 3", 63, "LibelleDatePassage3", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 3", 30, "LibelleNombreVPPassage3", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 3", 70, "LibelleProtocolePassage3", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nb Moy.", 50, "LibelleNombreVachesMoyenne", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Protocole", 75, "LibelleTypeProtocoleCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nb Cons.", 75, "LibelleNombreConseilCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Conseil", -1, "LibelleTypeConseilCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)

			' The calculated subsidy column sits next to the calculated advisory. The editable
			' billed subsidy comes later, among the billed columns.
			If bEstFacturationSpeciale Then o.Add("Subvention FAM", 170, "LibelleSubventionFAMCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Ballmann", -1, "BallmannDemiCotisationBase", True, False, FieldSortMode.NotSortable, FieldVisualType.CheckBox)
			o.Add("Cot. Base", -1, "LibelleNombreCotisationBase", False, False, FieldSortMode.NotSortable, FieldColorStyle.Different, FieldVisualType.Value)
			o.Add("Nb VL Fact.", -1, "LibelleNombreVachesFacturees", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, FieldVisualType.Value)
			o.Add("Prot. Fact.", -1, "TypeProtocoleFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, oProtocoles)
			o.Add("Sans Pesée", -1, "SansPesee", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, FieldVisualType.CheckBox)
			o.Add("Nb Cons. Fact.", -1, "LibelleNombreConseilFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.SecondValue, FieldVisualType.Value)
			o.Add("Conseil Fact.", -1, "TypeConseilFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.SecondValue, oConseil)
			' The billed subsidy state, picked from the combo list above, is what the 2014 and
			' 2015 generators use to choose between normal and subsidized advisory articles.
			If bEstFacturationSpeciale Then o.Add("Subvention FAM Fact.", 170, "SubventionFAMFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.SecondValue, oSubventionsFam)
			' Replaces the 2013 rental columns. GenerateCommandes_2014 and GenerateCommandes_2015
			' read this flag for robot protocols.
			o.Add("Exempt Loc. Préleveur", -1, "ExemptLocationPreleveurRobot", False, False, FieldSortMode.NotSortable, FieldColorStyle.Visitor, FieldVisualType.CheckBox)
			o.Add("Observations", 400, "Commentaire", False, False, FieldSortMode.NotSortable, FieldColorStyle.ExportXls, FieldVisualType.Text)
			Return o
		End Function

		''' <summary>
		''' The protocol and advisory lists and the special-mode test are built with year 2014, not
		''' 2015. The 2015 layout therefore offers the same choices and shows the subsidy columns
		''' for the same period code.
		''' </summary>
		Private Function FieldInfo_2015(ByVal periode As String) As DataFieldInfoCollection
			Dim o As New DataFieldInfoCollection
			Dim oProtocoles As New TypageProtocolePeseeCLComboItemCollection
			For Each kv As KeyValuePair(Of TypageProtocolePeseeCL, String) In New TypeProtocolePeseeCLDictionary(New Annee(2014)).OrderBy(Function(p) p.Value)
				oProtocoles.Add(kv.Key, kv.Value)
			Next
			Dim oConseil As New TypageConseilCLComboItemCollection
			For Each kv As KeyValuePair(Of TypageConseilCL, String) In New TypeConseilCLDictionary(New Annee(2014))
				oConseil.Add(kv.Key, kv.Value)
			Next

			Dim oSubventionsFam As New TypeSubventionFamComboItemCollection
			oSubventionsFam.Add(TypeSubventionFam.NonDefini, "?")
			oSubventionsFam.Add(TypeSubventionFam.Aucun, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Aucun))
			oSubventionsFam.Add(TypeSubventionFam.Plaine, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Plaine))
			oSubventionsFam.Add(TypeSubventionFam.Montagne, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Montagne))

			Dim bEstFacturationSpeciale As Boolean = EstFacturationSpeciale(New Annee(2014), periode)

			o.Add("!", 20, "ErrorIcon", False, True, FieldSortMode.NotSortable, FieldVisualType.ErrorImage)
			o.Add("*", 20, "Selected", False, True, FieldSortMode.NotSortable, FieldVisualType.CheckBox)
			o.Add("Type facture", 75, "LibelleTypeFacture", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Cheptel", 100, "NumeroCheptel", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nom", 150, "NomEleveur", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Commune", 100, "Commune", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Sect.", 45, "SecteurCl", True, True, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Dt. 1", 63, "LibelleDatePassage1", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 1", 30, "LibelleNombreVPPassage1", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 1", 70, "LibelleProtocolePassage1", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Dt. 2", 63, "LibelleDatePassage2", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 2", 30, "LibelleNombreVPPassage2", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 2", 70, "LibelleProtocolePassage2", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Dt. 3", 63, "LibelleDatePassage3", False, False, FieldSortMode.NotSortable, FieldVisualType.DateTime)
			o.Add("Nb. 3", 30, "LibelleNombreVPPassage3", False, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Prot. 3", 70, "LibelleProtocolePassage3", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nb Moy.", 50, "LibelleNombreVachesMoyenne", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Protocole", 75, "LibelleTypeProtocoleCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Nb Cons.", 75, "LibelleNombreConseilCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)
			o.Add("Conseil", -1, "LibelleTypeConseilCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)

			If bEstFacturationSpeciale Then o.Add("Subvention FAM", 170, "LibelleSubventionFAMCalcule", True, False, FieldSortMode.NotSortable, FieldVisualType.Text)

			o.Add("Ballmann", -1, "BallmannDemiCotisationBase", True, False, FieldSortMode.NotSortable, FieldVisualType.CheckBox)
			o.Add("Cot. Base", -1, "LibelleNombreCotisationBase", False, False, FieldSortMode.NotSortable, FieldColorStyle.Different, FieldVisualType.Value)
			o.Add("Nb VL Fact.", -1, "LibelleNombreVachesFacturees", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, FieldVisualType.Value)
			o.Add("Prot. Fact.", -1, "TypeProtocoleFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, oProtocoles)
			o.Add("Sans Pesée", -1, "SansPesee", False, False, FieldSortMode.NotSortable, FieldColorStyle.FieldColumnSeparator, FieldVisualType.CheckBox)
			o.Add("Nb Cons. Fact.", -1, "LibelleNombreConseilFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.SecondValue, FieldVisualType.Value)
			o.Add("Conseil Fact.", -1, "TypeConseilFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.SecondValue, oConseil)
			If bEstFacturationSpeciale Then o.Add("Subvention FAM Fact.", 170, "SubventionFAMFacture", False, False, FieldSortMode.NotSortable, FieldColorStyle.SecondValue, oSubventionsFam)
			o.Add("Exempt Loc. Préleveur", -1, "ExemptLocationPreleveurRobot", False, False, FieldSortMode.NotSortable, FieldColorStyle.Visitor, FieldVisualType.CheckBox)

			' The Cetomir columns appear for every period except B1 and B2, matching the periods
			' for which GenerateCommandes_2015 may add the CETOMIR article.
			If periode <> "B1" And periode <> "B2" Then
				o.Add("Serv. Cetomir", 80, "LibelleServiceCetomir", True, False, FieldSortMode.NotSortable, FieldColorStyle.PriceFooter3, FieldVisualType.DateTime)
				o.Add("Ceto. Deb.", 63, "LibelleDateDebutCetomir", True, False, FieldSortMode.NotSortable, FieldColorStyle.PriceFooter3, FieldVisualType.DateTime)
				o.Add("Ceto. Fin.", 63, "LibelleDateFinCetomir", True, False, FieldSortMode.NotSortable, FieldColorStyle.PriceFooter3, FieldVisualType.DateTime)
				o.Add("Fer. Pil.", -1, "LibelleFermePiloteCetomir", True, False, FieldSortMode.NotSortable, FieldColorStyle.PriceFooter3, FieldVisualType.Text)
				o.Add("Fact. Cetomir", -1, "AvecCetomir", False, False, FieldSortMode.NotSortable, FieldColorStyle.PriceFooter3, FieldVisualType.CheckBox)
			End If
			o.Add("Observations", 400, "Commentaire", False, False, FieldSortMode.NotSortable, FieldColorStyle.ExportXls, FieldVisualType.Text)
			Return o
		End Function

		''' <summary>
		''' Détermine si une facturation mensuelle est de type 'Spéciale'
		''' </summary>
		''' <param name="an">Année à tester.</param>
		''' <param name="periode">Période de facturation.</param>
		''' <returns>Booléen précisant si la facturation est spéciale ou non.</returns>
		Protected Overrides Function InternalEstFacturationSpeciale(ByVal an As Annee, ByVal periode As String) As Boolean
			' Only year 2014 with period "B5" returns True. 2013, 2015 and any other year return
			' False whatever the period.
			Select Case an
				Case 2013
					Return False
				Case 2014
					Return periode = "B5"
				Case Else
					Return False
			End Select
		End Function

		''' <summary>
		''' Builds and saves one order per eligible selected row for 2013. Rows whose order is saved
		''' leave _Elements, and rows that are skipped stay in the grid.
		''' </summary>
		Private Sub GenerateCommandes_2013(ByVal an As Annee, ByVal periode As String)
			' The year is checked again here, so a call with any year other than 2013 does
			' nothing.
			If InternalOrganisme IsNot Nothing AndAlso InternalPrestation IsNot Nothing AndAlso an IsNot Nothing AndAlso an = 2013 Then

				' The upper bound is computed once, before any removal. The check just below stops
				' the loop once index runs past the rows that are still present.
				For index As Integer = 0 To _Elements.Count - 1
					If index > _Elements.Count - 1 Then
						Exit For
					Else
						Dim elt As ControleLaitierFenbeLor = _Elements(index)

						' A row qualifies only if it is selected and has a defined billed advisory
						' type, and it is either SansPesee or weighed with a non-zero cow count
						' and a defined protocol. For example, a selected weighed row with 0 cows
						' is skipped, while a selected SansPesee row with 0 cows passes.
						If elt.Selected And (((Not elt.SansPesee And elt.NombreVachesFacturees <> Decimal.Zero And elt.TypeProtocoleFacture <> TypageProtocolePeseeCL.NonDefini) Or elt.SansPesee) And elt.TypeConseilFacture <> TypageConseilCL.NonDefini) Then
							Dim c As New Commande

							' Tiers must hold a Cheptel, because its number is read on the next
							' lines without a check.
							Dim oCheptel As Cheptel = TryCast(elt.Tiers, Cheptel)

							' Orders for the current year are dated today, and orders for another
							' year are dated that year's last day. For example, billing 2013
							' during 2014 gives the last day of 2013. Every tariff below is loaded
							' at this date.
							c.DateValeur = If(New Annee(DateTime.Now) <> an, an.DernierJour, DateTime.Today)
							c.Annee = an
							c.MoisCL = periode
							c.Prestation = InternalPrestation
							c.NumeroTiers = oCheptel.NumeroCheptel
							c.SecteurCL = elt.SecteurCL
							c.Organisme = InternalOrganisme
							c.TypeFacture = elt.TypeFacture
							c.TypePaiement = String.Empty
							c.Commentaire = elt.Commentaire


							' Four articles are prepared: a holds the base fee, a2 the weighed
							' cows, a3 the advisory and a4 the sampler rental. Each one is added
							' only if the checks further down accept it.
							Dim a As New CdeArticle
							Dim a2 As New CdeArticle
							Dim a3 As New CdeArticle
							Dim a4 As New CdeArticle

							' Farms exempt from the base fee get no base-fee tariff, and the same
							' flag keeps a out of the order later.
							If elt.BallmannExemptCotisationBase = False Then
								a.CodeCommande = -1
								a.NombreElement = elt.NombreCotisationBase
								a.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "COT_BASE")
							End If

							a2.CodeCommande = -1
							a2.NombreElement = elt.NombreVachesFacturees
							' The second line rebuilds the text from the list label, so when both
							' flags are set only the half-fee suffix remains. For example, with
							' both set the text is the list label followed by " - Cheptel 1/2
							' cotisation".
							a2.Observations = If(elt.BallmannExemptCotisationBase = True, elt.LibelleListeControles & " - Cheptel exempt de cotisation", elt.LibelleListeControles)
							a2.Observations = If(elt.BallmannDemiCotisationBase = True, elt.LibelleListeControles & " - Cheptel 1/2 cotisation", a2.Observations)

							Dim IsRobot As Boolean = False

							' AR11, BR11 and BR9 are the robot protocols. Only they set
							' IsRobot, and IsRobot is the only way a sampler rental article gets
							' billed.
							If elt.TypeProtocoleFacture = TypageProtocolePeseeCL.A11 Then
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_A4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AR11 Then
								IsRobot = True
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_AR4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.A9 Then
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_A5_9")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AT11 Then
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_AT_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.B11 Then
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_B4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BR11 Then
								IsRobot = True
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_BR4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.CZ11Compteur Then
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_CZ_11_C")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.CZ11Lacto Then
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_CZ_11_L")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AZ11Lacto Then
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_AZ4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BR9 Then
								IsRobot = True
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_BR9")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BZ11Lacto Then
								a2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_BZ11")
							ElseIf elt.SansPesee = False Then
								'Type de protocole non géré
								Continue For
							End If

							' Reaching here means a protocol matched or the row is SansPesee. A
							' SansPesee row keeps a2 without being added to the order, because a2
							' is added only when SansPesee is False.
							a3.CodeCommande = -1
							a3.NombreElement = elt.NombreConseilFacture

							' The three Aucun advisory types bill no advisory. a3 is unselected
							' and gets no tariff, so the tariff check further down leaves it out.
							If (elt.TypeConseilFacture = TypageConseilCL.Aucun11 Or elt.TypeConseilFacture = TypageConseilCL.Aucun5 Or elt.TypeConseilFacture = TypageConseilCL.Aucun9) Then
								a3.Selected = False
							ElseIf elt.TypeConseilFacture = TypageConseilCL.Elite11 Then
								a3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELI_11")
							ElseIf elt.TypeConseilFacture = TypageConseilCL.Elite9 Then
								a3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELI_9")
							ElseIf elt.TypeConseilFacture = TypageConseilCL.Pro11 Then
								a3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO_11")
							ElseIf elt.TypeConseilFacture = TypageConseilCL.Pro9 Then
								a3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO_9")
							ElseIf elt.TypeConseilFacture = TypageConseilCL.Pro5 Then
								a3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO_5")
							ElseIf elt.TypeConseilFacture = TypageConseilCL.Simp11 Then
								a3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_SIMP_11")
							ElseIf elt.TypeConseilFacture = TypageConseilCL.Simp9 Then
								a3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_SIMP_9")
							ElseIf elt.TypeConseilFacture = TypageConseilCL.Simp5 Then
								a3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_SIMP_5")
							Else
								' Any other advisory type is not priced for 2013, so the row is
								' skipped and stays in the grid.
								Continue For
							End If

							' Rental is billed only for robot protocols, and only when rental is
							' ticked, the farm is not exempt and the rental count is above zero.
							' For example, protocol AR11 with a count of 2 bills LOC_PR_ROB with
							' quantity 2.
							If IsRobot AndAlso (elt.LocationPreleveurRobot And Not elt.ExemptLocationPreleveurRobot And elt.NombreLocationPreleveurRobot > Decimal.Zero) Then
								a4.CodeCommande = -1
								a4.NombreElement = _Elements(index).NombreLocationPreleveurRobot
								a4.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "LOC_PR_ROB")
							End If

							' Articles are added in a fixed order: base fee (unless the farm is
							' exempt from it), cows, advisory, sampler rental. If any one fails
							' Validate, the whole order for this farm is dropped and the line stays
							' in the grid.
							If a IsNot Nothing AndAlso elt.BallmannExemptCotisationBase = False Then
								If a.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a)
								End If
							End If

							' The cow article is added only for weighed rows. A SansPesee row is
							' billed with just the base fee, the advisory and any rental.
							If elt.SansPesee = False Then
								If a2.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a2)
								End If
							End If


							' An article is added only when a tariff was loaded for it. An
							' unselected advisory, or a rental that was never set up, therefore
							' never reaches Validate.
							If a3 IsNot Nothing AndAlso a3.TarifArticle IsNot Nothing Then
								If a3.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a3)
								End If
							End If

							If a4 IsNot Nothing AndAlso a4.TarifArticle IsNot Nothing Then
								If a4.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a4)
								End If
							End If

							' Totals are computed from the articles added above before the order
							' is saved.
							c.RecalculTotaux()

							If c.SaveToDatabase Then
								_Elements.RemoveAt(index)
								' Together with Next, setting index to -1 restarts the scan at
								' position 0, so rows skipped earlier are evaluated again. For
								' example, with rows A, B and C where A is skipped and B is saved,
								' the scan restarts on A and then goes on to C.
								index = -1
							End If
						End If
					End If
				Next
			End If
		End Sub

		''' <summary>
		''' Same flow as 2013. The differences are the special subsidy mode, the simplified advisory
		''' groups, an extra BZ9Lacto protocol, and a rental article driven by the exemption flag
		''' instead of a rental count.
		''' </summary>
		Private Sub GenerateCommandes_2014(ByVal an As Annee, ByVal periode As String)
			If InternalOrganisme IsNot Nothing AndAlso InternalPrestation IsNot Nothing AndAlso an IsNot Nothing AndAlso an = 2014 Then
				' Computed once per run, since the year and the period are fixed for all rows.
				Dim bEstFacturationSpeciale As Boolean = EstFacturationSpeciale(an, periode)

				For index As Integer = 0 To _Elements.Count - 1
					If index > _Elements.Count - 1 Then
						Exit For
					Else
						Dim elt As ControleLaitierFenbeLor = _Elements(index)

						' Same eligibility rule as in 2013. In the special mode, the subsidy state
						' is tested later, inside the advisory branches.
						If elt.Selected And (((Not elt.SansPesee And elt.NombreVachesFacturees <> Decimal.Zero And elt.TypeProtocoleFacture <> TypageProtocolePeseeCL.NonDefini) Or elt.SansPesee) And elt.TypeConseilFacture <> TypageConseilCL.NonDefini) Then
							Dim c As New Commande

							Dim oCheptel As Cheptel = TryCast(elt.Tiers, Cheptel)

							c.DateValeur = If(New Annee(DateTime.Now) <> an, an.DernierJour, DateTime.Today)
							c.Annee = an
							c.MoisCL = periode
							c.Prestation = InternalPrestation
							c.NumeroTiers = oCheptel.NumeroCheptel
							c.SecteurCL = elt.SecteurCL
							c.Organisme = InternalOrganisme
							c.TypeFacture = elt.TypeFacture
							c.TypePaiement = String.Empty
							c.Commentaire = elt.Commentaire

							' Six articles are prepared: the base fee, the cows, the normal
							' advisory, the subsidized advisory, the subsidy complement and the
							' robot rental line. The subsidized advisory and the complement are
							' filled only in the special mode.
							Dim a2014_1 As New CdeArticle
							Dim a2014_2 As New CdeArticle
							Dim a2014_3 As New CdeArticle
							Dim a2014_3fam As New CdeArticle
							Dim a2014_3Complement As New CdeArticle
							Dim a2014_4 As New CdeArticle

							If elt.BallmannExemptCotisationBase = False Then
								a2014_1.CodeCommande = -1
								a2014_1.NombreElement = elt.NombreCotisationBase
								a2014_1.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "COT_BASE")
							End If

							a2014_2.CodeCommande = -1
							a2014_2.NombreElement = elt.NombreVachesFacturees
							a2014_2.Observations = If(elt.BallmannExemptCotisationBase = True, elt.LibelleListeControles & " - Cheptel exempt de cotisation", elt.LibelleListeControles)
							a2014_2.Observations = If(elt.BallmannDemiCotisationBase = True, elt.LibelleListeControles & " - Cheptel 1/2 cotisation", a2014_2.Observations)

							Dim IsRobot As Boolean = False

							If elt.TypeProtocoleFacture = TypageProtocolePeseeCL.A11 Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_A4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AR11 Then
								IsRobot = True
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_AR4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.A9 Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_A5_9")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AT11 Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_AT_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.B11 Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_B4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BR11 Then
								IsRobot = True
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_BR4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.CZ11Compteur Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_CZ_11_C")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.CZ11Lacto Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_CZ_11_L")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AZ11Lacto Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_AZ4_11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BR9 Then
								IsRobot = True
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_BR9")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BZ11Lacto Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_BZ11")
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BZ9Lacto Then
								' From 2014 on, BZ9Lacto is priced as VP_BZ9. In the 2013 builder
								' this protocol falls into the unhandled branch.
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "VP_BZ9")
							ElseIf elt.SansPesee = False Then
								'Type de protocole non géré
								Continue For
							End If

							' The normal and the subsidized advisory articles both take the billed
							' advisory count, while the complement is always one unit. At most one
							' of the two advisory articles gets a tariff, so only that one is
							' added.
							a2014_3.CodeCommande = -1
							a2014_3.NombreElement = elt.NombreConseilFacture

							a2014_3fam.CodeCommande = -1
							a2014_3fam.NombreElement = elt.NombreConseilFacture

							a2014_3Complement.CodeCommande = -1
							a2014_3Complement.NombreElement = 1

							' The billed advisory type is mapped through
							' GiveTypeAdhesionSimplifiee and the result is matched against Elite,
							' Pro, Mini and Aucun. Any other result skips the row.
							Select Case TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(elt.TypeConseilFacture)
								Case TypageConseilCL.Elite
									' On the special bimester, the subsidy state chosen in the
									' grid picks the articles. Aucun keeps the normal
									' advisory article. The other two subsidy states use a
									' separate advisory article plus a complement with quantity 1,
									' and only when exactly one advisory is billed. Any other
									' state, including the undefined one, skips the farm.
									If bEstFacturationSpeciale Then
										Select Case elt.SubventionFamFacture

											Case TypeSubventionFam.Aucun
												' The normal advisory needs at least one advisory
												' billed, while the subsidized variants need exactly
												' one. For example, a Plaine row with 2 advisories
												' is skipped and stays in the grid, but an Aucun row
												' with 2 advisories is billed normally.
												If elt.NombreConseilFacture > 0 Then
													a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELITE")
												Else
													Continue For
												End If

											Case TypeSubventionFam.Plaine
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELI_FA1")
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
													' The order comment is overwritten with the subsidy
													' text, replacing the comment copied from the row.
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Montagne
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELI_FA3")
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
												Else
													Continue For
												End If

											Case Else
												Continue For

										End Select
									Else
										If elt.NombreConseilFacture > 0 Then
											a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELITE")
										Else
											Continue For
										End If
									End If

								' Same subsidy branching as Elite, with the CO_PRO family of
								' tariff codes.
								Case TypageConseilCL.Pro
									If bEstFacturationSpeciale Then
										Select Case elt.SubventionFamFacture

											Case TypeSubventionFam.Aucun
												If elt.NombreConseilFacture > 0 Then
													a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO")
												Else
													Continue For
												End If

											Case TypeSubventionFam.Plaine
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO_FA1")
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Montagne
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO_FA3")
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
												Else
													Continue For
												End If

											Case Else
												Continue For

										End Select

									Else
										If elt.NombreConseilFacture > 0 Then
											a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO")
										Else
											Continue For
										End If

									End If

								' Same branching again. In 2014 the normal article is CO_STANDAR
								' and the subsidized ones are CO_STD_FA1 and CO_STD_FA3.
								Case TypageConseilCL.Mini
									If bEstFacturationSpeciale Then
										Select Case elt.SubventionFamFacture

											Case TypeSubventionFam.Aucun
												If elt.NombreConseilFacture > 0 Then
													a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_STANDAR")
												Else
													Continue For
												End If

											Case TypeSubventionFam.Plaine
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_STD_FA1")
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Montagne
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_STD_FA3")
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
												Else
													Continue For
												End If

											Case Else
												Continue For

										End Select

									Else
										If elt.NombreConseilFacture > 0 Then
											a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_STANDAR")
										Else
											Continue For
										End If

									End If

								Case TypageConseilCL.Aucun '1/2 cotisations
									' On the special bimester, a half-fee line is billed only when
									' its subsidy state is Aucun. Outside that bimester it
									' is always billed. The advisory article is unselected and
									' gets no tariff, so only the base fee, cows and any rental
									' article are ordered.
									If bEstFacturationSpeciale = True AndAlso elt.SubventionFamFacture <> TypeSubventionFam.Aucun Then
										Continue For
									Else
										a2014_3.Selected = False
									End If

								Case Else
									Continue For

							End Select


							' Unlike 2013, a robot farm gets one unit of R_LOC_PR_R only when it
							' is flagged as exempt from rental. Robot farms that are not exempt
							' get no rental article at all.
							If IsRobot AndAlso elt.ExemptLocationPreleveurRobot Then
								a2014_4.CodeCommande = -1
								a2014_4.NombreElement = Decimal.One
								a2014_4.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "R_LOC_PR_R")
							End If


							' The articles are added in this order: base fee, cows, normal
							' advisory, subsidized advisory, complement, rental. The first one
							' that fails Validate drops the whole order for this row.
							If a2014_1 IsNot Nothing AndAlso elt.BallmannExemptCotisationBase = False Then
								If a2014_1.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a2014_1)
								End If
							End If

							If elt.SansPesee = False Then
								If a2014_2.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a2014_2)
								End If
							End If


							If a2014_3 IsNot Nothing AndAlso a2014_3.TarifArticle IsNot Nothing Then
								If a2014_3.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a2014_3)
								End If
							End If

							' In the special mode the subsidized advisory and its complement are
							' loaded together, so a saved subsidized order normally carries both.
							If a2014_3fam IsNot Nothing AndAlso a2014_3fam.TarifArticle IsNot Nothing Then
								If a2014_3fam.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a2014_3fam)
								End If
							End If

							If a2014_3Complement IsNot Nothing AndAlso a2014_3Complement.TarifArticle IsNot Nothing Then
								If a2014_3Complement.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a2014_3Complement)
								End If
							End If

							If a2014_4 IsNot Nothing AndAlso a2014_4.TarifArticle IsNot Nothing Then
								If a2014_4.Validate = False Then
									Continue For
								Else
									c.Articles.Add(a2014_4)
								End If
							End If

							c.RecalculTotaux()

							If c.SaveToDatabase Then
								_Elements.RemoveAt(index)
								' Same restart from position 0 as in 2013, so earlier skipped rows
								' are evaluated again after each saved order.
								index = -1
							End If
						End If
					End If
				Next
			End If
		End Sub

		''' <summary>
		''' Builds the 2015 orders. It keeps the 2014 article logic, adds an optional CETOMIR
		''' article, and stores each tariff code in the article's Tag. Before Validate, it checks
		''' that every article with a positive quantity got its tariff and reports the code of any
		''' missing one.
		''' </summary>
		Private Sub GenerateCommandes_2015(ByVal an As Annee, ByVal periode As String)
			If InternalOrganisme IsNot Nothing AndAlso InternalPrestation IsNot Nothing AndAlso an IsNot Nothing AndAlso an = 2015 Then
				' The override above returns False for 2015, so the subsidy branches here run only
				' if the inherited test answers otherwise for this year and period.
				Dim bEstFacturationSpeciale As Boolean = EstFacturationSpeciale(an, periode)

				For index As Integer = 0 To _Elements.Count - 1
					If index > _Elements.Count - 1 Then
						Exit For
					Else
						Dim elt As ControleLaitierFenbeLor = _Elements(index)

						If elt.Selected And (((Not elt.SansPesee And elt.NombreVachesFacturees <> Decimal.Zero And elt.TypeProtocoleFacture <> TypageProtocolePeseeCL.NonDefini) Or elt.SansPesee) And elt.TypeConseilFacture <> TypageConseilCL.NonDefini) Then
							Dim c As New Commande

							Dim oCheptel As Cheptel = TryCast(elt.Tiers, Cheptel)

							c.DateValeur = If(New Annee(DateTime.Now) <> an, an.DernierJour, DateTime.Today)
							c.Annee = an
							c.MoisCL = periode
							c.Prestation = InternalPrestation
							c.NumeroTiers = oCheptel.NumeroCheptel
							c.SecteurCL = elt.SecteurCL
							c.Organisme = InternalOrganisme
							c.TypeFacture = elt.TypeFacture
							c.TypePaiement = String.Empty
							c.Commentaire = elt.Commentaire

							' The variable names keep the 2014 prefix. a2014_cetomir is the only
							' article added for this year.
							Dim a2014_1 As New CdeArticle
							Dim a2014_2 As New CdeArticle
							Dim a2014_3 As New CdeArticle
							Dim a2014_3fam As New CdeArticle
							Dim a2014_3Complement As New CdeArticle
							Dim a2014_4 As New CdeArticle
							Dim a2014_cetomir As New CdeArticle

							If elt.BallmannExemptCotisationBase = False Then
								a2014_1.CodeCommande = -1
								a2014_1.NombreElement = elt.NombreCotisationBase
								a2014_1.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "COT_BASE")
								' The Tag holds the tariff code so that a missing tariff can be
								' named in the message further down.
								a2014_1.Tag = "COT_BASE"
							End If

							a2014_2.CodeCommande = -1
							a2014_2.NombreElement = elt.NombreVachesFacturees
							a2014_2.Observations = If(elt.BallmannExemptCotisationBase = True, elt.LibelleListeControles & " - Cheptel exempt de cotisation", elt.LibelleListeControles)
							a2014_2.Observations = If(elt.BallmannDemiCotisationBase = True, elt.LibelleListeControles & " - Cheptel 1/2 cotisation", a2014_2.Observations)

							Dim IsRobot As Boolean = False

							' Only the code is chosen here. The tariff is loaded once afterwards
							' from the Tag, and the robot protocols AR11, BR11 and BR9 still set
							' IsRobot.
							If elt.TypeProtocoleFacture = TypageProtocolePeseeCL.A11 Then
								a2014_2.Tag = "VP_A4_11"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AR11 Then
								IsRobot = True
								a2014_2.Tag = "VP_AR4_11"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.A9 Then
								a2014_2.Tag = "VP_A5_9"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AT11 Then
								a2014_2.Tag = "VP_AT_11"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.B11 Then
								a2014_2.Tag = "VP_B4_11"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BR11 Then
								IsRobot = True
								a2014_2.Tag = "VP_BR4_11"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.CZ11Compteur Then
								a2014_2.Tag = "VP_CZ_11_C"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.CZ11Lacto Then
								a2014_2.Tag = "VP_CZ_11_L"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.AZ11Lacto Then
								a2014_2.Tag = "VP_AZ4_11"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BR9 Then
								IsRobot = True
								a2014_2.Tag = "VP_BR9"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BZ11Lacto Then
								a2014_2.Tag = "VP_BZ11"
							ElseIf elt.TypeProtocoleFacture = TypageProtocolePeseeCL.BZ9Lacto Then
								a2014_2.Tag = "VP_BZ9"
							ElseIf elt.SansPesee = False Then
								'Type de protocole non géré
								Continue For
							End If

							' A SansPesee row with no matching protocol has no Tag, so no cow
							' tariff is loaded. Its cow article is never added anyway.
							If a2014_2.Tag IsNot Nothing Then
								a2014_2.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", a2014_2.Tag.ToString)
							End If

							a2014_3.CodeCommande = -1
							a2014_3.NombreElement = elt.NombreConseilFacture

							a2014_3fam.CodeCommande = -1
							a2014_3fam.NombreElement = elt.NombreConseilFacture

							a2014_3Complement.CodeCommande = -1
							a2014_3Complement.NombreElement = 1

							' The Elite, Pro and Mini branches repeat the 2014 rules on counts and
							' subsidy states, and additionally set each article's Tag.
							Select Case TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(elt.TypeConseilFacture)
								Case TypageConseilCL.Elite
									If bEstFacturationSpeciale Then
										Select Case elt.SubventionFamFacture

											Case TypeSubventionFam.Aucun
												If elt.NombreConseilFacture > 0 Then
													a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELITE")
													a2014_3.Tag = "CO_ELITE"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Plaine
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELI_FA1")
													a2014_3fam.Tag = "CO_ELI_FA1"
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
													a2014_3Complement.Tag = "AIDE_FAM_P"
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Montagne
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELI_FA3")
													a2014_3fam.Tag = "CO_ELI_FA3"
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
													a2014_3Complement.Tag = "AIDE_FAM_M"
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
												Else
													Continue For
												End If

											Case Else
												Continue For

										End Select
									Else
										If elt.NombreConseilFacture > 0 Then
											a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_ELITE")
											a2014_3.Tag = "CO_ELITE"
										Else
											Continue For
										End If
									End If

								Case TypageConseilCL.Pro
									If bEstFacturationSpeciale Then
										Select Case elt.SubventionFamFacture

											Case TypeSubventionFam.Aucun
												If elt.NombreConseilFacture > 0 Then
													a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO")
													a2014_3.Tag = "CO_PRO"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Plaine
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO_FA1")
													a2014_3fam.Tag = "CO_PRO_FA1"
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
													a2014_3Complement.Tag = "AIDE_FAM_P"
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Montagne
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO_FA3")
													a2014_3fam.Tag = "CO_PRO_FA3"
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
													a2014_3Complement.Tag = "AIDE_FAM_M"
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
												Else
													Continue For
												End If

											Case Else
												Continue For

										End Select

									Else
										If elt.NombreConseilFacture > 0 Then
											a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_PRO")
											a2014_3.Tag = "CO_PRO"
										Else
											Continue For
										End If
									End If

								Case TypageConseilCL.Mini
									If bEstFacturationSpeciale Then
										Select Case elt.SubventionFamFacture

											Case TypeSubventionFam.Aucun
												If elt.NombreConseilFacture > 0 Then
													' For 2015 the normal Mini advisory uses CO_MINI
													' instead of CO_STANDAR. The subsidized Mini
													' variants keep CO_STD_FA1 and CO_STD_FA3.
													a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_MINI")
													a2014_3.Tag = "CO_MINI"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Plaine
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_STD_FA1")
													a2014_3fam.Tag = "CO_STD_FA1"
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
													a2014_3Complement.Tag = "AIDE_FAM_P"
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
												Else
													Continue For
												End If

											Case TypeSubventionFam.Montagne
												If elt.NombreConseilFacture = 1 Then
													a2014_3fam.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_STD_FA3")
													a2014_3fam.Tag = "CO_STD_FA3"
													a2014_3Complement.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
													a2014_3Complement.Tag = "AIDE_FAM_M"
													c.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
												Else
													Continue For
												End If

											Case Else
												Continue For

										End Select

									Else
										If elt.NombreConseilFacture > 0 Then
											a2014_3.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CO_MINI")
											a2014_3.Tag = "CO_MINI"
										Else
											Continue For
										End If
									End If

								Case TypageConseilCL.Aucun '1/2 cotisations (pas de remise famille et complément pour une 1/2 cotisation)
									If bEstFacturationSpeciale = True AndAlso elt.SubventionFamFacture <> TypeSubventionFam.Aucun Then
										Continue For
									Else
										a2014_3.Selected = False
									End If

								Case Else
									Continue For

							End Select

							If IsRobot AndAlso elt.ExemptLocationPreleveurRobot Then
								a2014_4.CodeCommande = -1
								a2014_4.NombreElement = Decimal.One
								a2014_4.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "R_LOC_PR_R")
								a2014_4.Tag = "R_LOC_PR_R"
							End If

							' CETOMIR is billed only outside B1 and B2, and only when the row asks
							' for it. Its quantity is the billed cow count. For example, period B3
							' with 40 billed cows gives a CETOMIR article with quantity 40.
							If periode <> "B1" And periode <> "B2" Then
								If elt.AvecCetomir Then
									a2014_cetomir.CodeCommande = -1
									a2014_cetomir.NombreElement = elt.NombreVachesFacturees
									a2014_cetomir.TarifArticle = TarifArticle.Load(c.DateValeur, c.CodeOrganisme, "CLAIT", "CETOMIR")
									a2014_cetomir.Tag = "CETOMIR"
								End If
							End If

							' Each article with a positive quantity but no tariff gets a critical
							' message with its Tag, and the row is skipped. The base fee is
							' checked first, then the cows.
							If a2014_1 IsNot Nothing AndAlso (a2014_1.NombreElement > Decimal.Zero And a2014_1.TarifArticle Is Nothing) Then
								UserMessage.MessageCritical("Tarif non trouvé !", "Le tarif '{0}' n'a pas pu être initialisé correctement.", a2014_1.Tag)
								Continue For
							ElseIf a2014_2 IsNot Nothing AndAlso (a2014_2.NombreElement > Decimal.Zero And a2014_2.TarifArticle Is Nothing) Then
								UserMessage.MessageCritical("Tarif non trouvé !", "Le tarif '{0}' n'a pas pu être initialisé correctement.", a2014_2.Tag)
								Continue For
							Else
								' In the special mode with a Plaine or Montagne subsidy, the
								' subsidized advisory and the complement are checked instead of
								' the normal advisory. Otherwise only the normal advisory is
								' checked.
								If bEstFacturationSpeciale Then
									If elt.SubventionFamFacture = TypeSubventionFam.Montagne Or elt.SubventionFamFacture = TypeSubventionFam.Plaine Then
										If a2014_3fam IsNot Nothing AndAlso (a2014_3fam.NombreElement > Decimal.Zero And a2014_3fam.TarifArticle Is Nothing) Then
											UserMessage.MessageCritical("Tarif non trouvé !", "Le tarif '{0}' n'a pas pu être initialisé correctement.", a2014_3fam.Tag)
											Continue For
										ElseIf a2014_3Complement IsNot Nothing AndAlso (a2014_3Complement.NombreElement > Decimal.Zero And a2014_3Complement.TarifArticle Is Nothing) Then
											UserMessage.MessageCritical("Tarif non trouvé !", "Le tarif '{0}' n'a pas pu être initialisé correctement.", a2014_3Complement.Tag)
											Continue For
										End If
									ElseIf a2014_3 IsNot Nothing AndAlso (a2014_3.NombreElement > Decimal.Zero And a2014_3.TarifArticle Is Nothing) Then
										UserMessage.MessageCritical("Tarif non trouvé !", "Le tarif '{0}' n'a pas pu être initialisé correctement.", a2014_3.Tag)
										Continue For
									End If
								ElseIf a2014_3 IsNot Nothing AndAlso (a2014_3.NombreElement > Decimal.Zero And a2014_3.TarifArticle Is Nothing) Then
									UserMessage.MessageCritical("Tarif non trouvé !", "Le tarif '{0}' n'a pas pu être initialisé correctement.", a2014_3.Tag)
									Continue For
								End If
							End If

							' The rental and Cetomir lines are checked the same way. Only when
							' every check passes does the row go on to Validate and saving.
							If a2014_4 IsNot Nothing AndAlso (a2014_4.NombreElement > Decimal.Zero And a2014_4.TarifArticle Is Nothing) Then
								UserMessage.MessageCritical("Tarif non trouvé !", "Le tarif '{0}' n'a pas pu être initialisé correctement.", a2014_4.Tag)
								Continue For
							ElseIf a2014_cetomir IsNot Nothing AndAlso (a2014_cetomir.NombreElement > Decimal.Zero And a2014_cetomir.TarifArticle Is Nothing) Then
								UserMessage.MessageCritical("Tarif non trouvé !", "Le tarif '{0}' n'a pas pu être initialisé correctement.", a2014_cetomir.Tag)
								Continue For
							Else

								' Same order and all-or-nothing rule as in 2014, with Cetomir
								' added last.
								If a2014_1 IsNot Nothing AndAlso elt.BallmannExemptCotisationBase = False Then
									If a2014_1.Validate = False Then
										Continue For
									Else
										c.Articles.Add(a2014_1)
									End If
								End If

								If elt.SansPesee = False Then
									If a2014_2.Validate = False Then
										Continue For
									Else
										c.Articles.Add(a2014_2)
									End If
								End If

								If a2014_3 IsNot Nothing AndAlso a2014_3.TarifArticle IsNot Nothing Then
									If a2014_3.Validate = False Then
										Continue For
									Else
										c.Articles.Add(a2014_3)
									End If
								End If

								If a2014_3fam IsNot Nothing AndAlso a2014_3fam.TarifArticle IsNot Nothing Then
									If a2014_3fam.Validate = False Then
										Continue For
									Else
										c.Articles.Add(a2014_3fam)
									End If
								End If

								If a2014_3Complement IsNot Nothing AndAlso a2014_3Complement.TarifArticle IsNot Nothing Then
									If a2014_3Complement.Validate = False Then
										Continue For
									Else
										c.Articles.Add(a2014_3Complement)
									End If
								End If

								If a2014_4 IsNot Nothing AndAlso a2014_4.TarifArticle IsNot Nothing Then
									If a2014_4.Validate = False Then
										Continue For
									Else
										c.Articles.Add(a2014_4)
									End If
								End If

								If a2014_cetomir IsNot Nothing AndAlso a2014_cetomir.TarifArticle IsNot Nothing Then
									If a2014_cetomir.Validate = False Then
										Continue For
									Else
										c.Articles.Add(a2014_cetomir)
									End If
								End If

								' Totals are computed from the articles that passed Validate
								' before the order is saved.
								c.RecalculTotaux()

								If c.SaveToDatabase Then
									_Elements.RemoveAt(index)
									' Stepping back one lets Next land on the same position, which
									' now holds the row that followed the removed one. The scan
									' therefore goes on without restarting. For example, after
									' saving row 3 of 10, the next row examined is the former row
									' 4, now at position 3.
									index -= 1
								End If
							End If
						End If
					End If
				Next
			End If
		End Sub

#End Region '/Méthodes

	End Class
End Namespace
