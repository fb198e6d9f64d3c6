' Finds the herds to bill for one bimonthly milk-recording period and turns the rows the user
' keeps selected into saved orders, one order per herd. The grid layer reads the column layout
' from FieldsInfo and the rows from Data. It calls Rechercher to load rows into _Elements, lets
' the user select and edit them, then calls GenerateCommandes. FieldsInfo and GenerateCommandes
' both dispatch on the year to a 2016, 2017 or 2018 variant, so a year added to Annees needs a
' variant in each. Every saved order removes its row from _Elements, so rows that could not be
' billed stay on screen for another attempt.
Option Strict On
Option Infer On
Option Explicit On

Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Data

Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Belterex.DictionarySpecialized
Imports Lordaren.Elevage.UI
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.Extractions
Imports Lordaren.Facturation.Objets.Extractions.GaldeNia
Imports Lordaren.Elevage.Objets.GestionCheptel

Namespace Facturation.Process.Extractions.GaldeNia

    ''' <summary>
    ''' Only the override of InternalEstFacturationSpeciale is declared as an override here.
    ''' InternalOrganisme, InternalPrestation, EstFacturationSpeciale and HandleBaseFormEvents are
    ''' used without being declared in this class. The grid edits rows of _Elements in place, so the
    ''' generation methods bill the values the user changed or accepted, not a copy taken at search
    ''' time. All state shared between searching, selecting and generating lives in _Elements.
    ''' </summary>
    Public Class ControleLaitierGaldeNiaExtractor
        Inherits BaseExtractPrestation
        Implements ICommandeExtractor

#Region "Constructeurs"

        Public Sub New()
            ' Gives the base class the service object and the code "CONT_LAIT". The organism and
            ' service that every search and generation checks for Nothing are read afterwards
            ' through InternalOrganisme and InternalPrestation, not stored here.
            MyBase.New(Elevage.GaldeNiaGlobals.ServiceElevageSyroren, "CONT_LAIT")
        End Sub

#End Region

#Region "Attributs"

        ''' <summary>
        ''' Starts as an empty collection, so Data, the two counters, SelectNone and ClearData work
        ''' before the first search. Rechercher replaces the whole instance instead of refilling it.
        ''' A reference obtained earlier through Data therefore keeps pointing at the previous rows,
        ''' and callers must read Data again after each search.
        ''' </summary>
        Private _Elements As ControleLaitierGaldeNiaCollection = ControleLaitierGaldeNiaCollection.NewInstance()

#End Region

#Region "Proprietaires"

        ''' <summary>
        ''' Returns the live collection, not a copy. Edits the grid makes to its rows are exactly
        ''' what GenerateCommandes later reads, and rows removed after a successful save disappear
        ''' from this same object.
        ''' </summary>
        Public ReadOnly Property Data As Object Implements ICommandeExtractor.Data
            Get
                Return _Elements
            End Get
        End Property

        ''' <summary>
        ''' The collection computes this count itself through NombreTotalSelectionne. After a
        ''' generation pass it only counts the selected rows that were not saved, because saved rows
        ''' have been removed.
        ''' </summary>
        Public ReadOnly Property NombreSelectionne As Integer Implements ICommandeExtractor.NombreSelectionne
            Get
                Return _Elements.NombreTotalSelectionne
            End Get
        End Property

        ''' <summary>
        ''' Counts every loaded row, selected or not. It falls by one for each order saved during
        ''' generation, because the saved row is removed from _Elements.
        ''' </summary>
        Public ReadOnly Property NombreTotal As Integer Implements ICommandeExtractor.NombreTotal
            Get
                Return _Elements.Count
            End Get
        End Property

#End Region

#Region "Methodes"

        ''' <summary>
        ''' Builds the grid columns for the chosen year and period. The period matters because the
        ''' subsidy columns depend on EstFacturationSpeciale, and in 2018 the Cetomir columns depend
        ''' on whether the period is B5 or B6.
        ''' </summary>
        Public Function FieldsInfo(an As Annee, periode As String) As DataFieldInfoCollection Implements ICommandeExtractor.FieldsInfo
            ' A missing year gives no layout at all rather than an exception. Rechercher throws
            ' ArgumentNullException in the same situation.
            If an Is Nothing Then Return Nothing

            ' Compares the Annee object with plain integer constants. Any year other than the
            ' three listed, for example 2019, reaches Case Else and throws with the year's
            ' four-digit notation in the message, even if Annees were widened to include it.
            Select Case an
                Case 2016 : Return FieldInfo_2016(periode)
                Case 2017 : Return FieldInfo_2017(periode)
                Case 2018 : Return FieldInfo_2018(periode)
                Case Else
                    Throw New InvalidOperationException("L'année '{0}' n'est pas gérée pour la génération des colonnes de la grille.".ToFormatInvariant(an.Notation4Chiffres))
            End Select
        End Function

        ''' <summary>
        ''' No herd-category filter panel is requested for this extraction.
        ''' </summary>
        Public ReadOnly Property UseCategorieCheptelPanel As Boolean Implements ICommandeExtractor.UseCategorieCheptelPanel
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Asks the host to show the errors panel next to the grid.
        ''' </summary>
        Public ReadOnly Property ShowErrorsPanel As Boolean Implements ICommandeExtractor.ShowErrorsPanel
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Billing runs per two-month period. The period codes this class checks explicitly are
        ''' "00" and "B0", which Rechercher rejects, and "B5" and "B6", which change the 2018
        ''' Cetomir handling.
        ''' </summary>
        Public ReadOnly Property PeriodeFacturation As Objets.TypePeriodeFacturation Implements ICommandeExtractor.PeriodeFacturation
            Get
                Return Objets.TypePeriodeFacturation.Bimensuel
            End Get
        End Property

        ''' <summary>
        ''' Passes the base-class organism through. GenerateCommandes does nothing at all while it
        ''' is Nothing.
        ''' </summary>
        Public ReadOnly Property Organisme As Lordaren.InterServices.Objets.Organisme Implements ICommandeExtractor.Organisme
            Get
                Return InternalOrganisme
            End Get
        End Property

        ''' <summary>
        ''' Passes the base-class service through. Both Rechercher and GenerateCommandes return
        ''' silently while it is Nothing.
        ''' </summary>
        Public ReadOnly Property Prestation As Objets.Prestation Implements ICommandeExtractor.Prestation
            Get
                Return InternalPrestation
            End Get
        End Property

        Public ReadOnly Property Annees As AnneeCollection Implements ICommandeExtractor.Annees
            Get
                ' Gives the year range 2016 to 2018, the same years that FieldsInfo and
                ' GenerateCommandes dispatch on. Rechercher refuses any year this collection does
                ' not contain.
                Return Annee.GetAnnees(2016, 2018)
            End Get
        End Property

        ''' <summary>
        ''' Sets every row explicitly instead of only adding selections. A row that is locked
        ''' becomes unselected even if the user had ticked it. A row that is not locked becomes
        ''' selected even if the user had cleared it.
        ''' </summary>
        Public Sub SelectAll() Implements ICommandeExtractor.SelectAll
            For Each ctrl In _Elements
                ' Example: three rows with LockSelect False, True and False end up Selected True,
                ' False and True.
                ctrl.Selected = Not ctrl.LockSelect
            Next
        End Sub

        Public Sub SelectNone() Implements ICommandeExtractor.SelectNone
            ' Delegates to the collection. Locked rows are not given special treatment here, as
            ' far as this class is concerned.
            _Elements.SelectNone()
        End Sub

        ''' <summary>
        ''' Validates the year and period, warns and asks for confirmation in a special billing
        ''' period, then replaces _Elements with freshly loaded rows. Department, maximum count and
        ''' period dates are passed to the collection loader. The four membership flags are accepted
        ''' for the interface but are not used by this implementation.
        ''' </summary>
        Public Sub Rechercher(an As Annee, periode As String, departement As Departement, nbMax As Integer, adhHcp As Boolean, adhCpl As Boolean, adhCpv As Boolean, adhCplv As Boolean) Implements ICommandeExtractor.Rechercher
            ' Without a service there is nothing to search for, so the method returns without a
            ' message and keeps the previous rows.
            If InternalPrestation Is Nothing Then Return

            ' Checked before the period because EstFacturationSpeciale and the period-date helpers
            ' all need a year object.
            If an Is Nothing Then Throw New ArgumentNullException(NameOf(an))

            ' Computed once and reused for the warning dialog and passed to the loader. The loader
            ' can then prepare the subsidy fields that FieldsInfo shows only in that case.
            Dim facturationSpeciale As Boolean = EstFacturationSpeciale(an, periode)

            ' Rejects an empty period and the codes "00" and "B0", each with a blocking message,
            ' and leaves _Elements unchanged. The non-short-circuit Or is harmless here because
            ' comparing a Nothing string to a literal does not throw in Visual Basic.
            If String.IsNullOrEmpty(periode) Or periode = "00" Or periode = "B0" Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Période non valide", "L'extraction n'est pas permise pour la période ('{0}') sélectionnée.", periode)
                Return
            End If

            ' Only years inside Annees are searched. A year outside 2016 to 2018 is refused here
            ' with a message instead of failing later in FieldsInfo or GenerateCommandes.
            If Not Annees.Contains(an) Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Année non valide", "L'extraction n'est pas permise pour l'année {0}.", an.Notation4Chiffres)
                Return
            End If

            ' The first and last day of the period bound the search. The last day also serves as
            ' the reference date for counting the eligible lists below.
            Dim dateDebutPeriode As Date = an.DonnePremierJourPeriode(periode)
            Dim dateFinPeriode As Date = an.DonneDernierJourPeriode(periode)

            ' In a special billing period the user is shown how many herds are on each of the two
            ' subsidy lists before searching, and can stop if those lists are not up to date.
            If facturationSpeciale Then
                Dim nbElevageSubvPlaine As Integer = 0
                Dim nbElevageSubvMontagne As Integer = 0

                ' Loads the complements of type "FACL_FAM_P" for this service valid at the period
                ' end. A loader that returns Nothing leaves the count at zero instead of failing.
                Dim lstComplements As ComplementCheptelCollection = ComplementCheptelCollection.Load(TypeComplementCheptel.Load("FACL_FAM_P", Elevage.GaldeNiaGlobals.ServiceElevageSyroren), dateFinPeriode)
                If lstComplements IsNot Nothing Then
                    nbElevageSubvPlaine = lstComplements.Count
                End If
                ' Same count for the "FACL_FAM_M" type. The variable is reused, so the first list
                ' is no longer referenced once this line runs.
                lstComplements = ComplementCheptelCollection.Load(TypeComplementCheptel.Load("FACL_FAM_M", Elevage.GaldeNiaGlobals.ServiceElevageSyroren), dateFinPeriode)
                If lstComplements IsNot Nothing Then
                    nbElevageSubvMontagne = lstComplements.Count
                End If
                ' The lists are only used for their counts, so the reference is dropped before the
                ' dialogs are shown.
                lstComplements = Nothing

                ' The period code and the two counts fill placeholders {0}, {1} and {2}. For
                ' example, period "B3" with 12 and 4 herds gives lines reading 12 in the first
                ' list and 4 in the second.
                UserMessage.MessageWarning("ATTENTION : Facturation subvention FAM",
                                           "Le bimestre ('{0}') sélectionné est défini pour la réalisation de la facturation des subventions France Agrimer sur le conseil." + Environment.NewLine +
                                           Environment.NewLine +
                                           "Assurez-vous d'avoir correctement mis à jour la liste des élevages subventionnables, sinon la subvention ne sera pas appliquée correctement." + Environment.NewLine +
                                           Environment.NewLine +
                                           "Pour cette facturation, on dispose actuellement de : " + Environment.NewLine +
                                           "- {1} élevage(s) subventionnable(s) dans le liste 'Plaine'." + Environment.NewLine +
                                           "- {2} élevage(s) subventionnable(s) dans la liste 'Montagne'.",
                                           periode,
                                           nbElevageSubvPlaine,
                                           nbElevageSubvMontagne)

                ' Any answer other than Yes, including closing the dialog, stops the search and
                ' keeps the previous rows in _Elements.
                If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Facturation subvention FAM", "Voulez-vous poursuivre la recherche des éléments à facturer ?") <> UserMessageResponse.Yes Then
                    Return
                End If
            End If

            ' Replaces the collection wholesale, so selections and edits on the previous rows are
            ' discarded. HandleBaseFormEvents is passed as a callback for the loader to raise form
            ' events through the base class while it works.
            _Elements = ControleLaitierGaldeNiaCollection.Load(an,
                             InternalPrestation,
                             departement,
                             nbMax,
                             periode,
                             dateDebutPeriode,
                             dateFinPeriode,
                             facturationSpeciale,
                             AddressOf HandleBaseFormEvents)
        End Sub

        ''' <summary>
        ''' Empties the current collection in place. Because the instance is kept, a reference
        ''' obtained through Data sees the cleared state too.
        ''' </summary>
        Public Sub ClearData() Implements ICommandeExtractor.ClearData
            _Elements.Clear()
        End Sub

        ''' <summary>
        ''' Bills the selected rows of the current search. The year and period must be the ones used
        ''' for Rechercher, because they are stamped on each order and decide which tariffs and
        ''' rules apply.
        ''' </summary>
        Public Sub GenerateCommandes(an As Annee, periode As String) Implements ICommandeExtractor.GenerateCommandes
            ' Missing organism, service or year makes the call a silent no-op, unlike FieldsInfo
            ' which throws for an unsupported year.
            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return

            ' Same year dispatch as FieldsInfo. Each variant repeats the guards and its own year
            ' check, so calling a variant directly with the wrong year also does nothing.
            Select Case an
                Case 2016 : GenerateCommandes_2016(an, periode)
                Case 2017 : GenerateCommandes_2017(an, periode)
                Case 2018 : GenerateCommandes_2018(an, periode)
                Case Else
                    Throw New InvalidOperationException("L'année '{0}' n'est pas gérée pour la génération des prestations.".ToFormatInvariant(an.Notation4Chiffres))
            End Select
        End Sub

#Region "2016"

        ''' <summary>
        ''' Grid layout for 2016. Combo lists are built first because the billed protocol, billed
        ''' advice and billed subsidy columns edit enum values through them instead of free text.
        ''' </summary>
        Private Function FieldInfo_2016(periode As String) As DataFieldInfoCollection

            Dim lstColonnes As New DataFieldInfoCollection

            Dim lstTypesProtocoles As New TypageProtocolePeseeCLComboItemCollection
            ' Protocol choices are ordered by their label (the dictionary value) so the combo
            ' reads alphabetically. Advice choices below keep the dictionary's own enumeration
            ' order.
            For Each kv In (From p In New TypeProtocolePeseeCLDictionary(New Annee(2016)) Order By p.Value)
                lstTypesProtocoles.Add(kv.Key, kv.Value)
            Next

            Dim lstTypesConseils As New TypageConseilCLComboItemCollection
            ' The dictionary is built for the given year, so the advice choices offered match that
            ' year's advice types. In 2016 these are the Elite, Pro, Mini and none families
            ' handled by GenerateCommandes_2016.
            For Each kv In New TypeConseilCLDictionary(New Annee(2016))
                lstTypesConseils.Add(kv.Key, kv.Value)
            Next

            Dim lstSubventionsFam As New TypeSubventionFamComboItemCollection
            ' The subsidy choices include "?" for an undetermined subsidy. PlaineMontagne
            ' is not offered here, although order generation handles it.
            lstSubventionsFam.Add(TypeSubventionFam.NonDefini, "?")
            lstSubventionsFam.Add(TypeSubventionFam.Aucun, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Aucun))
            lstSubventionsFam.Add(TypeSubventionFam.Plaine, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Plaine))
            lstSubventionsFam.Add(TypeSubventionFam.Montagne, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Montagne))

            ' Uses the same rule as Rechercher and GenerateCommandes, so the subsidy columns
            ' appear exactly when the generation code reads the subsidy field.
            Dim facturationSpeciale As Boolean = EstFacturationSpeciale(New Annee(2016), periode)

            ' Arguments run header, width, bound row property, two flags, sort mode, an optional
            ' colour style, then a visual type or a combo list. Every column is left unsorted.
            lstColonnes.Add("!", 24, "ErrorIcon", False, True, FieldSortMode.NotSorted, FieldVisualType.Icon)
            lstColonnes.Add("CL", 26, "NatureContratIcon", False, True, FieldSortMode.NotSorted, FieldVisualType.Icon)
            lstColonnes.Add("*", 20, "Selected", False, True, FieldSortMode.NotSorted, FieldVisualType.CheckBox)
            lstColonnes.Add("Type facture", 75, "LibelleTypeFacture", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Cheptel", 100, "NumeroCheptel", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nom", 150, "NomEleveur", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Commune", 100, "Commune", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Sect.", 45, "SecteurCl", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            ' In 2016 the pass dates use the Date visual type. The 2017 and 2018 layouts show the
            ' same properties as Text.
            lstColonnes.Add("Dt. 1", 63, "LibelleDatePassage1", False, False, FieldSortMode.NotSorted, FieldVisualType.Date)
            lstColonnes.Add("Nb. 1", 30, "LibelleNombreVPPassage1", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 1", 70, "LibelleProtocolePassage1", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Dt. 2", 63, "LibelleDatePassage2", False, False, FieldSortMode.NotSorted, FieldVisualType.Date)
            lstColonnes.Add("Nb. 2", 30, "LibelleNombreVPPassage2", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 2", 70, "LibelleProtocolePassage2", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Dt. 3", 63, "LibelleDatePassage3", False, False, FieldSortMode.NotSorted, FieldVisualType.Date)
            lstColonnes.Add("Nb. 3", 30, "LibelleNombreVPPassage3", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 3", 70, "LibelleProtocolePassage3", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb Moy.", 50, "LibelleNombreVachesMoyenne", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Protocole", 75, "LibelleTypeProtocoleCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb Cons.", 75, "LibelleNombreConseilCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Conseil", -1, "LibelleTypeConseilCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            ' The computed subsidy label is only meaningful in a special billing period, so the
            ' column exists only then. Its billed counterpart further down is gated the same way.
            If facturationSpeciale Then
                lstColonnes.Add("Subvention FAM", 170, "LibelleSubventionFAMCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            End If
            ' Shows the half-contribution flag, which generation uses to rewrite the observation
            ' on the billed-cows article.
            lstColonnes.Add("Prinono", -1, "PrinonoDemiCotisationBase", True, False, FieldSortMode.NotSorted, FieldVisualType.CheckBox)
            ' Columns from here carry a colour style. Cot. Base uses its own style, while the
            ' cows-and-protocol block and the advice block each share a style, visually grouping
            ' the values that become one article each.
            lstColonnes.Add("Cot. Base", -1, "LibelleNombreCotisationBase", False, False, FieldSortMode.NotSorted, FieldColorStyle.Quaternary, FieldVisualType.Numeric)
            lstColonnes.Add("Nb VL Fact.", -1, "LibelleNombreVachesFacturees", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, FieldVisualType.Numeric)
            ' Edited through the protocol combo. The chosen value is what GenerateCommandes_2016
            ' maps to a "VP_" tariff code, and a value it does not map drops the row unless it is
            ' billed without weighing.
            lstColonnes.Add("Prot. Fact.", -1, "TypeProtocolePeseeFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, lstTypesProtocoles)
            lstColonnes.Add("Sans Pesée", -1, "SansPesee", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, FieldVisualType.CheckBox)
            lstColonnes.Add("Nb Cons. Fact.", -1, "LibelleNombreConseilFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, FieldVisualType.Numeric)
            lstColonnes.Add("Conseil Fact.", -1, "TypeConseilFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, lstTypesConseils)
            ' Edited through the subsidy combo. Its value picks the advice and aid articles in the
            ' special period.
            If facturationSpeciale Then
                lstColonnes.Add("Subvention FAM Fact.", 170, "SubventionFAMFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, lstSubventionsFam)
            End If
            ' Only matters for robot protocols. Generation adds the "R_LOC_PR_R" article when both
            ' this flag and a robot protocol are set.
            lstColonnes.Add("Exempt Loc. Préleveur", -1, "ExemptLocationPreleveurRobot", False, False, FieldSortMode.NotSorted, FieldColorStyle.Tertiary, FieldVisualType.CheckBox)
            ' This header uses the Date visual type in 2016 although it is bound to a service
            ' label. The 2017 and 2018 layouts use Text for it.
            lstColonnes.Add("Serv. Cetomir", 80, "LibelleServiceCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Date)
            lstColonnes.Add("Ceto. Deb.", 63, "LibelleDateDebutCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Date)
            lstColonnes.Add("Ceto. Fin.", 63, "LibelleDateFinCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Date)
            lstColonnes.Add("Fer. Pil.", -1, "LibelleFermePiloteCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)

            ' Ticking this box makes generation add one "CETOMIR" unit per billed cow.
            lstColonnes.Add("Fact. Cetomir", -1, "AvecCetomir", False, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.CheckBox)
            ' The comment typed here becomes the order comment, unless a Plaine or Montagne
            ' subsidy path replaces it during generation.
            lstColonnes.Add("Observations", 400, "Commentaire", False, False, FieldSortMode.NotSorted, FieldColorStyle.Senary, FieldVisualType.Text)

            Return lstColonnes
        End Function

#End Region

#Region "2017"

        ''' <summary>
        ''' Grid layout for 2017. The columns are the same as in 2016 except that every date and
        ''' Cetomir label column uses the Text visual type. The advice combo is built from the 2017
        ''' dictionary, whose types GenerateCommandes_2017 maps to hourly advice packages.
        ''' </summary>
        Private Function FieldInfo_2017(periode As String) As DataFieldInfoCollection

            Dim lstColonnes As New DataFieldInfoCollection

            Dim lstTypesProtocoles As New TypageProtocolePeseeCLComboItemCollection
            For Each kv In (From p In New TypeProtocolePeseeCLDictionary(New Annee(2017)) Order By p.Value)
                lstTypesProtocoles.Add(kv.Key, kv.Value)
            Next

            Dim lstTypesConseils As New TypageConseilCLComboItemCollection
            For Each kv In New TypeConseilCLDictionary(New Annee(2017))
                lstTypesConseils.Add(kv.Key, kv.Value)
            Next

            ' The subsidy combo is built even when no special period applies. It is only attached
            ' to a column when facturationSpeciale is true.
            Dim lstSubventionsFam As New TypeSubventionFamComboItemCollection
            lstSubventionsFam.Add(TypeSubventionFam.NonDefini, "?")
            lstSubventionsFam.Add(TypeSubventionFam.Aucun, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Aucun))
            lstSubventionsFam.Add(TypeSubventionFam.Plaine, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Plaine))
            lstSubventionsFam.Add(TypeSubventionFam.Montagne, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Montagne))

            Dim facturationSpeciale As Boolean = EstFacturationSpeciale(New Annee(2017), periode)

            lstColonnes.Add("!", 24, "ErrorIcon", False, True, FieldSortMode.NotSorted, FieldVisualType.Icon)
            lstColonnes.Add("CL", 26, "NatureContratIcon", False, True, FieldSortMode.NotSorted, FieldVisualType.Icon)
            lstColonnes.Add("*", 20, "Selected", False, True, FieldSortMode.NotSorted, FieldVisualType.CheckBox)
            lstColonnes.Add("Type facture", 75, "LibelleTypeFacture", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Cheptel", 100, "NumeroCheptel", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nom", 150, "NomEleveur", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Commune", 100, "Commune", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Sect.", 45, "SecteurCl", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            ' Text rather than Date here, unlike the 2016 layout. The bound property is a label.
            lstColonnes.Add("Dt. 1", 63, "LibelleDatePassage1", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb. 1", 30, "LibelleNombreVPPassage1", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 1", 70, "LibelleProtocolePassage1", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Dt. 2", 63, "LibelleDatePassage2", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb. 2", 30, "LibelleNombreVPPassage2", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 2", 70, "LibelleProtocolePassage2", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Dt. 3", 63, "LibelleDatePassage3", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb. 3", 30, "LibelleNombreVPPassage3", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 3", 70, "LibelleProtocolePassage3", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb Moy.", 50, "LibelleNombreVachesMoyenne", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Protocole", 75, "LibelleTypeProtocoleCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb Cons.", 75, "LibelleNombreConseilCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Conseil", -1, "LibelleTypeConseilCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            If facturationSpeciale Then
                lstColonnes.Add("Subvention FAM", 170, "LibelleSubventionFAMCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            End If
            lstColonnes.Add("Prinono", -1, "PrinonoDemiCotisationBase", True, False, FieldSortMode.NotSorted, FieldVisualType.CheckBox)
            lstColonnes.Add("Cot. Base", -1, "LibelleNombreCotisationBase", False, False, FieldSortMode.NotSorted, FieldColorStyle.Quaternary, FieldVisualType.Numeric)
            lstColonnes.Add("Nb VL Fact.", -1, "LibelleNombreVachesFacturees", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, FieldVisualType.Numeric)
            lstColonnes.Add("Prot. Fact.", -1, "TypeProtocolePeseeFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, lstTypesProtocoles)
            lstColonnes.Add("Sans Pesée", -1, "SansPesee", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, FieldVisualType.CheckBox)
            lstColonnes.Add("Nb Cons. Fact.", -1, "LibelleNombreConseilFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, FieldVisualType.Numeric)
            lstColonnes.Add("Conseil Fact.", -1, "TypeConseilFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, lstTypesConseils)
            ' The billed subsidy column is shown in a special period. GenerateCommandes_2017 never
            ' reads the subsidy field, so edits made here do not change the 2017 orders.
            If facturationSpeciale Then
                lstColonnes.Add("Subvention FAM Fact.", 170, "SubventionFAMFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, lstSubventionsFam)
            End If
            ' Unlike 2018, this layout keeps the robot-exemption column because
            ' GenerateCommandes_2017 still bills the "R_LOC_PR_R" article.
            lstColonnes.Add("Exempt Loc. Préleveur", -1, "ExemptLocationPreleveurRobot", False, False, FieldSortMode.NotSorted, FieldColorStyle.Tertiary, FieldVisualType.CheckBox)
            lstColonnes.Add("Serv. Cetomir", 80, "LibelleServiceCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)
            lstColonnes.Add("Ceto. Deb.", 63, "LibelleDateDebutCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)
            lstColonnes.Add("Ceto. Fin.", 63, "LibelleDateFinCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)
            lstColonnes.Add("Fer. Pil.", -1, "LibelleFermePiloteCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)

            lstColonnes.Add("Fact. Cetomir", -1, "AvecCetomir", False, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.CheckBox)
            lstColonnes.Add("Observations", 400, "Commentaire", False, False, FieldSortMode.NotSorted, FieldColorStyle.Senary, FieldVisualType.Text)

            Return lstColonnes
        End Function

#End Region

#Region "2018"

        ''' <summary>
        ''' Grid layout for 2018. It has no robot-exemption column, since GenerateCommandes_2018
        ''' bills no such article, and it hides the Cetomir block for two periods.
        ''' </summary>
        Private Function FieldInfo_2018(periode As String) As DataFieldInfoCollection

            Dim lstColonnes As New DataFieldInfoCollection

            Dim lstTypesProtocoles As New TypageProtocolePeseeCLComboItemCollection
            For Each kv In (From p In New TypeProtocolePeseeCLDictionary(New Annee(2018)) Order By p.Value)
                lstTypesProtocoles.Add(kv.Key, kv.Value)
            Next

            Dim lstTypesConseils As New TypageConseilCLComboItemCollection
            For Each kv In New TypeConseilCLDictionary(New Annee(2018))
                lstTypesConseils.Add(kv.Key, kv.Value)
            Next

            Dim lstSubventionsFam As New TypeSubventionFamComboItemCollection
            lstSubventionsFam.Add(TypeSubventionFam.NonDefini, "?")
            lstSubventionsFam.Add(TypeSubventionFam.Aucun, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Aucun))
            lstSubventionsFam.Add(TypeSubventionFam.Plaine, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Plaine))
            lstSubventionsFam.Add(TypeSubventionFam.Montagne, TypeSubventionFamConverter.ToLibelle(TypeSubventionFam.Montagne))

            ' Reads the same rule as generation. A different period can therefore show or hide the
            ' subsidy columns even within one year.
            Dim facturationSpeciale As Boolean = EstFacturationSpeciale(New Annee(2018), periode)

            lstColonnes.Add("!", 24, "ErrorIcon", False, True, FieldSortMode.NotSorted, FieldVisualType.Icon)
            lstColonnes.Add("CL", 26, "NatureContratIcon", False, True, FieldSortMode.NotSorted, FieldVisualType.Icon)
            lstColonnes.Add("*", 20, "Selected", False, True, FieldSortMode.NotSorted, FieldVisualType.CheckBox)
            lstColonnes.Add("Type facture", 75, "LibelleTypeFacture", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Cheptel", 100, "NumeroCheptel", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nom", 150, "NomEleveur", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Commune", 100, "Commune", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Sect.", 45, "SecteurCl", True, True, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Dt. 1", 63, "LibelleDatePassage1", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb. 1", 30, "LibelleNombreVPPassage1", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 1", 70, "LibelleProtocolePassage1", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Dt. 2", 63, "LibelleDatePassage2", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb. 2", 30, "LibelleNombreVPPassage2", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 2", 70, "LibelleProtocolePassage2", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Dt. 3", 63, "LibelleDatePassage3", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb. 3", 30, "LibelleNombreVPPassage3", False, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Prot. 3", 70, "LibelleProtocolePassage3", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb Moy.", 50, "LibelleNombreVachesMoyenne", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Protocole", 75, "LibelleTypeProtocoleCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Nb Cons.", 75, "LibelleNombreConseilCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            lstColonnes.Add("Conseil", -1, "LibelleTypeConseilCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            If facturationSpeciale Then
                lstColonnes.Add("Subvention FAM", 170, "LibelleSubventionFAMCalcule", True, False, FieldSortMode.NotSorted, FieldVisualType.Text)
            End If
            lstColonnes.Add("Prinono", -1, "PrinonoDemiCotisationBase", True, False, FieldSortMode.NotSorted, FieldVisualType.CheckBox)
            lstColonnes.Add("Cot. Base", -1, "LibelleNombreCotisationBase", False, False, FieldSortMode.NotSorted, FieldColorStyle.Quaternary, FieldVisualType.Numeric)
            lstColonnes.Add("Nb VL Fact.", -1, "LibelleNombreVachesFacturees", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, FieldVisualType.Numeric)
            lstColonnes.Add("Prot. Fact.", -1, "TypeProtocolePeseeFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, lstTypesProtocoles)
            lstColonnes.Add("Sans Pesée", -1, "SansPesee", False, False, FieldSortMode.NotSorted, FieldColorStyle.Primary, FieldVisualType.CheckBox)
            lstColonnes.Add("Nb Cons. Fact.", -1, "LibelleNombreConseilFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, FieldVisualType.Numeric)
            lstColonnes.Add("Conseil Fact.", -1, "TypeConseilFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, lstTypesConseils)
            ' As in 2017, the 2018 generation code does not read the subsidy field, so this column
            ' is informational for billing.
            If facturationSpeciale Then
                lstColonnes.Add("Subvention FAM Fact.", 170, "SubventionFAMFacture", False, False, FieldSortMode.NotSorted, FieldColorStyle.Secondary, lstSubventionsFam)
            End If
            ' For periods "B5" and "B6" the five Cetomir columns are omitted.
            ' GenerateCommandes_2018 likewise adds no Cetomir article in those periods, whatever
            ' the row's AvecCetomir value.
            If periode <> "B5" And periode <> "B6" Then
                lstColonnes.Add("Serv. Cetomir", 80, "LibelleServiceCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)
                lstColonnes.Add("Ceto. Deb.", 63, "LibelleDateDebutCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)
                lstColonnes.Add("Ceto. Fin.", 63, "LibelleDateFinCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)
                lstColonnes.Add("Fer. Pil.", -1, "LibelleFermePiloteCetomir", True, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.Text)

                lstColonnes.Add("Fact. Cetomir", -1, "AvecCetomir", False, False, FieldSortMode.NotSorted, FieldColorStyle.Quinary, FieldVisualType.CheckBox)
            End If
            ' The observations column is always last, whatever the period or subsidy columns
            ' present.
            lstColonnes.Add("Observations", 400, "Commentaire", False, False, FieldSortMode.NotSorted, FieldColorStyle.Senary, FieldVisualType.Text)

            Return lstColonnes
        End Function

#End Region

        ''' <summary>
        ''' Answers False for every year and period. The subsidy branches in Rechercher, the layouts
        ''' and GenerateCommandes_2016 are reached only if the base class's EstFacturationSpeciale
        ''' decides otherwise on its own.
        ''' </summary>
        Protected Overrides Function InternalEstFacturationSpeciale(an As Annee, periode As String) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Builds and saves one order per eligible 2016 row. Each order carries a base
        ''' contribution, billed cows under a protocol tariff and billed advice, and, depending on
        ''' the row, subsidy, robot exemption and Cetomir articles. A row whose order is saved is
        ''' removed. Any rule failure or missing tariff skips that row only, leaving it in the grid.
        ''' </summary>
        Private Sub GenerateCommandes_2016(an As Annee, periode As String)
            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return

            ' Guards against being called for another year, because the protocol and advice
            ' mappings below are specific to 2016.
            If an <> 2016 Then Return

            ' Decides whether the subsidy field drives the advice articles. It is evaluated once
            ' for the whole pass, not per row.
            Dim facturationSpeciale As Boolean = EstFacturationSpeciale(an, periode)

            ' The upper bound is evaluated once, before rows start being removed. The check on the
            ' next line and the decrement after a save keep the index valid as the collection
            ' shrinks.
            For index = 0 To _Elements.Count - 1
                ' Stops once removals have made the index pass the last remaining row. Example:
                ' with 3 rows that all save, the count reaches 0 while the loop bound is still 2,
                ' and this exits.
                If index > _Elements.Count - 1 Then Exit For

                Dim item As ControleLaitierGaldeNia = _Elements(index)

                ' And binds tighter than Or, so the row must be selected, have a defined billed
                ' advice type, and either be billed without weighing or have a non-zero billed cow
                ' count with a defined protocol. Example: SansPesee with 0 cows passes, but
                ' weighing with 0 cows does not.
                If item.Selected And (Not item.SansPesee And item.NombreVachesFacturees <> Decimal.Zero And item.TypeProtocolePeseeFacture <> TypageProtocolePeseeCL.NonDefini Or item.SansPesee) And item.TypeConseilFacture <> TypageConseilCL.NonDefini Then
                    Dim cde As New Commande

                    ' The row's third party is used as a herd only for its herd number on the
                    ' order.
                    Dim cheptelTiers As Cheptel = TryCast(item.Tiers, Cheptel)

                    ' Orders for a past or future year are dated on that year's last day, and
                    ' orders for the current year are dated today. Every tariff below is loaded
                    ' for this date and the organism code, so the date decides the prices.
                    cde.DateValeur = If(New Annee(System.DateTime.Now) <> an, an.DernierJour, Date.Today)
                    cde.Annee = an
                    ' Pour cette extraction, l'année et la période de facturation
                    ' correspond à l'année et à la période du contrôle laitier.
                    cde.AnneeCL = an
                    ' The period code is stored with the year so the order records which recording
                    ' period it bills.
                    cde.MoisCL = periode
                    cde.Prestation = InternalPrestation
                    cde.NumeroTiers = cheptelTiers.NumeroCheptel
                    cde.SecteurCL = item.SecteurCL
                    cde.Organisme = InternalOrganisme
                    cde.TypeFacture = item.TypeFacture
                    cde.TypePaiement = String.Empty
                    cde.Commentaire = item.Commentaire
                    ' Groups every order of this extraction under one identifier built from "CL_"
                    ' and the year's four-digit notation.
                    cde.BonCommandeUid = "CL_" & cde.AnneeCL.Notation4Chiffres

                    ' All seven articles are created up front, so the checks below can test each
                    ' one uniformly. An article that gets no tariff is simply never added to the
                    ' order.
                    Dim cdeCotisationBase As New CdeArticle
                    Dim cdeVachesFacturees As New CdeArticle
                    Dim cdeConseilsFactures As New CdeArticle
                    Dim cdeSubventionPlaine As New CdeArticle
                    Dim cdeSubventionMontagne As New CdeArticle
                    Dim cdeLPR As New CdeArticle
                    Dim cdeCetomir As New CdeArticle

                    ' Exempt herds get no base-contribution tariff, so this article is skipped
                    ' later. Otherwise its quantity comes from the row's base-contribution count.
                    If Not item.PrinonoExemptCotisationBase Then
                        cdeCotisationBase.CodeCommande = -1
                        cdeCotisationBase.NombreElement = item.NombreCotisationBase
                        cdeCotisationBase.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "COT_BASE")
                        cdeCotisationBase.Tag = "COT_BASE"
                    End If

                    ' CodeCommande -1 is set on each article that may be billed, before it is
                    ' attached to an order that has not yet been saved.
                    cdeVachesFacturees.CodeCommande = -1
                    cdeVachesFacturees.NombreElement = item.NombreVachesFacturees
                    ' Observation starts as the row's list label, with the exemption suffix when
                    ' the herd is exempt from the base contribution.
                    cdeVachesFacturees.Observations = If(item.PrinonoExemptCotisationBase, item.LibelleListeControles & " - Cheptel exempt de cotisation", item.LibelleListeControles)
                    ' The half-contribution rule is applied second and rebuilds from the bare
                    ' label. Example: label "L" with both flags set ends as "L - Cheptel 1/2
                    ' cotisation", without the exemption suffix.
                    cdeVachesFacturees.Observations = If(item.PrinonoDemiCotisationBase, item.LibelleListeControles & " - Cheptel 1/2 cotisation", cdeVachesFacturees.Observations)

                    Dim cheptelLPRandARGRobot As Boolean = False

                    ' Maps the billed protocol to its "VP_" tariff code. The AR11, BR11, BR8 and
                    ' BR6 robot protocols also set the flag that allows the robot exemption
                    ' article.
                    Select Case item.TypeProtocolePeseeFacture
                        Case TypageProtocolePeseeCL.A11 : cdeVachesFacturees.Tag = "VP_A11"
                        Case TypageProtocolePeseeCL.A11Compteur : cdeVachesFacturees.Tag = "VP_A11_C"
                        Case TypageProtocolePeseeCL.AR11 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_AR11"
                        Case TypageProtocolePeseeCL.A9 : cdeVachesFacturees.Tag = "VP_A9"
                        Case TypageProtocolePeseeCL.AT11 : cdeVachesFacturees.Tag = "VP_AT11"
                        Case TypageProtocolePeseeCL.B11 : cdeVachesFacturees.Tag = "VP_B11"
                        Case TypageProtocolePeseeCL.BR11 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_BR11"
                        Case TypageProtocolePeseeCL.CZ11Compteur : cdeVachesFacturees.Tag = "VP_CZ11_C"
                        Case TypageProtocolePeseeCL.CZ11Lacto : cdeVachesFacturees.Tag = "VP_CZ11_L"
                        Case TypageProtocolePeseeCL.AZ11Lacto : cdeVachesFacturees.Tag = "VP_AZ11_L"
                        Case TypageProtocolePeseeCL.BR8 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_BR8"
                        Case TypageProtocolePeseeCL.BR6 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_BR6"
                        Case TypageProtocolePeseeCL.BZ11Compteur : cdeVachesFacturees.Tag = "VP_BZ11_C"
                        Case TypageProtocolePeseeCL.BZ11Lacto : cdeVachesFacturees.Tag = "VP_BZ11_L"
                        Case TypageProtocolePeseeCL.BZ9Lacto : cdeVachesFacturees.Tag = "VP_BZ9_L"
                        Case TypageProtocolePeseeCL.AZ11Lacto : cdeVachesFacturees.Tag = "VP_AZ11_L"
                        Case TypageProtocolePeseeCL.AZ9 : cdeVachesFacturees.Tag = "VP_AZ9"
                        Case TypageProtocolePeseeCL.A6TruTest : cdeVachesFacturees.Tag = "VP_A6_TT"
                        Case TypageProtocolePeseeCL.CZ6 : cdeVachesFacturees.Tag = "VP_CZ6"
                        Case TypageProtocolePeseeCL.CZ8 : cdeVachesFacturees.Tag = "VP_CZ8"

                        ' With a protocol that is not listed, a row that is weighed is dropped
                        ' here, before any tariff for advice is loaded.
                        Case Else
                            ' Pour le cas 'SansPesee', rien à faire.
                            If Not item.SansPesee Then
                                Continue For
                            End If
                    End Select
                    ' Loads the protocol tariff only when a code was chosen. A row billed without
                    ' weighing and with no listed protocol keeps no tariff, and its cows article
                    ' is not added to the order.
                    If cdeVachesFacturees.Tag IsNot Nothing Then cdeVachesFacturees.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", cdeVachesFacturees.Tag.ToString())

                    ' The advice quantity is the row's billed advice count. The family switch
                    ' below only attaches a tariff, or marks the article as not billed.
                    cdeConseilsFactures.CodeCommande = -1
                    cdeConseilsFactures.NombreElement = item.NombreConseilFacture

                    ' On the Plaine and Montagne paths the advice count has been checked to be
                    ' exactly one, so this article bills one subsidised advice.
                    cdeSubventionPlaine.CodeCommande = -1
                    cdeSubventionPlaine.NombreElement = item.NombreConseilFacture

                    ' Fixed at one unit: the aid article is billed once per order. On both subsidy
                    ' paths this slot carries the aid article, not a zone-specific advice.
                    cdeSubventionMontagne.CodeCommande = -1
                    cdeSubventionMontagne.NombreElement = Decimal.One

                    ' Folds the detailed advice type into its family before choosing tariffs.
                    ' Families other than Elite, Pro, Mini and none, including an unmapped result,
                    ' drop the row at Case Else.
                    Select Case TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(item.TypeConseilFacture)
                        Case TypageConseilCL.Elite

                            If facturationSpeciale Then
                                ' In the special billing period the subsidy choice decides which
                                ' articles are billed. Undetermined, out-of-spec and any other
                                ' value drop the herd without a message. Aucun bills the ordinary
                                ' advice article and needs at least one advice. Plaine and Montagne
                                ' need exactly one advice. They bill a subsidised advice article
                                ' plus a one-unit aid article instead of the ordinary advice
                                ' article, and they replace the order comment copied from the row.
                                Select Case item.SubventionFamFacture
                                    Case TypeSubventionFam.NonDefini
                                        ' Rien
                                        Continue For
                                    Case TypeSubventionFam.PlaineMontagne
                                        ' Rien
                                        Continue For
                                    Case TypeSubventionFam.Aucun
                                        ' Without subsidy an advice count of zero or less drops
                                        ' the row, so an advice article is never billed with no
                                        ' quantity.
                                        If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                                        cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_ELITE")
                                        cdeConseilsFactures.Tag = "CO_ELITE"
                                    Case TypeSubventionFam.Plaine
                                        ' Example: with 2 advices and Plaine chosen the row is
                                        ' dropped silently. The subsidised path bills exactly one
                                        ' advice plus one aid unit.
                                        If item.NombreConseilFacture <> Decimal.One Then Continue For

                                        ' The Plaine subsidy uses the "_FA1" advice code and the
                                        ' Montagne subsidy the "_FA3" code. The ordinary
                                        ' "CO_ELITE" article keeps no tariff on this path, so it
                                        ' is not added to the order.
                                        cdeSubventionPlaine.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_ELI_FA1")
                                        cdeSubventionPlaine.Tag = "CO_ELI_FA1"
                                        cdeSubventionMontagne.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
                                        cdeSubventionMontagne.Tag = "AIDE_FAM_P"
                                        ' Overwrites the row's typed comment. The order comment
                                        ' then identifies the subsidy zone instead.
                                        cde.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
                                    Case TypeSubventionFam.Montagne
                                        If item.NombreConseilFacture <> Decimal.One Then Continue For

                                        cdeSubventionPlaine.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_ELI_FA3")
                                        cdeSubventionPlaine.Tag = "CO_ELI_FA3"

                                        cdeSubventionMontagne.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
                                        cdeSubventionMontagne.Tag = "AIDE_FAM_M"
                                        cde.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
                                    Case Else
                                        Continue For
                                End Select
                            Else
                                If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                                cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_ELITE")
                                cdeConseilsFactures.Tag = "CO_ELITE"
                            End If

                        ' Same rules as the Elite family, with "CO_PRO" for ordinary advice and
                        ' "CO_PRO_FA1" or "CO_PRO_FA3" for subsidised advice.
                        Case TypageConseilCL.Pro

                            If facturationSpeciale Then
                                Select Case item.SubventionFamFacture
                                    Case TypeSubventionFam.NonDefini
                                        ' Rien
                                        Continue For
                                    Case TypeSubventionFam.PlaineMontagne
                                        ' Rien
                                        Continue For
                                    Case TypeSubventionFam.Aucun
                                        If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                                        cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_PRO")
                                        cdeConseilsFactures.Tag = "CO_PRO"
                                    Case TypeSubventionFam.Plaine
                                        If item.NombreConseilFacture <> Decimal.One Then Continue For

                                        cdeSubventionPlaine.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_PRO_FA1")
                                        cdeSubventionPlaine.Tag = "CO_PRO_FA1"
                                        cdeSubventionMontagne.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
                                        cdeSubventionMontagne.Tag = "AIDE_FAM_P"
                                        cde.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
                                    Case TypeSubventionFam.Montagne
                                        If item.NombreConseilFacture <> Decimal.One Then Continue For

                                        cdeSubventionPlaine.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_PRO_FA3")
                                        cdeSubventionPlaine.Tag = "CO_PRO_FA3"
                                        cdeSubventionMontagne.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
                                        cdeSubventionMontagne.Tag = "AIDE_FAM_M"
                                        cde.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
                                    Case Else
                                        Continue For
                                End Select
                            Else
                                If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                                cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_PRO")
                                cdeConseilsFactures.Tag = "CO_PRO"
                            End If

                        ' The Mini family bills "CO_MINI" for ordinary advice, but its subsidised
                        ' codes use the "CO_STD_" prefix rather than a "CO_MINI" one.
                        Case TypageConseilCL.Mini

                            If facturationSpeciale Then
                                Select Case item.SubventionFamFacture
                                    Case TypeSubventionFam.NonDefini
                                        ' Rien
                                        Continue For
                                    Case TypeSubventionFam.PlaineMontagne
                                        ' Rien
                                        Continue For
                                    Case TypeSubventionFam.Aucun
                                        If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                                        cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_MINI")
                                        cdeConseilsFactures.Tag = "CO_MINI"
                                    Case TypeSubventionFam.Plaine
                                        If item.NombreConseilFacture <> Decimal.One Then Continue For

                                        cdeSubventionPlaine.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_STD_FA1")
                                        cdeSubventionPlaine.Tag = "CO_STD_FA1"
                                        cdeSubventionMontagne.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "AIDE_FAM_P")
                                        cdeSubventionMontagne.Tag = "AIDE_FAM_P"
                                        cde.Commentaire = "Subventionné France Agrimer - Conseil 'Plaine'"
                                    Case TypeSubventionFam.Montagne
                                        If item.NombreConseilFacture <> Decimal.One Then Continue For

                                        cdeSubventionPlaine.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_STD_FA3")
                                        cdeSubventionPlaine.Tag = "CO_STD_FA3"
                                        cdeSubventionMontagne.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "AIDE_FAM_M")
                                        cdeSubventionMontagne.Tag = "AIDE_FAM_M"
                                        cde.Commentaire = "Subventionné France Agrimer - Conseil 'Montagne'"
                                    Case Else
                                        Continue For
                                End Select
                            Else
                                If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                                cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CO_MINI")
                                cdeConseilsFactures.Tag = "CO_MINI"
                            End If

                        ' No advice tariff is loaded for a herd without advice, so its advice
                        ' article is skipped when articles are added further down. In the special
                        ' period only an Aucun herd may be billed without advice; any other subsidy
                        ' value drops the herd.
                        Case TypageConseilCL.Aucun

                            If facturationSpeciale Then
                                If item.SubventionFamFacture <> TypeSubventionFam.Aucun Then
                                    Continue For
                                Else
                                    ' Marks the advice article as not billed. It also gets no
                                    ' tariff, so it is never added.
                                    cdeConseilsFactures.Selected = False
                                End If
                            Else
                                cdeConseilsFactures.Selected = False
                            End If

                        Case Else
                            ' Any other family, or an unmapped advice type, drops the row without
                            ' a message.
                            Continue For
                    End Select

                    ' The robot exemption article is billed only when both the robot protocol and
                    ' the row flag are set. The flag alone on a non-robot protocol adds nothing.
                    If cheptelLPRandARGRobot AndAlso item.ExemptLocationPreleveurRobot Then
                        cdeLPR.CodeCommande = -1
                        cdeLPR.NombreElement = Decimal.One
                        cdeLPR.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "R_LOC_PR_R")
                        cdeLPR.Tag = "R_LOC_PR_R"
                    End If

                    ' Ajout d'un article 'Cetomir' pour chaque vache facturée
                    ' si l'élève doit utiliser le service de transmission des données du contrôle laitier.
                    If item.AvecCetomir Then
                        ' Its quantity follows the billed cow count, so a row with 0 billed cows
                        ' gets a 0-unit Cetomir article if it has a tariff.
                        cdeCetomir.CodeCommande = -1
                        cdeCetomir.NombreElement = item.NombreVachesFacturees
                        cdeCetomir.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CETOMIR")
                        cdeCetomir.Tag = "CETOMIR"
                    End If

                    ' First tariff gate: the first article with a positive quantity and no tariff
                    ' shows a blocking message naming its tariff code and skips this row. The row
                    ' is not saved and stays in the grid. The order of the checks only decides
                    ' which message appears.
                    If cdeCotisationBase IsNot Nothing AndAlso (cdeCotisationBase.NombreElement > Decimal.Zero And cdeCotisationBase.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeCotisationBase.Tag)
                        Continue For
                    ElseIf cdeVachesFacturees IsNot Nothing AndAlso (cdeVachesFacturees.NombreElement > Decimal.Zero And cdeVachesFacturees.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeVachesFacturees.Tag)
                        Continue For
                    ElseIf facturationSpeciale Then
                        ' For Montagne and Plaine the subsidy articles are checked instead of the
                        ' ordinary advice article, which those paths leave without a tariff.
                        If item.SubventionFamFacture = TypeSubventionFam.Montagne Or item.SubventionFamFacture = TypeSubventionFam.Plaine Then
                            ' Both subsidy articles have a quantity of one here, so a missing
                            ' tariff for either the subsidised advice code or the aid code stops
                            ' the row.
                            If cdeSubventionPlaine IsNot Nothing AndAlso (cdeSubventionPlaine.NombreElement > Decimal.Zero And cdeSubventionPlaine.TarifArticle Is Nothing) Then
                                UserMessage.MessageCritical("Tarif non trouvé !",
                                                            "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                            cdeSubventionPlaine.Tag)
                                Continue For
                            ElseIf cdeSubventionMontagne IsNot Nothing AndAlso (cdeSubventionMontagne.NombreElement > Decimal.Zero And cdeSubventionMontagne.TarifArticle Is Nothing) Then
                                UserMessage.MessageCritical("Tarif non trouvé !",
                                                            "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                            cdeSubventionMontagne.Tag)
                                Continue For
                            End If
                        Else
                            If cdeConseilsFactures IsNot Nothing AndAlso (cdeConseilsFactures.NombreElement > Decimal.Zero And cdeConseilsFactures.TarifArticle Is Nothing) Then
                                UserMessage.MessageCritical("Tarif non trouvé !",
                                                            "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                            cdeConseilsFactures.Tag)
                                Continue For
                            End If
                        End If
                    Else
                        ' Outside the special period only the ordinary advice tariff needs
                        ' checking. The subsidy articles keep no tariff and quantities the add
                        ' step does not use.
                        If cdeConseilsFactures IsNot Nothing AndAlso (cdeConseilsFactures.NombreElement > Decimal.Zero And cdeConseilsFactures.TarifArticle Is Nothing) Then
                            UserMessage.MessageCritical("Tarif non trouvé !",
                                                        "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                        cdeConseilsFactures.Tag)
                            Continue For
                        End If
                    End If

                    ' Second tariff gate, run only when the first gate found nothing missing, for
                    ' the robot exemption and Cetomir articles.
                    If cdeLPR IsNot Nothing AndAlso (cdeLPR.NombreElement > Decimal.Zero And cdeLPR.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeLPR.Tag)
                        Continue For
                    ElseIf cdeCetomir IsNot Nothing AndAlso (cdeCetomir.NombreElement > Decimal.Zero And cdeCetomir.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeCetomir.Tag)
                        Continue For
                    Else
                        ' Add step: each article that has a tariff must pass Validate before it is
                        ' added. The first failure abandons the whole order for this row, so
                        ' nothing is saved with only some of its articles.
                        If cdeCotisationBase IsNot Nothing AndAlso cdeCotisationBase.TarifArticle IsNot Nothing Then
                            If cdeCotisationBase.Validate Then
                                cde.Articles.Add(cdeCotisationBase)
                            Else
                                Continue For
                            End If
                        End If
                        ' The cows article is added only for weighed rows. Its tariff was already
                        ' guaranteed by the first gate when the quantity is positive.
                        If Not item.SansPesee Then
                            If cdeVachesFacturees.Validate Then
                                cde.Articles.Add(cdeVachesFacturees)
                            Else
                                Continue For
                            End If
                        End If
                        ' The advice article is added only when a family tariff was loaded. That
                        ' excludes the none family and the Plaine and Montagne paths, where the
                        ' subsidy articles bill the advice instead.
                        If cdeConseilsFactures IsNot Nothing AndAlso cdeConseilsFactures.TarifArticle IsNot Nothing Then
                            If cdeConseilsFactures.Validate Then
                                cde.Articles.Add(cdeConseilsFactures)
                            Else
                                Continue For
                            End If
                        End If
                        ' Holds the subsidised advice article on both subsidy paths. It has a
                        ' tariff only on those paths.
                        If cdeSubventionPlaine IsNot Nothing AndAlso cdeSubventionPlaine.TarifArticle IsNot Nothing Then
                            If cdeSubventionPlaine.Validate Then
                                cde.Articles.Add(cdeSubventionPlaine)
                            Else
                                Continue For
                            End If
                        End If
                        ' Holds the one-unit aid article, "AIDE_FAM_P" or "AIDE_FAM_M", and has a
                        ' tariff only on the subsidy paths.
                        If cdeSubventionMontagne IsNot Nothing AndAlso cdeSubventionMontagne.TarifArticle IsNot Nothing Then
                            If cdeSubventionMontagne.Validate Then
                                cde.Articles.Add(cdeSubventionMontagne)
                            Else
                                Continue For
                            End If
                        End If
                        ' Present only for robot protocols with the exemption flag, per the
                        ' earlier test.
                        If cdeLPR IsNot Nothing AndAlso cdeLPR.TarifArticle IsNot Nothing Then
                            If cdeLPR.Validate Then
                                cde.Articles.Add(cdeLPR)
                            Else
                                Continue For
                            End If
                        End If
                        If cdeCetomir IsNot Nothing AndAlso cdeCetomir.TarifArticle IsNot Nothing Then
                            If cdeCetomir.Validate Then
                                cde.Articles.Add(cdeCetomir)
                            Else
                                Continue For
                            End If
                        End If

                        ' Totals are recomputed from the articles just added, before saving.
                        cde.RecalculTotaux()

                        ' Only a successful save removes the row. A failed save leaves it in place
                        ' so the user can retry without searching again.
                        If cde.SaveToDatabase Then
                            _Elements.RemoveAt(index)
                            ' Removing shifts the next row into the current position. The
                            ' decrement makes the loop's increment land on that same position.
                            ' Example: after saving index 0 the index becomes -1 and then 0, which
                            ' now holds the former second row.
                            index -= 1
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds and saves one order per eligible 2017 row. It follows the same flow, gates and
        ''' removal rule as 2016, but without subsidy articles: advice is billed as hourly packages,
        ''' and the order identifier depends on the value date.
        ''' </summary>
        Private Sub GenerateCommandes_2017(an As Annee, periode As String)
            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return

            ' Restricts the method to 2017, whose protocol list adds AR6, AR8, AT6, AT9, B6, B8
            ' and BZ6 to the 2016 codes.
            If an <> 2017 Then Return

            ' Same shrinking-collection loop as in 2016: the bound is fixed at the start, and
            ' removals are compensated by the guard and the decrement after a save.
            For index = 0 To _Elements.Count - 1
                If index > _Elements.Count - 1 Then Exit For

                Dim item As ControleLaitierGaldeNia = _Elements(index)

                ' Same eligibility rule as 2016. The row is selected, its advice type is defined,
                ' and it is either billed without weighing or has non-zero cows under a defined
                ' protocol.
                If item.Selected And (Not item.SansPesee And item.NombreVachesFacturees <> Decimal.Zero And item.TypeProtocolePeseeFacture <> TypageProtocolePeseeCL.NonDefini Or item.SansPesee) And item.TypeConseilFacture <> TypageConseilCL.NonDefini Then
                    Dim cde As New Commande

                    Dim cheptelTiers As Cheptel = TryCast(item.Tiers, Cheptel)

                    cde.DateValeur = If(New Annee(System.DateTime.Now) <> an, an.DernierJour, Date.Today)
                    cde.Annee = an
                    ' Pour cette extraction, l'année et la période de facturation
                    ' correspond à l'année et à la période du contrôle laitier.
                    cde.AnneeCL = an
                    cde.MoisCL = periode
                    cde.Prestation = InternalPrestation
                    cde.NumeroTiers = cheptelTiers.NumeroCheptel
                    cde.SecteurCL = item.SecteurCL
                    cde.Organisme = InternalOrganisme
                    cde.TypeFacture = item.TypeFacture
                    cde.TypePaiement = String.Empty
                    cde.Commentaire = item.Commentaire
                    cde.BonCommandeUid = "CL_" & cde.AnneeCL.Notation4Chiffres
                    ' Orders dated on or after the cutoff built here get "_Fin" appended to the
                    ' identifier. Rows billed before and after that date are therefore grouped
                    ' under two different identifiers within the same year.
                    If cde.DateValeur >= New DateTime(2017, 10, 1) Then
                        cde.BonCommandeUid += "_Fin"
                    End If

                    Dim cdeCotisationBase As New CdeArticle
                    Dim cdeVachesFacturees As New CdeArticle
                    Dim cdeConseilsFactures As New CdeArticle
                    Dim cdeLPR As New CdeArticle
                    Dim cdeCetomir As New CdeArticle

                    If Not item.PrinonoExemptCotisationBase Then
                        cdeCotisationBase.CodeCommande = -1
                        cdeCotisationBase.NombreElement = item.NombreCotisationBase
                        cdeCotisationBase.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "COT_BASE")
                        cdeCotisationBase.Tag = "COT_BASE"
                    End If

                    cdeVachesFacturees.CodeCommande = -1
                    cdeVachesFacturees.NombreElement = item.NombreVachesFacturees
                    cdeVachesFacturees.Observations = If(item.PrinonoExemptCotisationBase, item.LibelleListeControles & " - Cheptel exempt de cotisation", item.LibelleListeControles)
                    cdeVachesFacturees.Observations = If(item.PrinonoDemiCotisationBase, item.LibelleListeControles & " - Cheptel 1/2 cotisation", cdeVachesFacturees.Observations)

                    Dim cheptelLPRandARGRobot As Boolean = False

                    ' Compared with 2016, AR6 and AR8 join the robot protocols that allow the
                    ' exemption article, alongside AR11, BR11, BR8 and BR6.
                    Select Case item.TypeProtocolePeseeFacture
                        Case TypageProtocolePeseeCL.A11 : cdeVachesFacturees.Tag = "VP_A11"
                        Case TypageProtocolePeseeCL.A11Compteur : cdeVachesFacturees.Tag = "VP_A11_C"
                        Case TypageProtocolePeseeCL.AR6 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_AR6"
                        Case TypageProtocolePeseeCL.AR8 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_AR8"
                        Case TypageProtocolePeseeCL.AR11 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_AR11"
                        Case TypageProtocolePeseeCL.A9 : cdeVachesFacturees.Tag = "VP_A9"
                        Case TypageProtocolePeseeCL.AT11 : cdeVachesFacturees.Tag = "VP_AT11"
                        Case TypageProtocolePeseeCL.B11 : cdeVachesFacturees.Tag = "VP_B11"
                        Case TypageProtocolePeseeCL.BR11 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_BR11"
                        Case TypageProtocolePeseeCL.CZ11Compteur : cdeVachesFacturees.Tag = "VP_CZ11_C"
                        Case TypageProtocolePeseeCL.CZ11Lacto : cdeVachesFacturees.Tag = "VP_CZ11_L"
                        Case TypageProtocolePeseeCL.BR8 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_BR8"
                        Case TypageProtocolePeseeCL.BR6 : cheptelLPRandARGRobot = True : cdeVachesFacturees.Tag = "VP_BR6"
                        Case TypageProtocolePeseeCL.BZ11Compteur : cdeVachesFacturees.Tag = "VP_BZ11_C"
                        Case TypageProtocolePeseeCL.BZ11Lacto : cdeVachesFacturees.Tag = "VP_BZ11_L"
                        Case TypageProtocolePeseeCL.BZ9Lacto : cdeVachesFacturees.Tag = "VP_BZ9_L"
                        Case TypageProtocolePeseeCL.AZ11Lacto : cdeVachesFacturees.Tag = "VP_AZ11_L"
                        Case TypageProtocolePeseeCL.AZ9 : cdeVachesFacturees.Tag = "VP_AZ9"
                        Case TypageProtocolePeseeCL.A6TruTest : cdeVachesFacturees.Tag = "VP_A6_TT"
                        Case TypageProtocolePeseeCL.CZ6 : cdeVachesFacturees.Tag = "VP_CZ6"
                        Case TypageProtocolePeseeCL.CZ8 : cdeVachesFacturees.Tag = "VP_CZ8"
                        Case TypageProtocolePeseeCL.AT6 : cdeVachesFacturees.Tag = "VP_AT6"
                        Case TypageProtocolePeseeCL.AT9 : cdeVachesFacturees.Tag = "VP_AT9"
                        Case TypageProtocolePeseeCL.B6 : cdeVachesFacturees.Tag = "VP_B6"
                        Case TypageProtocolePeseeCL.B8 : cdeVachesFacturees.Tag = "VP_B8"
                        Case TypageProtocolePeseeCL.BZ6 : cdeVachesFacturees.Tag = "VP_BZ6"

                        Case Else
                            ' Pour le cas 'SansPesee', rien à faire.
                            If Not item.SansPesee Then
                                Continue For
                            End If
                    End Select
                    ' As in 2016, a row billed without weighing and with no listed protocol keeps
                    ' no cows tariff, and its cows article is never added.
                    If cdeVachesFacturees.Tag IsNot Nothing Then cdeVachesFacturees.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", cdeVachesFacturees.Tag.ToString())

                    cdeConseilsFactures.CodeCommande = -1
                    cdeConseilsFactures.NombreElement = item.NombreConseilFacture

                    ' In 2017 the family is one of five hourly packages or none. Each package
                    ' needs a positive advice count and maps to its "CONS_" tariff code.
                    Select Case TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(item.TypeConseilFacture)
                        ' Example: Forfait15H with 1 advice bills one "CONS_15H" unit, while the
                        ' same family with 0 advices drops the row.
                        Case TypageConseilCL.Forfait15H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_15H")
                            cdeConseilsFactures.Tag = "CONS_15H"
                        Case TypageConseilCL.Forfait20H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_20H")
                            cdeConseilsFactures.Tag = "CONS_20H"
                        Case TypageConseilCL.Forfait25H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_25H")
                            cdeConseilsFactures.Tag = "CONS_25H"
                        Case TypageConseilCL.Forfait30H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_30H")
                            cdeConseilsFactures.Tag = "CONS_30H"
                        Case TypageConseilCL.Forfait35H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_35H")
                            cdeConseilsFactures.Tag = "CONS_35H"

                        ' No advice is billed. The article gets no tariff and is skipped in the
                        ' add step.
                        Case TypageConseilCL.Aucun
                            cdeConseilsFactures.Selected = False

                        ' Families not listed for 2017, such as the 2016 families or Forfait40H,
                        ' drop the row without a message.
                        Case Else
                            Continue For
                    End Select

                    If cheptelLPRandARGRobot AndAlso item.ExemptLocationPreleveurRobot Then
                        cdeLPR.CodeCommande = -1
                        cdeLPR.NombreElement = Decimal.One
                        cdeLPR.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "R_LOC_PR_R")
                        cdeLPR.Tag = "R_LOC_PR_R"
                    End If

                    ' Ajout d'un article 'Cetomir' pour chaque vache facturée
                    ' si l'élève doit utiliser le service de transmission des données du contrôle laitier.
                    If item.AvecCetomir Then
                        cdeCetomir.CodeCommande = -1
                        cdeCetomir.NombreElement = item.NombreVachesFacturees
                        cdeCetomir.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CETOMIR")
                        cdeCetomir.Tag = "CETOMIR"
                    End If

                    ' Single tariff gate covering all five articles in this year. The first one
                    ' with a positive quantity and no tariff shows its code and leaves the row
                    ' unbilled.
                    If cdeCotisationBase IsNot Nothing AndAlso (cdeCotisationBase.NombreElement > Decimal.Zero And cdeCotisationBase.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeCotisationBase.Tag)
                        Continue For
                    ElseIf cdeVachesFacturees IsNot Nothing AndAlso (cdeVachesFacturees.NombreElement > Decimal.Zero And cdeVachesFacturees.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeVachesFacturees.Tag)
                        Continue For
                    ElseIf cdeConseilsFactures IsNot Nothing AndAlso (cdeConseilsFactures.NombreElement > Decimal.Zero And cdeConseilsFactures.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeConseilsFactures.Tag)
                        Continue For
                    ElseIf cdeLPR IsNot Nothing AndAlso (cdeLPR.NombreElement > Decimal.Zero And cdeLPR.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeLPR.Tag)
                        Continue For
                    ElseIf cdeCetomir IsNot Nothing AndAlso (cdeCetomir.NombreElement > Decimal.Zero And cdeCetomir.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeCetomir.Tag)
                        Continue For
                    Else
                        ' Same all-or-nothing add step as 2016: each article with a tariff must
                        ' pass Validate, otherwise the row is skipped without saving.
                        If cdeCotisationBase IsNot Nothing AndAlso cdeCotisationBase.TarifArticle IsNot Nothing Then
                            If cdeCotisationBase.Validate Then
                                cde.Articles.Add(cdeCotisationBase)
                            Else
                                Continue For
                            End If
                        End If
                        If Not item.SansPesee Then
                            If cdeVachesFacturees.Validate Then
                                cde.Articles.Add(cdeVachesFacturees)
                            Else
                                Continue For
                            End If
                        End If
                        If cdeConseilsFactures IsNot Nothing AndAlso cdeConseilsFactures.TarifArticle IsNot Nothing Then
                            If cdeConseilsFactures.Validate Then
                                cde.Articles.Add(cdeConseilsFactures)
                            Else
                                Continue For
                            End If
                        End If
                        If cdeLPR IsNot Nothing AndAlso cdeLPR.TarifArticle IsNot Nothing Then
                            If cdeLPR.Validate Then
                                cde.Articles.Add(cdeLPR)
                            Else
                                Continue For
                            End If
                        End If
                        If cdeCetomir IsNot Nothing AndAlso cdeCetomir.TarifArticle IsNot Nothing Then
                            If cdeCetomir.Validate Then
                                cde.Articles.Add(cdeCetomir)
                            Else
                                Continue For
                            End If
                        End If

                        ' Totals are recomputed from the added articles before the save.
                        cde.RecalculTotaux()

                        ' A successful save removes the row and steps the index back. A failed
                        ' save keeps the row for another attempt.
                        If cde.SaveToDatabase Then
                            _Elements.RemoveAt(index)
                            index -= 1
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Builds and saves one order per eligible 2018 row. It has no robot exemption article and
        ''' no subsidy articles, and the Cetomir article is suppressed in periods B5 and B6. The
        ''' loop, gates and removal rule are the same as in the other years.
        ''' </summary>
        Private Sub GenerateCommandes_2018(an As Annee, periode As String)
            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return

            ' Restricts the method to 2018. Its protocol map adds A11Monotraite and no longer
            ' marks any protocol as a robot protocol.
            If an <> 2018 Then Return

            For index = 0 To _Elements.Count - 1
                If index > _Elements.Count - 1 Then Exit For

                Dim item As ControleLaitierGaldeNia = _Elements(index)

                If item.Selected And (Not item.SansPesee And item.NombreVachesFacturees <> Decimal.Zero And item.TypeProtocolePeseeFacture <> TypageProtocolePeseeCL.NonDefini Or item.SansPesee) And item.TypeConseilFacture <> TypageConseilCL.NonDefini Then
                    Dim cde As New Commande

                    Dim cheptelTiers As Cheptel = TryCast(item.Tiers, Cheptel)

                    cde.DateValeur = If(New Annee(System.DateTime.Now) <> an, an.DernierJour, Date.Today)
                    cde.Annee = an
                    ' Pour cette extraction, l'année et la période de facturation
                    ' correspond à l'année et à la période du contrôle laitier.
                    cde.AnneeCL = an
                    cde.MoisCL = periode
                    cde.Prestation = InternalPrestation
                    cde.NumeroTiers = cheptelTiers.NumeroCheptel
                    cde.SecteurCL = item.SecteurCL
                    cde.Organisme = InternalOrganisme
                    cde.TypeFacture = item.TypeFacture
                    cde.TypePaiement = String.Empty
                    cde.Commentaire = item.Commentaire
                    ' Unlike 2017, the identifier has no date-dependent suffix, so all 2018 orders
                    ' share one identifier per year.
                    cde.BonCommandeUid = "CL_" & cde.AnneeCL.Notation4Chiffres

                    ' Only four articles exist in 2018, so the gates and the add step below cover
                    ' only these four.
                    Dim cdeCotisationBase As New CdeArticle
                    Dim cdeVachesFacturees As New CdeArticle
                    Dim cdeConseilsFactures As New CdeArticle
                    Dim cdeCetomir As New CdeArticle

                    If Not item.PrinonoExemptCotisationBase Then
                        cdeCotisationBase.CodeCommande = -1
                        cdeCotisationBase.NombreElement = item.NombreCotisationBase
                        cdeCotisationBase.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "COT_BASE")
                        cdeCotisationBase.Tag = "COT_BASE"
                    End If

                    cdeVachesFacturees.CodeCommande = -1
                    cdeVachesFacturees.NombreElement = item.NombreVachesFacturees
                    cdeVachesFacturees.Observations = If(item.PrinonoExemptCotisationBase, item.LibelleListeControles & " - Cheptel exempt de cotisation", item.LibelleListeControles)
                    cdeVachesFacturees.Observations = If(item.PrinonoDemiCotisationBase, item.LibelleListeControles & " - Cheptel 1/2 cotisation", cdeVachesFacturees.Observations)

                    ' Each listed protocol only chooses its "VP_" tariff code here. Nothing in
                    ' 2018 depends on whether the protocol is a robot one.
                    Select Case item.TypeProtocolePeseeFacture
                        Case TypageProtocolePeseeCL.A11 : cdeVachesFacturees.Tag = "VP_A11"
                        Case TypageProtocolePeseeCL.A11Compteur : cdeVachesFacturees.Tag = "VP_A11_C"
                        Case TypageProtocolePeseeCL.A11Monotraite : cdeVachesFacturees.Tag = "VP_A11_M"
                        Case TypageProtocolePeseeCL.AR6 : cdeVachesFacturees.Tag = "VP_AR6"
                        Case TypageProtocolePeseeCL.AR8 : cdeVachesFacturees.Tag = "VP_AR8"
                        Case TypageProtocolePeseeCL.AR11 : cdeVachesFacturees.Tag = "VP_AR11"
                        Case TypageProtocolePeseeCL.A9 : cdeVachesFacturees.Tag = "VP_A9"
                        Case TypageProtocolePeseeCL.AT11 : cdeVachesFacturees.Tag = "VP_AT11"
                        Case TypageProtocolePeseeCL.B11 : cdeVachesFacturees.Tag = "VP_B11"
                        Case TypageProtocolePeseeCL.BR11 : cdeVachesFacturees.Tag = "VP_BR11"
                        Case TypageProtocolePeseeCL.CZ11Compteur : cdeVachesFacturees.Tag = "VP_CZ11_C"
                        Case TypageProtocolePeseeCL.CZ11Lacto : cdeVachesFacturees.Tag = "VP_CZ11_L"
                        Case TypageProtocolePeseeCL.BR8 : cdeVachesFacturees.Tag = "VP_BR8"
                        Case TypageProtocolePeseeCL.BR6 : cdeVachesFacturees.Tag = "VP_BR6"
                        Case TypageProtocolePeseeCL.BZ11Compteur : cdeVachesFacturees.Tag = "VP_BZ11_C"
                        Case TypageProtocolePeseeCL.BZ11Lacto : cdeVachesFacturees.Tag = "VP_BZ11_L"
                        Case TypageProtocolePeseeCL.BZ9Lacto : cdeVachesFacturees.Tag = "VP_BZ9_L"
                        Case TypageProtocolePeseeCL.AZ11Lacto : cdeVachesFacturees.Tag = "VP_AZ11_L"
                        Case TypageProtocolePeseeCL.AZ9 : cdeVachesFacturees.Tag = "VP_AZ9"
                        Case TypageProtocolePeseeCL.A6TruTest : cdeVachesFacturees.Tag = "VP_A6_TT"
                        Case TypageProtocolePeseeCL.CZ6 : cdeVachesFacturees.Tag = "VP_CZ6"
                        Case TypageProtocolePeseeCL.CZ8 : cdeVachesFacturees.Tag = "VP_CZ8"
                        Case TypageProtocolePeseeCL.AT6 : cdeVachesFacturees.Tag = "VP_AT6"
                        Case TypageProtocolePeseeCL.AT9 : cdeVachesFacturees.Tag = "VP_AT9"
                        Case TypageProtocolePeseeCL.B6 : cdeVachesFacturees.Tag = "VP_B6"
                        Case TypageProtocolePeseeCL.B8 : cdeVachesFacturees.Tag = "VP_B8"
                        Case TypageProtocolePeseeCL.BZ6 : cdeVachesFacturees.Tag = "VP_BZ6"

                        Case Else
                            ' Pour le cas 'SansPesee', rien à faire.
                            If Not item.SansPesee Then
                                Continue For
                            End If
                    End Select
                    ' As in the other years, a row billed without weighing keeps no cows tariff
                    ' when its protocol is not listed.
                    If cdeVachesFacturees.Tag IsNot Nothing Then cdeVachesFacturees.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", cdeVachesFacturees.Tag.ToString())

                    cdeConseilsFactures.CodeCommande = -1
                    cdeConseilsFactures.NombreElement = item.NombreConseilFacture

                    ' Same hourly-package mapping as 2017, extended with Forfait40H, which bills
                    ' "CONS_40H". Each package still needs a positive advice count.
                    Select Case TypeConseilCLDictionary.GiveTypeAdhesionSimplifiee(item.TypeConseilFacture)
                        Case TypageConseilCL.Forfait15H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_15H")
                            cdeConseilsFactures.Tag = "CONS_15H"
                        Case TypageConseilCL.Forfait20H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_20H")
                            cdeConseilsFactures.Tag = "CONS_20H"
                        Case TypageConseilCL.Forfait25H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_25H")
                            cdeConseilsFactures.Tag = "CONS_25H"
                        Case TypageConseilCL.Forfait30H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_30H")
                            cdeConseilsFactures.Tag = "CONS_30H"
                        Case TypageConseilCL.Forfait35H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_35H")
                            cdeConseilsFactures.Tag = "CONS_35H"
                        Case TypageConseilCL.Forfait40H
                            If item.NombreConseilFacture <= Decimal.Zero Then Continue For

                            cdeConseilsFactures.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CONS_40H")
                            cdeConseilsFactures.Tag = "CONS_40H"

                        Case TypageConseilCL.Aucun
                            cdeConseilsFactures.Selected = False

                        Case Else
                            ' Any family not listed for 2018 drops the row without a message.
                            Continue For
                    End Select

                    ' Ajout d'un article 'Cetomir' pour chaque vache facturée
                    ' si l'élève doit utiliser le service de transmission des données du contrôle laitier.
                    If periode <> "B5" And periode <> "B6" AndAlso item.AvecCetomir Then
                        ' Reached only outside B5 and B6 and with AvecCetomir set, matching
                        ' FieldInfo_2018, which hides the Cetomir columns in those periods. In B5
                        ' or B6 this article keeps no tariff and is never added.
                        cdeCetomir.CodeCommande = -1
                        cdeCetomir.NombreElement = item.NombreVachesFacturees
                        cdeCetomir.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "CETOMIR")
                        cdeCetomir.Tag = "CETOMIR"
                    End If

                    ' Tariff gate for the four 2018 articles. A missing tariff on any article with
                    ' a positive quantity stops this row with a message naming the tariff code.
                    If cdeCotisationBase IsNot Nothing AndAlso (cdeCotisationBase.NombreElement > Decimal.Zero And cdeCotisationBase.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeCotisationBase.Tag)
                        Continue For
                    ElseIf cdeVachesFacturees IsNot Nothing AndAlso (cdeVachesFacturees.NombreElement > Decimal.Zero And cdeVachesFacturees.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeVachesFacturees.Tag)
                        Continue For
                    ElseIf cdeConseilsFactures IsNot Nothing AndAlso (cdeConseilsFactures.NombreElement > Decimal.Zero And cdeConseilsFactures.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeConseilsFactures.Tag)
                        Continue For
                    ElseIf cdeCetomir IsNot Nothing AndAlso (cdeCetomir.NombreElement > Decimal.Zero And cdeCetomir.TarifArticle Is Nothing) Then
                        UserMessage.MessageCritical("Tarif non trouvé !",
                                                    "Le tarif '{0}' n'a pas pu être initialisé correctement.",
                                                    cdeCetomir.Tag)
                        Continue For
                    Else
                        ' Same all-or-nothing add step as the other years. A Validate failure on
                        ' any article abandons the order for this row.
                        If cdeCotisationBase IsNot Nothing AndAlso cdeCotisationBase.TarifArticle IsNot Nothing Then
                            If cdeCotisationBase.Validate Then
                                cde.Articles.Add(cdeCotisationBase)
                            Else
                                Continue For
                            End If
                        End If
                        If Not item.SansPesee Then
                            If cdeVachesFacturees.Validate Then
                                cde.Articles.Add(cdeVachesFacturees)
                            Else
                                Continue For
                            End If
                        End If
                        If cdeConseilsFactures IsNot Nothing AndAlso cdeConseilsFactures.TarifArticle IsNot Nothing Then
                            If cdeConseilsFactures.Validate Then
                                cde.Articles.Add(cdeConseilsFactures)
                            Else
                                Continue For
                            End If
                        End If
                        If cdeCetomir IsNot Nothing AndAlso cdeCetomir.TarifArticle IsNot Nothing Then
                            If cdeCetomir.Validate Then
                                cde.Articles.Add(cdeCetomir)
                            Else
                                Continue For
                            End If
                        End If

                        ' Totals are recomputed just before saving, after every article has been
                        ' added.
                        cde.RecalculTotaux()

                        ' Only a saved order removes its row. The decrement keeps the loop on the
                        ' row that moved into the freed position.
                        If cde.SaveToDatabase Then
                            _Elements.RemoveAt(index)
                            index -= 1
                        End If
                    End If
                End If
            Next
        End Sub

#End Region

    End Class

End Namespace
