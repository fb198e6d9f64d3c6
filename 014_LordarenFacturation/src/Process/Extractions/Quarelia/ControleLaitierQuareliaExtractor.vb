' Lists the herd rows of one milk-recording period and turns the rows the user selects into saved,
' priced orders. Rechercher checks the year and period, then replaces _Elements with a freshly
' loaded collection. The grid binds to that collection through Data and gets its columns from
' FieldsInfo. SelectAll and SelectNone flip the Selected flag that every billing routine tests
' first. GenerateCommandes sends the current collection to a routine for the chosen year, which
' maps each row's billed protocol and advice types to tariff codes, saves one commande per row and
' removes each saved row, so the grid ends up holding only rows that were not billed.
Imports Lordaren.Elevage.UI
Imports CB = GallaTor
Imports CBC = GallaTor.Core
Imports CBU = GallaTor.UI.Core
Imports CBO = GallaTor.Objets.References
Imports CBOC = GallaTor.Objets.Core
Imports CBD = GallaTor.Data
Imports CO = Lordaren.Objets
Imports COR = Lordaren.Objets.Core
Imports COS = Lordaren.Objets.Spatial
Imports CE = Lordaren.Elevage
Imports CEO = Lordaren.Elevage.Objets
Imports CEOA = Lordaren.Elevage.Objets.Belterex
Imports CFC = Lordaren.Facturation.Core
Imports CFCE = Lordaren.Facturation.Core.Enumerations
Imports CFO = Lordaren.Facturation.Objets
Imports CFE = Lordaren.Facturation.Exceptions
Imports CFOE = Lordaren.Facturation.Objets.Extractions
Imports CFOEA = Lordaren.Facturation.Objets.Extractions.Quarelia
Imports CFP = Lordaren.Facturation.Process.Extractions


Namespace Process.Extractions.Quarelia

    ''' <summary>
    ''' Milk-recording extractor for the Quarelia service. It loads one month of herd data, exposes
    ''' the grid layout for the chosen year, and turns selected rows into priced orders using that
    ''' year's tariff codes. Only the years returned by Annees are supported, and FieldsInfo,
    ''' GenerateCommandes and Annees must list the same years.
    ''' </summary>
    Public Class ControleLaitierQuareliaExtractor
        Inherits BaseExtractPrestation
        Implements ICommandeExtractor

#Region " Membres de la classe "

        ''' <summary>
        ''' Rows from the last search. Rechercher replaces the reference with a new collection,
        ''' while ClearData empties the current one in place. The per-year billing routines remove
        ''' each row whose order saves, so once a run ends this holds only skipped or failed rows.
        ''' </summary>
        Private _Elements As CFOEA.ControleLaitierQuareliaCollection

#End Region

#Region " Constructeur(s) "

        Public Sub New()

            ' The base constructor receives the Quarelia service constant and the code
            ' "CONT_LAIT". The members below read InternalOrganisme and InternalPrestation from
            ' the base and return early when either is Nothing.
            MyBase.New(CE.QuareliaGlobals.ServiceElevageQuarelia, "CONT_LAIT")

            ' The field is filled from the start so that Data, the counts, SelectAll, SelectNone
            ' and ClearData have a collection to work on before the first Rechercher.
            _Elements = CFOEA.ControleLaitierQuareliaCollection.NewInstance

        End Sub

#End Region

#Region " Propriétés de la classe "

        Public ReadOnly Property Data() As Object Implements ICommandeExtractor.Data
            Get
                ' Returns the live collection typed as Object, so grid edits to Selected, the
                ' billed types and the checkboxes are the values GenerateCommandes reads later.
                ' Rechercher swaps in a new instance, so a reference taken before a search keeps
                ' pointing at the old rows.
                Return _Elements
            End Get
        End Property

        Public ReadOnly Property NombreSelectionne() As Integer Implements ICommandeExtractor.NombreSelectionne
            Get
                ' Delegates to the collection's own selected total. Rows removed after a
                ' successful save drop out of this count.
                Return _Elements.NombreTotalSelectionne
            End Get
        End Property

        Public ReadOnly Property NombreTotal() As Integer Implements ICommandeExtractor.NombreTotal
            Get
                ' Counts every loaded row, selected or not, including rows the billing routines
                ' skipped or failed to save.
                Return _Elements.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns the column layout for the year. The periode argument is not used. A Nothing year
        ''' yields Nothing here, whereas Rechercher throws for it and GenerateCommandes returns
        ''' quietly.
        ''' </summary>
        Public Function FieldsInfo(an As CBO.Annee,
                                   periode As String) As CBU.DataFieldInfoCollection Implements ICommandeExtractor.FieldsInfo

            If an Is Nothing Then Return Nothing

            ' Select Case compares a CBO.Annee with Integer literals, so it relies on Annee
            ' comparing equal to an integer year. A year added to Annees also needs a branch here
            ' and one in GenerateCommandes, otherwise the Case Else throws.
            Select Case an

                Case 2009
                    Return FieldInfo_2009()
                Case 2010
                    Return FieldInfo_2010()
                Case 2011
                    Return FieldInfo_2011()
                Case 2012
                    Return FieldInfo_2012()
                Case 2013
                    Return FieldInfo_2013()
                Case Else
                    ' Reached for any year outside 2009 to 2013. The message reports the year in
                    ' its four-digit notation so the user sees which year has no grid layout.
                    Throw New InvalidOperationException($"L'année '{an.Notation4Chiffres}' n'est pas gérée pour la génération des colonnes de la grille.")

            End Select

        End Function

        Public ReadOnly Property UseCategorieCheptelPanel() As Boolean Implements ICommandeExtractor.UseCategorieCheptelPanel
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property ShowErrorsPanel() As Boolean Implements ICommandeExtractor.ShowErrorsPanel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property PeriodeFacturation() As CFO.TypePeriodeFacturation Implements ICommandeExtractor.PeriodeFacturation
            Get
                ' Declares monthly billing. The periode string passed to Rechercher and
                ' GenerateCommandes is copied into each order's MoisCL.
                Return CFO.TypePeriodeFacturation.Mensuel
            End Get
        End Property

        Public ReadOnly Property Organisme() As Lordaren.InterServices.Objets.Organisme Implements ICommandeExtractor.Organisme
            Get
                Return InternalOrganisme
            End Get
        End Property

        Public ReadOnly Property Prestation() As CFO.Prestation Implements ICommandeExtractor.Prestation
            Get
                Return InternalPrestation
            End Get
        End Property

        Public ReadOnly Property Annees() As CBO.AnneeCollection Implements ICommandeExtractor.Annees
            Get
                ' Rechercher tests membership in this collection before loading. The Select Case
                ' blocks in FieldsInfo and GenerateCommandes have branches for 2009 through 2013,
                ' matching the bounds passed here.
                Return CBO.Annee.GetAnnees(2009, 2013)
            End Get
        End Property

#End Region

#Region " Méthodes de la classe "

        Public Sub SelectAll() Implements ICommandeExtractor.SelectAll

            ' Sets Selected on every loaded row. No row is billed without that flag.
            _Elements.SelectAll()

        End Sub

        Public Sub SelectNone() Implements ICommandeExtractor.SelectNone

            ' Clears every Selected flag, so a GenerateCommandes call made right after this finds
            ' nothing to bill.
            _Elements.SelectNone()

        End Sub

        ''' <summary>
        ''' Loads the rows for one year and period. The department, the row cap nbMax and the
        ''' context all go to the collection loader. The four adh flags are accepted to satisfy the
        ''' interface but are not passed on. Invalid input is reported to the user through a message
        ''' and leaves the previous rows in place.
        ''' </summary>
        Public Sub Rechercher(an As CBO.Annee,
                              periode As String,
                              departement As CBO.Departement,
                              nbMax As Integer,
                              adhHcp As Boolean,
                              adhCpl As Boolean,
                              adhCpv As Boolean,
                              adhCplv As Boolean) Implements ICommandeExtractor.Rechercher

            ' Without a prestation there is nothing to load against, so the method stops before
            ' any check or message.
            If InternalPrestation Is Nothing Then Return

            ' Only this member treats a Nothing year as a programming error. FieldsInfo and
            ' GenerateCommandes return instead.
            If an Is Nothing Then Throw New ArgumentNullException(NameOf(an))

            ' Years outside Annees get a critical message. _Elements is not touched, so the grid
            ' keeps showing whatever the last successful search loaded.
            If Not Me.Annees.Contains(an) Then
                CB.UI.Core.UserMessage.MessageCritical("Année non valide", "L'extraction n'est pas permise pour l'année {0}.", an.Notation4Chiffres)
                Return
            End If

            ' Or evaluates all three tests even when periode is Nothing. That is harmless, because
            ' VB's = treats a Nothing string as empty. Empty, "00" and "B0" are all refused, and
            ' the rejected value is echoed in the message.
            If String.IsNullOrEmpty(periode) Or periode = "00" Or periode = "B0" Then
                CB.UI.Core.UserMessage.MessageCritical("Période non valide", "L'extraction n'est pas permise pour la période ('{0}') sélectionnée.", periode)
                Return
            End If

            ' The start of the search window comes from the Annee for the chosen period.
            Dim dateDebut As DateTime = an.DonnePremierJourPeriode(periode)
            ' If DonneDernierJourPeriode returns midnight, adding 86399 seconds (one day less one
            ' second) moves the bound to 23:59:59 on that day, so records stamped during the last
            ' day fall inside the window.
            Dim dateFin As DateTime = an.DonneDernierJourPeriode(periode).AddSeconds(86399)

            ' Load builds a new collection, so earlier rows, selections and grid edits are
            ' discarded. HandleBaseFormEvents is handed to it as a delegate.
            _Elements = CFOEA.ControleLaitierQuareliaCollection.Load(an, InternalPrestation, departement, nbMax, periode, dateDebut, dateFin, AddressOf HandleBaseFormEvents)

        End Sub

        Public Sub ClearData() Implements ICommandeExtractor.ClearData

            ' Empties the existing instance instead of replacing it, so a reference obtained
            ' earlier through Data sees the empty collection too.
            _Elements.Clear()

        End Sub

        ''' <summary>
        ''' Bills the selected rows of the current collection for the given year and period. It
        ''' quietly does nothing when the organism, prestation or year is missing. An unsupported
        ''' year throws, mirroring FieldsInfo.
        ''' </summary>
        Public Sub GenerateCommandes(an As CBO.Annee,
                                     periode As String) Implements ICommandeExtractor.GenerateCommandes

            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return

            ' Each branch passes the same year and period on. The called routine checks its own
            ' year again, so it refuses to price rows with another year's tariffs even if called
            ' directly.
            Select Case an

                Case 2009
                    GenerateCommandes_2009(an, periode)
                Case 2010
                    GenerateCommandes_2010(an, periode)
                Case 2011
                    GenerateCommandes_2011(an, periode)
                Case 2012
                    GenerateCommandes_2012(an, periode)
                Case 2013
                    GenerateCommandes_2013(an, periode)
                Case Else
                    Throw New InvalidOperationException($"L'année '{an.Notation4Chiffres}' n'est pas gérée pour la génération des prestations.")

            End Select

        End Sub

        ''' <summary>
        ''' Builds the 2009 grid. It is Shared because the layout depends only on the year, not on
        ''' loaded rows.
        ''' </summary>
        Private Shared Function FieldInfo_2009() As CBU.DataFieldInfoCollection

            Dim result As New CBU.DataFieldInfoCollection()
            ' The drop-down list for the billed-protocol column, filled from the protocol types
            ' the 2009 dictionary supplies.
            Dim typeProtocole As New TypageProtocolePeseeCLComboItemCollection()

            ' Entries are added in the order the dictionary enumerates them. Only types present
            ' for 2009 can be chosen in the grid.
            For Each item As KeyValuePair(Of CEOA.TypageProtocolePeseeCL, String) In New CEOA.DictionarySpecialized.TypeProtocolePeseeCLDictionary(New CBO.Annee(2009))
                typeProtocole.Add(item.Key, item.Value)
            Next

            ' Each column is bound by NameOf on a ControleLaitierQuarelia property, so renaming a
            ' property breaks the build instead of silently leaving the column unbound.
            result.Add("!", 20, NameOf(CFOEA.ControleLaitierQuarelia.ErrorIcon), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.ErrorIcon)
            ' The checkbox column edits Selected, the first condition every billing routine tests.
            result.Add("*", 20, NameOf(CFOEA.ControleLaitierQuarelia.Selected), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)

            ' The identity columns (invoice type, herd number, breeder name, commune, sector) come
            ' first. Their values feed the order header, for example TypeFacture and SecteurCL.
            result.Add("Type facture", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeFacture), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cheptel", 100, NameOf(CFOEA.ControleLaitierQuarelia.NumeroCheptel), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Nom", 150, NameOf(CFOEA.ControleLaitierQuarelia.NomEleveur), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Commune", 100, NameOf(CFOEA.ControleLaitierQuarelia.Commune), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Sect.", 45, NameOf(CFOEA.ControleLaitierQuarelia.SecteurCl), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            ' Three groups of date, count and protocol, numbered 1 to 3, show the passages behind
            ' the computed values further right.
            result.Add("Dt. 1", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 1", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cont. 1", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage1), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 2", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 2", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cont. 2", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage2), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 3", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 3", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cont. 3", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage3), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            ' The average count and computed protocol are display columns. Billing reads the
            ' separate billed values shown in the Fact. columns.
            result.Add("Nb Moy.", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesMoyenne), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cont. Calc.", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeProtocoleCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            ' The checkbox bound to BallmannDemiCotisationBase. In GenerateCommandes_2009 it
            ' replaces the suffix written into the protocol article's observations.
            result.Add("Prinono", 45, NameOf(CFOEA.ControleLaitierQuarelia.BallmannDemiCotisationBase), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)
            ' Shows the label for the base-contribution count. The COT_BASE article bills
            ' NombreCotisationBase.
            result.Add("Cot. Base", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreCotisationBase), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.RowStyleReadOnly)
            ' Shows the billed cow count. A row whose NombreVachesFacturees is zero is not billed
            ' in 2009.
            result.Add("Nb Fact.", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesFacturees), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.RowStyleReadOnly)
            ' The editable billed protocol, offered through the typeProtocole combo rather than a
            ' plain visual type. GenerateCommandes_2009 maps its value to a tariff code.
            result.Add("Cont. Fact.", 80, NameOf(CFOEA.ControleLaitierQuarelia.TypeProtocoleFacture), False, False, CBU.FieldSortMode.None, typeProtocole)

            ' A robot-sampler rental line is billed only when this box is ticked, the billed
            ' protocol allows rental, the row is not exempt and the rental count is above zero.
            result.Add("Loc. Préleveur", 45, NameOf(CFOEA.ControleLaitierQuarelia.LocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)
            result.Add("Nb. Loc. Préleveur", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreLocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.RowStyleReadOnly)

            ' The free-text Commentaire edited here is copied into commande.Commentaire when the
            ' order is built.
            result.Add("Observations", 400, NameOf(CFOEA.ControleLaitierQuarelia.Commentaire), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            Return result

        End Function

        ''' <summary>
        ''' Same columns, headers and widths as 2009. Only the year passed to the protocol
        ''' dictionary differs, so the drop-down offers the 2010 protocol list.
        ''' </summary>
        Private Shared Function FieldInfo_2010() As CBU.DataFieldInfoCollection

            Dim result As New CBU.DataFieldInfoCollection()
            Dim typeProtocole As New TypageProtocolePeseeCLComboItemCollection()

            ' The 2010 dictionary decides which billed protocols the combo can offer.
            For Each item As KeyValuePair(Of CEOA.TypageProtocolePeseeCL, String) In New CEOA.DictionarySpecialized.TypeProtocolePeseeCLDictionary(New CBO.Annee(2010))
                typeProtocole.Add(item.Key, item.Value)
            Next

            result.Add("!", 20, NameOf(CFOEA.ControleLaitierQuarelia.ErrorIcon), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.ErrorIcon)
            result.Add("*", 20, NameOf(CFOEA.ControleLaitierQuarelia.Selected), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)

            result.Add("Type facture", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeFacture), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cheptel", 100, NameOf(CFOEA.ControleLaitierQuarelia.NumeroCheptel), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Nom", 150, NameOf(CFOEA.ControleLaitierQuarelia.NomEleveur), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Commune", 100, NameOf(CFOEA.ControleLaitierQuarelia.Commune), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Sect.", 45, NameOf(CFOEA.ControleLaitierQuarelia.SecteurCl), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 1", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 1", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cont. 1", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage1), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 2", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 2", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cont. 2", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage2), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 3", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 3", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cont. 3", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage3), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Nb Moy.", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesMoyenne), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cont. Calc.", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeProtocoleCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prinono", 45, NameOf(CFOEA.ControleLaitierQuarelia.BallmannDemiCotisationBase), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)
            result.Add("Cot. Base", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreCotisationBase), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.RowStyleReadOnly)
            result.Add("Nb Fact.", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesFacturees), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.RowStyleReadOnly)
            ' The value picked here drives GenerateCommandes_2010. A protocol without a branch
            ' there causes the row to be skipped rather than billed.
            result.Add("Cont. Fact.", 80, NameOf(CFOEA.ControleLaitierQuarelia.TypeProtocoleFacture), False, False, CBU.FieldSortMode.None, typeProtocole)

            result.Add("Loc. Préleveur", 45, NameOf(CFOEA.ControleLaitierQuarelia.LocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)
            result.Add("Nb. Loc. Préleveur", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreLocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.RowStyleReadOnly)

            result.Add("Observations", 400, NameOf(CFOEA.ControleLaitierQuarelia.Commentaire), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            Return result

        End Function

        ''' <summary>
        ''' The 2011 layout adds advice (conseil) columns, a without-weighing flag and colour groups
        ''' to the columns used in 2009 and 2010.
        ''' </summary>
        Private Shared Function FieldInfo_2011() As CBU.DataFieldInfoCollection

            Dim result As New CBU.DataFieldInfoCollection()
            Dim typeProtocole As New TypageProtocolePeseeCLComboItemCollection()

            For Each item As KeyValuePair(Of CEOA.TypageProtocolePeseeCL, String) In New CEOA.DictionarySpecialized.TypeProtocolePeseeCLDictionary(New CBO.Annee(2011))
                typeProtocole.Add(item.Key, item.Value)
            Next

            ' A second combo list for the billed advice type, built the same way as the protocol
            ' list.
            Dim typeConseil As New TypageConseilCLComboItemCollection()

            ' Uses the 2011 advice dictionary, so only advice types known for that year are
            ' offered.
            For Each item As KeyValuePair(Of CEOA.TypageConseilCL, String) In New CEOA.DictionarySpecialized.TypeConseilCLDictionary(New CBO.Annee(2011))
                typeConseil.Add(item.Key, item.Value)
            Next

            result.Add("!", 20, NameOf(CFOEA.ControleLaitierQuarelia.ErrorIcon), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.ErrorIcon)
            result.Add("*", 20, NameOf(CFOEA.ControleLaitierQuarelia.Selected), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)

            result.Add("Type facture", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeFacture), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cheptel", 100, NameOf(CFOEA.ControleLaitierQuarelia.NumeroCheptel), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Nom", 150, NameOf(CFOEA.ControleLaitierQuarelia.NomEleveur), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Commune", 100, NameOf(CFOEA.ControleLaitierQuarelia.Commune), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Sect.", 45, NameOf(CFOEA.ControleLaitierQuarelia.SecteurCl), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 1", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 1", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            ' Headers read Prot. instead of Cont. but bind the same passage protocol properties as
            ' before.
            result.Add("Prot. 1", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage1), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 2", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 2", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prot. 2", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage2), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 3", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 3", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prot. 3", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage3), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Nb Moy.", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesMoyenne), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Protocole", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeProtocoleCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            ' The computed advice count and type are display columns. Billing uses
            ' NombreConseilFacture and TypeConseilFacture instead.
            result.Add("Nb Cons.", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreConseilCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Conseil", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeConseilCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prinono", -1, NameOf(CFOEA.ControleLaitierQuarelia.BallmannDemiCotisationBase), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)
            ' From here the billing columns take a FieldColorStyle before the visual type. Style4
            ' marks base contribution, Style1 protocol billing, Style2 advice billing, Style3
            ' robot rental and Style6 observations.
            result.Add("Cot. Base", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreCotisationBase), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style4, CBU.FieldVisualType.RowStyleReadOnly)
            result.Add("Nb VL Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesFacturees), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, CBU.FieldVisualType.RowStyleReadOnly)
            result.Add("Prot. Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.TypeProtocoleFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, typeProtocole)
            ' When SansPesee is ticked, GenerateCommandes_2011 bills the row without a cow count
            ' or protocol and leaves out the protocol article.
            result.Add("Sans Pesée", -1, NameOf(CFOEA.ControleLaitierQuarelia.SansPesee), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, CBU.FieldVisualType.CheckBox)
            result.Add("Nb Cons. Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreConseilFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style2, CBU.FieldVisualType.RowStyleReadOnly)
            ' A row whose TypeConseilFacture is unset is never billed in 2011, even if its
            ' protocol is valid.
            result.Add("Conseil Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.TypeConseilFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style2, typeConseil)
            ' AvecReductionConseil decides whether a second, delta advice article is loaded for
            ' the Elite, ElitePlus and Pro advice types.
            result.Add("Réduc. Cons.", -1, NameOf(CFOEA.ControleLaitierQuarelia.AvecReductionConseil), True, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style2, CBU.FieldVisualType.CheckBox)
            ' The rental columns share Style3, and the count beside the checkbox is read-only.
            result.Add("Loc. Préleveur", -1, NameOf(CFOEA.ControleLaitierQuarelia.LocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style3, CBU.FieldVisualType.CheckBox)
            result.Add("Nb. Loc. Préleveur", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreLocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style3, CBU.FieldVisualType.RowStyleReadOnly)

            ' Observations keep their fixed width of 400 and get their own colour style.
            result.Add("Observations", 400, NameOf(CFOEA.ControleLaitierQuarelia.Commentaire), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style6, CBU.FieldVisualType.Text)

            Return result

        End Function

        ''' <summary>
        ''' Identical to the 2011 layout except for the year given to both dictionaries.
        ''' </summary>
        Private Shared Function FieldInfo_2012() As CBU.DataFieldInfoCollection

            Dim result As New CBU.DataFieldInfoCollection()
            Dim typeProtocole As New TypageProtocolePeseeCLComboItemCollection()

            ' The protocol choices follow the 2012 dictionary. GenerateCommandes_2012 has no AR9
            ' branch, so an AR9 row that is not SansPesee is skipped.
            For Each item As KeyValuePair(Of CEOA.TypageProtocolePeseeCL, String) In New CEOA.DictionarySpecialized.TypeProtocolePeseeCLDictionary(New CBO.Annee(2012))
                typeProtocole.Add(item.Key, item.Value)
            Next

            Dim typeConseil As New TypageConseilCLComboItemCollection()

            ' The advice choices come from the 2012 advice dictionary.
            For Each item As KeyValuePair(Of CEOA.TypageConseilCL, String) In New CEOA.DictionarySpecialized.TypeConseilCLDictionary(New CBO.Annee(2012))
                typeConseil.Add(item.Key, item.Value)
            Next

            result.Add("!", 20, NameOf(CFOEA.ControleLaitierQuarelia.ErrorIcon), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.ErrorIcon)
            result.Add("*", 20, NameOf(CFOEA.ControleLaitierQuarelia.Selected), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)

            result.Add("Type facture", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeFacture), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cheptel", 100, NameOf(CFOEA.ControleLaitierQuarelia.NumeroCheptel), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Nom", 150, NameOf(CFOEA.ControleLaitierQuarelia.NomEleveur), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Commune", 100, NameOf(CFOEA.ControleLaitierQuarelia.Commune), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Sect.", 45, NameOf(CFOEA.ControleLaitierQuarelia.SecteurCl), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 1", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 1", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prot. 1", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage1), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 2", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 2", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prot. 2", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage2), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 3", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 3", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prot. 3", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage3), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Nb Moy.", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesMoyenne), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Protocole", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeProtocoleCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Nb Cons.", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreConseilCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Conseil", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeConseilCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prinono", -1, NameOf(CFOEA.ControleLaitierQuarelia.BallmannDemiCotisationBase), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)
            result.Add("Cot. Base", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreCotisationBase), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style4, CBU.FieldVisualType.RowStyleReadOnly)
            result.Add("Nb VL Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesFacturees), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, CBU.FieldVisualType.RowStyleReadOnly)
            result.Add("Prot. Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.TypeProtocoleFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, typeProtocole)
            result.Add("Sans Pesée", -1, NameOf(CFOEA.ControleLaitierQuarelia.SansPesee), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, CBU.FieldVisualType.CheckBox)
            result.Add("Nb Cons. Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreConseilFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style2, CBU.FieldVisualType.RowStyleReadOnly)
            result.Add("Conseil Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.TypeConseilFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style2, typeConseil)
            ' The reduction checkbox still appears in 2012, and GenerateCommandes_2012 reads it to
            ' load delta advice tariffs.
            result.Add("Réduc. Cons.", -1, NameOf(CFOEA.ControleLaitierQuarelia.AvecReductionConseil), True, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style2, CBU.FieldVisualType.CheckBox)
            result.Add("Loc. Préleveur", -1, NameOf(CFOEA.ControleLaitierQuarelia.LocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style3, CBU.FieldVisualType.CheckBox)
            result.Add("Nb. Loc. Préleveur", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreLocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style3, CBU.FieldVisualType.RowStyleReadOnly)

            result.Add("Observations", 400, NameOf(CFOEA.ControleLaitierQuarelia.Commentaire), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style6, CBU.FieldVisualType.Text)

            Return result

        End Function

        ''' <summary>
        ''' Same as the 2012 layout without the "Réduc. Cons." column. GenerateCommandes_2013 never
        ''' reads AvecReductionConseil.
        ''' </summary>
        Private Shared Function FieldInfo_2013() As CBU.DataFieldInfoCollection

            Dim result As New CBU.DataFieldInfoCollection()
            Dim typeProtocole As New TypageProtocolePeseeCLComboItemCollection()

            ' The 2013 protocol dictionary feeds the combo. GenerateCommandes_2013 prices
            ' AZ11Lacto, BR9 and BZ11Lacto, which the earlier routines skip.
            For Each item As KeyValuePair(Of CEOA.TypageProtocolePeseeCL, String) In New CEOA.DictionarySpecialized.TypeProtocolePeseeCLDictionary(New CBO.Annee(2013))
                typeProtocole.Add(item.Key, item.Value)
            Next

            Dim typeConseil As New TypageConseilCLComboItemCollection()

            ' Advice types for 2013. Those without a branch in GenerateCommandes_2013 make a
            ' selected row fall through to its skip.
            For Each item As KeyValuePair(Of CEOA.TypageConseilCL, String) In New CEOA.DictionarySpecialized.TypeConseilCLDictionary(New CBO.Annee(2013))
                typeConseil.Add(item.Key, item.Value)
            Next

            result.Add("!", 20, NameOf(CFOEA.ControleLaitierQuarelia.ErrorIcon), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.ErrorIcon)
            result.Add("*", 20, NameOf(CFOEA.ControleLaitierQuarelia.Selected), False, True, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)

            result.Add("Type facture", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeFacture), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Cheptel", 100, NameOf(CFOEA.ControleLaitierQuarelia.NumeroCheptel), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Nom", 150, NameOf(CFOEA.ControleLaitierQuarelia.NomEleveur), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Commune", 100, NameOf(CFOEA.ControleLaitierQuarelia.Commune), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Sect.", 45, NameOf(CFOEA.ControleLaitierQuarelia.SecteurCl), True, True, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 1", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 1", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage1), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prot. 1", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage1), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 2", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 2", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage2), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prot. 2", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage2), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Dt. 3", 63, NameOf(CFOEA.ControleLaitierQuarelia.LibelleDatePassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Date)
            result.Add("Nb. 3", 30, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVPPassage3), False, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prot. 3", 70, NameOf(CFOEA.ControleLaitierQuarelia.LibelleProtocolePassage3), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)

            result.Add("Nb Moy.", 50, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesMoyenne), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Protocole", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeProtocoleCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Nb Cons.", 75, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreConseilCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Conseil", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleTypeConseilCalcule), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.Text)
            result.Add("Prinono", -1, NameOf(CFOEA.ControleLaitierQuarelia.BallmannDemiCotisationBase), True, False, CBU.FieldSortMode.None, CBU.FieldVisualType.CheckBox)
            result.Add("Cot. Base", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreCotisationBase), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style4, CBU.FieldVisualType.RowStyleReadOnly)
            result.Add("Nb VL Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreVachesFacturees), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, CBU.FieldVisualType.RowStyleReadOnly)
            result.Add("Prot. Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.TypeProtocoleFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, typeProtocole)
            result.Add("Sans Pesée", -1, NameOf(CFOEA.ControleLaitierQuarelia.SansPesee), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style1, CBU.FieldVisualType.CheckBox)
            result.Add("Nb Cons. Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreConseilFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style2, CBU.FieldVisualType.RowStyleReadOnly)
            ' The advice combo follows Nb Cons. Fact. directly here, with no reduction column
            ' between it and the rental columns.
            result.Add("Conseil Fact.", -1, NameOf(CFOEA.ControleLaitierQuarelia.TypeConseilFacture), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style2, typeConseil)
            result.Add("Loc. Préleveur", -1, NameOf(CFOEA.ControleLaitierQuarelia.LocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style3, CBU.FieldVisualType.CheckBox)
            result.Add("Nb. Loc. Préleveur", -1, NameOf(CFOEA.ControleLaitierQuarelia.LibelleNombreLocationPreleveurRobot), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style3, CBU.FieldVisualType.RowStyleReadOnly)

            result.Add("Observations", 400, NameOf(CFOEA.ControleLaitierQuarelia.Commentaire), False, False, CBU.FieldSortMode.None, CBU.FieldColorStyle.Style6, CBU.FieldVisualType.Text)

            Return result

        End Function

        ''' <summary>
        ''' Bills 2009 rows. Each qualifying row gets one commande with up to three articles: base
        ''' contribution, protocol, and robot rental. The commande is saved only if every article it
        ''' would contain validates.
        ''' </summary>
        Private Sub GenerateCommandes_2009(an As CBO.Annee,
                                             periode As String)

            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return
            ' Stops a call meant for another year from pricing rows with the 2009 tariff codes.
            If an <> 2009 Then Return

            ' The upper bound is fixed when the loop starts, and a saved row restarts the scan
            ' from index 0. Example: rows r0 (unselected), r1 and r2 (both billable). i=1 saves
            ' r1, then r0 and r2 remain. The restart saves r2 at i=1, leaving r0. The next i=1
            ' exceeds Count-1=0 and the loop exits.
            For i As Integer = 0 To _Elements.Count - 1

                ' After removals the collection is shorter than the fixed bound. This test stops
                ' the loop before the indexer goes past the last row.
                If i > _Elements.Count - 1 Then Exit For 'BREAK

                ' Rows skipped or failed stay in the collection and are checked again on every
                ' restart.
                Dim controleLaitier As CFOEA.ControleLaitierQuarelia = _Elements(i)

                ' And does not short-circuit, so all three properties are read. The row needs
                ' Selected, a non-zero billed count and a billed protocol that is not Nothing.
                If controleLaitier.Selected And controleLaitier.NombreVachesFacturees <> 0 And controleLaitier.TypeProtocoleFacture <> Nothing Then

                    ' Création de la Commande.
                    Dim commande As New CFO.Commande()

                    ' TryCast yields Nothing when Tiers is not a CEOA.Cheptel. The NumeroCheptel
                    ' read below then throws, so loaded rows must carry a Cheptel.
                    Dim cheptel As CEOA.Cheptel = TryCast(controleLaitier.Tiers, CEOA.Cheptel)

                    ' Billing a past year dates the order on that year's DernierJour. Billing the
                    ' current year uses today. Example: billing 2009 during a later year prices at
                    ' 2009's last day. The tariff loads below use this date.
                    commande.DateValeur = If(New CBO.Annee(Date.Now) <> an, an.DernierJour, Date.Today)
                    commande.Annee = an
                    ' The period string goes straight into MoisCL, unchecked here, so it should be
                    ' the one Rechercher accepted.
                    commande.MoisCL = periode
                    commande.Prestation = InternalPrestation
                    commande.NumeroTiers = cheptel.NumeroCheptel
                    ' The header is filled before any tariff lookup because the loads below read
                    ' DateValeur and CodeOrganisme from this commande.
                    commande.SecteurCL = controleLaitier.SecteurCL
                    commande.Organisme = InternalOrganisme
                    commande.TypeFacture = controleLaitier.TypeFacture
                    ' Payment type is left empty in 2009, as in the other years.
                    commande.TypePaiement = ""
                    commande.Commentaire = controleLaitier.Commentaire

                    ' The protocol article is created for every row. The base-contribution and
                    ' rental articles stay Nothing unless their conditions hold, which the
                    ' validation and Add steps test for.
                    Dim articleCotisationBase As CFO.CdeArticle = Nothing
                    Dim articleBase As New CFO.CdeArticle()
                    Dim articleLocationRobot As CFO.CdeArticle = Nothing

                    ' Rows flagged BallmannExemptCotisationBase get no COT_BASE line. All other
                    ' rows are billed NombreCotisationBase units of it.
                    If controleLaitier.BallmannExemptCotisationBase = False Then
                        ' Ajout de l'article champ "Base".

                        articleCotisationBase = New CFO.CdeArticle()
                        ' New articles throughout this file get CodeCommande -1 before being
                        ' attached to a commande that has not been saved yet.
                        articleCotisationBase.CodeCommande = -1
                        articleCotisationBase.NombreElement = controleLaitier.NombreCotisationBase
                        ' Tariffs are fetched by value date, organism, the "CLAIT" group and an
                        ' article code, so the price depends on DateValeur set above.
                        articleCotisationBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "COT_BASE")

                    End If

                    ' Ajout de l'article du protocole facturé.
                    articleBase.CodeCommande = -1
                    ' The protocol article is billed per billed cow, the same count the selection
                    ' test required to be non-zero.
                    articleBase.NombreElement = controleLaitier.NombreVachesFacturees
                    ' With label L and the exempt flag set, this gives L followed by the exempt
                    ' suffix. Otherwise it gives L alone.
                    articleBase.Observations = If(controleLaitier.BallmannExemptCotisationBase = True, controleLaitier.LibelleListeControles & " - Cheptel PRINONO exempt de cotisation", controleLaitier.LibelleListeControles)
                    ' The half-contribution flag wins over the exempt suffix. With both flags set,
                    ' the observation is L followed by the shorter suffix, not the exempt one.
                    articleBase.Observations = If(controleLaitier.BallmannDemiCotisationBase = True, controleLaitier.LibelleListeControles & " - Cheptel PRINONO", articleBase.Observations)

                    Dim locationRobotAutorisee As Boolean = False
                    ' _Elements(i) is the same row as controleLaitier, so this is the value the
                    ' selection test already checked.
                    Dim typeProtocolefacture As CEOA.TypageProtocolePeseeCL = _Elements(i).TypeProtocoleFacture

                    ' Each protocol maps to one tariff code. A11 and AR11 get the same
                    ' department-dependent codes, and A12 and AR12 share VP_A4_12.
                    If typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A11 Then

                        ' The herd number is converted to an IdentifiantTiers to find its
                        ' department. HautRhin herds get the _H code and every other department
                        ' gets _B.
                        If CType(controleLaitier.NumeroCheptel, Lordaren.InterServices.Objets.IdentifiantTiers).ToDepartement() = CBO.Departement.HautRhin Then
                            articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11_H")
                        Else
                            articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11_B")
                        End If

                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A12 Then
                        ' In 2009 A12 has its own code, which has no counterpart in the later
                        ' years' routines.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_12")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AR11 Then
                        ' AR11 is priced exactly like A11 in 2009 and, unlike in 2010 to 2012,
                        ' does not allow a rental line.
                        If CType(controleLaitier.NumeroCheptel, Lordaren.InterServices.Objets.IdentifiantTiers).ToDepartement() = CBO.Departement.HautRhin Then
                            articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11_H")
                        Else
                            articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11_B")
                        End If
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AR12 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_12")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A9 Then
                        ' A9 loads VP_A5_9, a code the 2010 to 2013 routines keep for A9.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A5_9")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AT11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AT_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AT12 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AT_12")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.B11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_B4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.B12 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_B4_12")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.BR11 Then
                        ' In 2009 only BR11 and BR12 make the robot-rental line possible.
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_BR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.BR12 Then
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_BR4_12")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Compteur Then
                        ' Each CZ variant (11 or 12, Compteur or Lacto) has its own code in 2009.
                        ' 2010 to 2012 merge the 11 variants and drop the 12 ones.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ_11_C")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ12Compteur Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ_12_C")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Lacto Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ_11_L")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ12Lacto Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ_12_L")
                    Else
                        ' A protocol without a branch abandons the row: the loaded COT_BASE tariff
                        ' and the unsaved commande are dropped, and the row stays unbilled in the
                        ' grid.
                        Continue For 'NEXT - Bizarre!
                    End If

                    ' The rental line also requires the ticked checkbox, no exemption and a
                    ' positive count. Failing any of them leaves articleLocationRobot as Nothing.
                    If locationRobotAutorisee = True Then
                        ' Ajout de l'article champ 'Location Préleveur Robot'.
                        If controleLaitier.LocationPreleveurRobot = True And _Elements(i).ExemptLocationPreleveurRobot = False And _Elements(i).NombreLocationPreleveurRobot > 0 Then

                            articleLocationRobot = New CFO.CdeArticle()
                            articleLocationRobot.CodeCommande = -1
                            ' Billed by the row's rental count, not by the cow count.
                            articleLocationRobot.NombreElement = _Elements(i).NombreLocationPreleveurRobot
                            articleLocationRobot.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "LOC_PR_ROB")

                        End If

                    End If

                    ' The checks are nested, so one article failing Validate means nothing is
                    ' added or saved and the row keeps its place.
                    If articleCotisationBase Is Nothing OrElse articleCotisationBase.Validate() Then

                        If articleBase.Validate() Then

                            If articleLocationRobot Is Nothing OrElse articleLocationRobot.Validate() Then

                                ' Ajout des articles à la commande.
                                If articleCotisationBase IsNot Nothing Then commande.Articles.Add(articleCotisationBase)
                                ' Articles are added in a fixed order: base contribution,
                                ' protocol, then rental. RecalculTotaux runs after all of them are
                                ' in place.
                                commande.Articles.Add(articleBase)
                                If articleLocationRobot IsNot Nothing Then commande.Articles.Add(articleLocationRobot)

                                ' Calcul des totaux et sauvegarde dans la base.
                                commande.RecalculTotaux()

                                ' A successful save removes the row, and i = -1 makes Next resume
                                ' at 0. A failed save leaves the row in place and the loop moves
                                ' on to i + 1.
                                If commande.SaveToDatabase() Then
                                    _Elements.RemoveAt(i)
                                    i = -1
                                End If

                            End If

                        End If

                    End If

                End If

            Next

        End Sub

        ''' <summary>
        ''' Bills 2010 rows. Compared with 2009, each protocol produces two articles with the same
        ''' count (a VP code and a CO code), AR11 and AR9 allow rental, and only 11-series protocols
        ''' plus A9 and AR9 are priced.
        ''' </summary>
        Private Sub GenerateCommandes_2010(an As CBO.Annee,
                                             periode As String)

            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return
            ' Guards against pricing rows of another year with the 2010 codes.
            If an <> 2010 Then Return

            For i As Integer = 0 To _Elements.Count - 1

                ' Same fixed-bound protection as in 2009, needed because a save removes rows and
                ' restarts the scan.
                If i > _Elements.Count - 1 Then Exit For 'BREAK

                Dim controleLaitier As CFOEA.ControleLaitierQuarelia = _Elements(i)

                ' The selection test is the same as in 2009: selected, a non-zero billed count and
                ' a billed protocol set.
                If controleLaitier.Selected And controleLaitier.NombreVachesFacturees <> 0 And controleLaitier.TypeProtocoleFacture <> Nothing Then

                    ' Création de la Commande.
                    Dim commande As New CFO.Commande()

                    ' As in 2009, Tiers must be a Cheptel or the header assignment below throws.
                    Dim cheptel As CEOA.Cheptel = TryCast(controleLaitier.Tiers, CEOA.Cheptel)

                    ' Past-year billing uses the year's last day. Billing the current year uses
                    ' today's date for every tariff lookup.
                    commande.DateValeur = If(New CBO.Annee(Date.Now) <> an, an.DernierJour, Date.Today)
                    commande.Annee = an
                    commande.MoisCL = periode
                    commande.Prestation = InternalPrestation
                    commande.NumeroTiers = cheptel.NumeroCheptel
                    commande.SecteurCL = controleLaitier.SecteurCL
                    commande.Organisme = InternalOrganisme
                    commande.TypeFacture = controleLaitier.TypeFacture
                    ' String.Empty and "" are the same value, so TypePaiement matches the other
                    ' years.
                    commande.TypePaiement = String.Empty
                    commande.Commentaire = controleLaitier.Commentaire

                    Dim articleCotisationBase As CFO.CdeArticle = Nothing
                    Dim articleBase As New CFO.CdeArticle()
                    ' The second protocol article, priced with the CO_ code that matches the VP_
                    ' code chosen for articleBase.
                    Dim articleBaseCO As New CFO.CdeArticle()
                    Dim articleLocationRobot As CFO.CdeArticle = Nothing

                    If controleLaitier.BallmannExemptCotisationBase = False Then
                        ' Ajout de l'article champ "Base".
                        articleCotisationBase = New CFO.CdeArticle()
                        articleCotisationBase.CodeCommande = -1
                        articleCotisationBase.NombreElement = controleLaitier.NombreCotisationBase
                        articleCotisationBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "COT_BASE")

                    End If

                    ' Ajout des articles du protocole facturé.
                    articleBase.CodeCommande = -1
                    articleBase.NombreElement = controleLaitier.NombreVachesFacturees
                    articleBaseCO.CodeCommande = -1
                    ' Both protocol articles bill the same number of cows, so each priced protocol
                    ' contributes two lines of equal quantity.
                    articleBaseCO.NombreElement = controleLaitier.NombreVachesFacturees
                    ' The exempt flag writes the longer suffix on both articles, otherwise the
                    ' bare list of controls.
                    If controleLaitier.BallmannExemptCotisationBase = True Then
                        articleBase.Observations = controleLaitier.LibelleListeControles & " - Cheptel PRINONO exempt de cotisation"
                        articleBaseCO.Observations = controleLaitier.LibelleListeControles & " - Cheptel PRINONO exempt de cotisation"
                    Else
                        articleBase.Observations = controleLaitier.LibelleListeControles
                        articleBaseCO.Observations = controleLaitier.LibelleListeControles
                    End If
                    ' The second pass gives the half-contribution suffix priority and rewrites the
                    ' bare label when not exempt. The net result matches the single 2009 article,
                    ' now on both lines.
                    If controleLaitier.BallmannDemiCotisationBase = True Then
                        articleBase.Observations = controleLaitier.LibelleListeControles & " - Cheptel PRINONO"
                        articleBaseCO.Observations = controleLaitier.LibelleListeControles & " - Cheptel PRINONO"
                    ElseIf controleLaitier.BallmannExemptCotisationBase = False Then
                        articleBase.Observations = controleLaitier.LibelleListeControles
                        articleBaseCO.Observations = controleLaitier.LibelleListeControles
                    End If

                    Dim locationRobotAutorisee As Boolean = False
                    Dim typeProtocolefacture As CEOA.TypageProtocolePeseeCL = _Elements(i).TypeProtocoleFacture

                    ' A11 is the only 2010 protocol with a department split. HautRhin herds get
                    ' the _H pair, all others the _B pair.
                    If typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A11 Then
                        If CType(controleLaitier.NumeroCheptel, Lordaren.InterServices.Objets.IdentifiantTiers).ToDepartement() = CBO.Departement.HautRhin Then
                            articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11_H")
                            articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_A4_11_H")
                        Else
                            articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11_B")
                            articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_A4_11_B")
                        End If

                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AR11 Then
                        ' From 2010, AR11 has its own AR4 codes and allows the rental line, unlike
                        ' in 2009.
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AR4_11")
                        articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_AR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A9 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A5_9")
                        articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_A5_9")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AT11 Then
                        ' AT11 keeps VP_AT_11 and adds CO_AT_11. The 12-series protocols have no
                        ' branch in 2010 and are skipped.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AT_11")
                        articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_AT_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.B11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_B4_11")
                        articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_B4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.BR11 Then
                        ' BR11 still allows rental, and in 2010 is joined by AR11 and AR9.
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_BR4_11")
                        articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_BR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Compteur Or typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Lacto Then
                        ' The Compteur and Lacto variants of CZ11 share one pair of codes in 2010.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ4_11")
                        articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_CZ4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AR9 Then
                        locationRobotAutorisee = True
                        ' AR9 loads the VP_AR5_11 and CO_AR5_11 codes and allows the rental line.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AR5_11")
                        articleBaseCO.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_AR5_11")
                    Else
                        ' Any other protocol, including the 12-series ones priced in 2009, ends
                        ' the row's processing without saving. The row stays visible.
                        Continue For 'NEXT - Bizarre!
                    End If

                    ' Only AR11, BR11 and AR9 reach this block with the flag set. The row-level
                    ' conditions follow.
                    If locationRobotAutorisee = True Then
                        ' Ajout de l'article champ 'Location Préleveur Robot'.
                        If controleLaitier.LocationPreleveurRobot = True And _Elements(i).ExemptLocationPreleveurRobot = False And _Elements(i).NombreLocationPreleveurRobot > 0 Then

                            articleLocationRobot = New CFO.CdeArticle()
                            articleLocationRobot.CodeCommande = -1
                            articleLocationRobot.NombreElement = _Elements(i).NombreLocationPreleveurRobot
                            ' Uses the same LOC_PR_ROB code as 2009, priced at this order's
                            ' DateValeur.
                            articleLocationRobot.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "LOC_PR_ROB")

                        End If

                    End If

                    If articleCotisationBase Is Nothing OrElse articleCotisationBase.Validate() Then

                        ' AndAlso validates the CO article only if the VP article validated.
                        ' Either failing leaves the row unsaved.
                        If articleBase.Validate() AndAlso articleBaseCO.Validate() Then

                            If articleLocationRobot Is Nothing OrElse articleLocationRobot.Validate() Then

                                ' Ajout des articles à la commande.
                                If articleCotisationBase IsNot Nothing Then commande.Articles.Add(articleCotisationBase)
                                commande.Articles.Add(articleBase)
                                ' Order of lines: base contribution, VP article, CO article,
                                ' rental.
                                commande.Articles.Add(articleBaseCO)
                                If articleLocationRobot IsNot Nothing Then commande.Articles.Add(articleLocationRobot)

                                ' Calcul des totaux et sauvegarde dans la base.
                                commande.RecalculTotaux()

                                ' Save, remove and restart work as in 2009, so the loop ends with
                                ' only unsaved rows left.
                                If commande.SaveToDatabase() Then
                                    _Elements.RemoveAt(i)
                                    i = -1
                                End If

                            End If

                        End If

                    End If

                End If

            Next

        End Sub

        ''' <summary>
        ''' Bills 2011 rows, adding advice billing. A qualifying row gets up to five articles: base
        ''' contribution, protocol (omitted when SansPesee), advice, delta advice, and rental.
        ''' Validation happens article by article as they are added.
        ''' </summary>
        Private Sub GenerateCommandes_2011(an As CBO.Annee,
                                             periode As String)

            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return
            ' Guards against pricing rows of another year with the 2011 codes.
            If an <> 2011 Then Return

            For i As Integer = 0 To _Elements.Count - 1

                If i > _Elements.Count - 1 Then Exit For 'BREAK

                Dim controleLaitier As CFOEA.ControleLaitierQuarelia = _Elements(i)

                ' Example: a selected row with SansPesee ticked, zero cows and no protocol still
                ' qualifies, provided TypeConseilFacture is set. A row without SansPesee needs a
                ' count and a protocol as before. The advice type is required in both cases.
                If controleLaitier.Selected And ((controleLaitier.SansPesee = False And controleLaitier.NombreVachesFacturees <> 0 And controleLaitier.TypeProtocoleFacture <> Nothing) Or controleLaitier.SansPesee = True) And controleLaitier.TypeConseilFacture <> Nothing Then

                    ' Création de la Commande.
                    Dim commande As New CFO.Commande()

                    ' Tiers must be a Cheptel, as in the earlier years.
                    Dim cheptel As CEOA.Cheptel = TryCast(controleLaitier.Tiers, CEOA.Cheptel)

                    ' Orders for a past year are priced at that year's last day, and current-year
                    ' orders at today.
                    commande.DateValeur = If(New CBO.Annee(Date.Now) <> an, an.DernierJour, Date.Today)
                    commande.Annee = an
                    commande.MoisCL = periode
                    commande.Prestation = InternalPrestation
                    commande.NumeroTiers = cheptel.NumeroCheptel
                    commande.SecteurCL = controleLaitier.SecteurCL
                    commande.Organisme = InternalOrganisme
                    commande.TypeFacture = controleLaitier.TypeFacture
                    commande.TypePaiement = String.Empty
                    commande.Commentaire = controleLaitier.Commentaire

                    Dim articleCotisationBase As CFO.CdeArticle = Nothing
                    Dim articleBase As New CFO.CdeArticle()
                    Dim articleConseil As New CFO.CdeArticle()
                    ' The delta advice article shares the advice count and gets a tariff only when
                    ' AvecReductionConseil is set for an eligible advice type.
                    Dim articleConseilDeltaEleveur As New CFO.CdeArticle()
                    Dim articleLocationRobot As CFO.CdeArticle = Nothing

                    If controleLaitier.BallmannExemptCotisationBase = False Then
                        ' Ajout de l'article champ "Base".

                        articleCotisationBase = New CFO.CdeArticle()
                        articleCotisationBase.CodeCommande = -1
                        articleCotisationBase.NombreElement = controleLaitier.NombreCotisationBase
                        ' Base contribution is billed for every non-exempt row, including
                        ' SansPesee rows.
                        articleCotisationBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "COT_BASE")

                    End If

                    ' Ajout de l'article champ "A4" ou "AR4"
                    articleBase.CodeCommande = -1
                    articleBase.NombreElement = controleLaitier.NombreVachesFacturees
                    ' 2011 uses different suffix strings from 2009 and 2010: an exempt wording and
                    ' a half-contribution wording.
                    articleBase.Observations = If(controleLaitier.BallmannExemptCotisationBase = True, controleLaitier.LibelleListeControles & " - Cheptel exempt de cotisation", controleLaitier.LibelleListeControles)
                    ' As before, the half-contribution suffix overrides the exempt one when both
                    ' flags are set.
                    articleBase.Observations = If(controleLaitier.BallmannDemiCotisationBase = True, controleLaitier.LibelleListeControles & " - Cheptel 1/2 cotisation", articleBase.Observations)

                    Dim locationRobotAutorisee As Boolean = False
                    ' The protocol mapping from 2011 has no department split: A11 loads one
                    ' VP_A4_11 code for every herd.
                    Dim typeProtocolefacture As CEOA.TypageProtocolePeseeCL = controleLaitier.TypeProtocoleFacture
                    If typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AR11 Then
                        locationRobotAutorisee = True
                        ' AR11, BR11 and AR9 are the three 2011 protocols that allow rental,
                        ' matching 2010.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A9 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A5_9")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AT11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AT_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.B11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_B4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.BR11 Then
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_BR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Compteur Or typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Lacto Then
                        ' Both CZ11 variants still share one code, as in 2010.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AR9 Then
                        locationRobotAutorisee = True
                        ' AR9 reuses the VP_AR5_11 code introduced in 2010.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AR5_11")
                    ElseIf controleLaitier.SansPesee = False Then
                        ' Unmatched protocols skip the row only when weighing applies. A SansPesee
                        ' row with no matching protocol carries on, with articleBase left without
                        ' a tariff.
                        Continue For 'NEXT - Bizarre!
                    End If
                    ' Ajout de l'article champ 'Conseil'
                    articleConseil.CodeCommande = -1
                    ' Both advice articles take NombreConseilFacture as their quantity.
                    articleConseil.NombreElement = controleLaitier.NombreConseilFacture
                    articleConseilDeltaEleveur.CodeCommande = -1
                    ' The delta article is always created, but it is added to the order only if a
                    ' tariff gets loaded for it.
                    articleConseilDeltaEleveur.NombreElement = controleLaitier.NombreConseilFacture

                    Dim typeConseilFacture As CEOA.TypageConseilCL = controleLaitier.TypeConseilFacture
                    ' The three Aucun types clear Selected on the advice article and load no
                    ' tariff, so no advice line is added later.
                    If typeConseilFacture = CEOA.TypageConseilCL.Aucun11 Or typeConseilFacture = CEOA.TypageConseilCL.Aucun5 Or typeConseilFacture = CEOA.TypageConseilCL.Aucun9 Then
                        ' Pas d'article conseil à facturer.
                        articleConseil.Selected = False
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.ElitePlus11 Then
                        ' ElitePlus11 loads CO_EL_11P. With AvecReductionConseil set, the delta
                        ' article also gets CO_EL_11PR at the same quantity.
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_EL_11P")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_EL_11PR")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.ElitePlus9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_EL_9P")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_EL_9PR")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Elite11 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_11")
                        ' Each Elite and Pro type pairs its code with an R-suffixed reduction
                        ' code, loaded only when the reduction box is ticked.
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_11R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Elite9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_9")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_9R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro11 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_11")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_11R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_9")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_9R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro5 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_5")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_5R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp11 Then
                        ' The Simp types load no reduction tariff, so their rows never get a delta
                        ' line even with AvecReductionConseil set.
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_11")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_9")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp5 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_5")
                    Else
                        ' An advice type outside these branches abandons the row before any
                        ' article is validated or saved.
                        Continue For 'NEXT - Bizarre!
                    End If

                    ' Rental applies only when the billed protocol allowed it above, including on
                    ' a SansPesee row whose protocol matched.
                    If locationRobotAutorisee = True Then
                        ' Ajout de l'article champ 'Location Préleveur Robot'.
                        If controleLaitier.LocationPreleveurRobot = True And controleLaitier.ExemptLocationPreleveurRobot = False And controleLaitier.NombreLocationPreleveurRobot > 0 Then

                            articleLocationRobot = New CFO.CdeArticle()
                            articleLocationRobot.CodeCommande = -1
                            ' _Elements(i) and controleLaitier are the same row, so the count is
                            ' the one tested just above.
                            articleLocationRobot.NombreElement = _Elements(i).NombreLocationPreleveurRobot
                            articleLocationRobot.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "LOC_PR_ROB")

                        End If

                    End If

                    ' Articles are now validated and added one at a time. A failure on a later
                    ' article leaves the row unsaved and drops the earlier ones with the unsaved
                    ' commande.
                    If articleCotisationBase IsNot Nothing Then
                        ' Validation de l'article champ 'Base'.
                        If articleCotisationBase.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleCotisationBase)
                    End If
                    ' SansPesee rows get no protocol line, even if a protocol tariff was loaded
                    ' above.
                    If controleLaitier.SansPesee = False Then
                        ' Validation de l'article champ 'A4' ou 'AR4'.
                        If articleBase.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleBase)
                    End If
                    ' Only a conseil line with a loaded tariff is added. This is how the Aucun11,
                    ' Aucun5 and Aucun9 types end up with no advice line.
                    If articleConseil IsNot Nothing AndAlso articleConseil.TarifArticle IsNot Nothing Then
                        ' Validation de l'article champ 'Conseil'.
                        If articleConseil.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleConseil)
                    End If
                    ' Present only when a reduction tariff was loaded, which needs
                    ' AvecReductionConseil and an ElitePlus, Elite or Pro advice type.
                    If articleConseilDeltaEleveur IsNot Nothing AndAlso articleConseilDeltaEleveur.TarifArticle IsNot Nothing Then
                        ' Validation de l'article champ 'Conseil' deltaEleveur.
                        If articleConseilDeltaEleveur.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleConseilDeltaEleveur)
                    End If
                    ' Rental comes last, as in the earlier years.
                    If articleLocationRobot IsNot Nothing Then
                        ' Validation de l'article champ 'Location Préleveur Robot'.
                        If articleLocationRobot.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleLocationRobot)
                    End If

                    ' Calcul des totaux et sauvegarde dans la base.
                    commande.RecalculTotaux()

                    ' A saved row is removed and the scan restarts from index 0. An unsaved row
                    ' remains for the user to correct.
                    If commande.SaveToDatabase() Then
                        _Elements.RemoveAt(i)
                        i = -1
                    End If

                End If

            Next

        End Sub

        ''' <summary>
        ''' Bills 2012 rows with the same rules and codes as 2011, except that AR9 has no branch. A
        ''' weighed AR9 row is skipped, and a SansPesee AR9 row gets no rental line.
        ''' </summary>
        Private Sub GenerateCommandes_2012(an As CBO.Annee,
                                             periode As String)

            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return
            ' Guards against pricing rows of another year with the 2012 codes.
            If an <> 2012 Then Return

            For i As Integer = 0 To _Elements.Count - 1

                If i > _Elements.Count - 1 Then Exit For 'BREAK

                Dim controleLaitier As CFOEA.ControleLaitierQuarelia = _Elements(i)

                ' Same qualification as 2011: selected, an advice type set, and either SansPesee
                ' or a billed count with a protocol.
                If controleLaitier.Selected And ((controleLaitier.SansPesee = False And controleLaitier.NombreVachesFacturees <> 0 And controleLaitier.TypeProtocoleFacture <> Nothing) Or controleLaitier.SansPesee = True) And controleLaitier.TypeConseilFacture <> Nothing Then

                    ' Création de la Commande.
                    Dim commande As New CFO.Commande()

                    ' As in the other years, a Tiers that is not a Cheptel makes the herd-number
                    ' read throw.
                    Dim cheptel As CEOA.Cheptel = TryCast(controleLaitier.Tiers, CEOA.Cheptel)

                    ' Current-year orders are priced today, and past years at their last day.
                    commande.DateValeur = If(New CBO.Annee(Date.Now) <> an, an.DernierJour, Date.Today)
                    commande.Annee = an
                    commande.MoisCL = periode
                    commande.Prestation = InternalPrestation
                    commande.NumeroTiers = cheptel.NumeroCheptel
                    commande.SecteurCL = controleLaitier.SecteurCL
                    commande.Organisme = InternalOrganisme
                    commande.TypeFacture = controleLaitier.TypeFacture
                    commande.TypePaiement = ""
                    commande.Commentaire = controleLaitier.Commentaire

                    Dim articleCotisationBase As CFO.CdeArticle = Nothing
                    Dim articleBase As New CFO.CdeArticle()
                    Dim articleConseil As New CFO.CdeArticle()
                    Dim articleConseilDeltaEleveur As New CFO.CdeArticle()
                    Dim articleLocationRobot As CFO.CdeArticle = Nothing

                    If controleLaitier.BallmannExemptCotisationBase = False Then
                        ' Ajout de l'article champ "Base".

                        articleCotisationBase = New CFO.CdeArticle()
                        articleCotisationBase.CodeCommande = -1
                        articleCotisationBase.NombreElement = controleLaitier.NombreCotisationBase
                        ' Non-exempt rows get the COT_BASE line, priced at the order date.
                        articleCotisationBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "COT_BASE")

                    End If

                    ' Ajout de l'article champ "A4" ou "AR4"
                    articleBase.CodeCommande = -1
                    articleBase.NombreElement = controleLaitier.NombreVachesFacturees
                    articleBase.Observations = If(controleLaitier.BallmannExemptCotisationBase = True, controleLaitier.LibelleListeControles & " - Cheptel exempt de cotisation", controleLaitier.LibelleListeControles)
                    ' Suffix wording and precedence are the same as in 2011.
                    articleBase.Observations = If(controleLaitier.BallmannDemiCotisationBase = True, controleLaitier.LibelleListeControles & " - Cheptel 1/2 cotisation", articleBase.Observations)

                    Dim locationRobotAutorisee As Boolean = False
                    Dim typeProtocolefacture As CEOA.TypageProtocolePeseeCL = controleLaitier.TypeProtocoleFacture
                    If typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A11 Then
                        ' A11 uses the single VP_A4_11 code from 2011 onward.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AR11 Then
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A9 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A5_9")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AT11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AT_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.B11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_B4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.BR11 Then
                        ' In 2012 only AR11 and BR11 allow rental.
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_BR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Compteur Or typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Lacto Then
                        ' Both CZ11 variants are priced with VP_CZ4_11.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ4_11")
                    ElseIf controleLaitier.SansPesee = False Then
                        ' A weighed row with an unpriced protocol (AR9, or any 12-series type) is
                        ' dropped here and stays in the grid.
                        Continue For 'NEXT - Bizarre!
                    End If
                    ' Ajout de l'article champ 'Conseil'
                    articleConseil.CodeCommande = -1
                    articleConseil.NombreElement = controleLaitier.NombreConseilFacture
                    articleConseilDeltaEleveur.CodeCommande = -1
                    ' The delta article bills the same advice count and is only added if a
                    ' reduction tariff is loaded below.
                    articleConseilDeltaEleveur.NombreElement = controleLaitier.NombreConseilFacture

                    Dim typeConseilFacture As CEOA.TypageConseilCL = controleLaitier.TypeConseilFacture
                    ' No advice line is billed for the Aucun types, though the row itself can
                    ' still be billed.
                    If typeConseilFacture = CEOA.TypageConseilCL.Aucun11 Or typeConseilFacture = CEOA.TypageConseilCL.Aucun5 Or typeConseilFacture = CEOA.TypageConseilCL.Aucun9 Then
                        ' Pas d'article conseil à facturer.
                        articleConseil.Selected = False
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.ElitePlus11 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_EL_11P")
                        ' The ElitePlus, Elite and Pro branches add an R-suffixed delta tariff
                        ' when AvecReductionConseil is set, as in 2011.
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_EL_11PR")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.ElitePlus9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_EL_9P")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_EL_9PR")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Elite11 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_11")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_11R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Elite9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_9")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_9R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro11 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_11")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_11R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_9")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_9R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro5 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_5")
                        If controleLaitier.AvecReductionConseil Then articleConseilDeltaEleveur.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_5R")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp11 Then
                        ' The Simp codes carry no reduction counterpart.
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_11")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_9")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp5 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_5")
                    Else
                        ' Unknown advice types skip the row, leaving it unbilled.
                        Continue For 'NEXT - Bizarre!
                    End If

                    If locationRobotAutorisee = True Then
                        ' Ajout de l'article champ 'Location Préleveur Robot'.
                        If controleLaitier.LocationPreleveurRobot = True And controleLaitier.ExemptLocationPreleveurRobot = False And controleLaitier.NombreLocationPreleveurRobot > 0 Then

                            articleLocationRobot = New CFO.CdeArticle()
                            articleLocationRobot.CodeCommande = -1
                            ' Reads the rental count from controleLaitier, the same row the other
                            ' years reach through _Elements(i).
                            articleLocationRobot.NombreElement = controleLaitier.NombreLocationPreleveurRobot
                            articleLocationRobot.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "LOC_PR_ROB")

                        End If

                    End If

                    ' Validation runs in line order. Each Continue For drops the partly built
                    ' order and keeps the row.
                    If articleCotisationBase IsNot Nothing Then
                        ' Validation de l'article champ 'Base'.
                        If articleCotisationBase.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleCotisationBase)
                    End If
                    ' The protocol line is left out for SansPesee rows.
                    If controleLaitier.SansPesee = False Then
                        ' Validation de l'article champ 'A4' ou 'AR4'.
                        If articleBase.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleBase)
                    End If
                    If articleConseil IsNot Nothing AndAlso articleConseil.TarifArticle IsNot Nothing Then
                        ' Validation de l'article champ 'Conseil'.
                        If articleConseil.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleConseil)
                    End If
                    ' The delta line appears only when its reduction tariff was loaded.
                    If articleConseilDeltaEleveur IsNot Nothing AndAlso articleConseilDeltaEleveur.TarifArticle IsNot Nothing Then
                        ' Validation de l'article champ 'Conseil' deltaEleveur.
                        If articleConseilDeltaEleveur.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleConseilDeltaEleveur)
                    End If
                    If articleLocationRobot IsNot Nothing Then
                        ' Validation de l'article champ 'Location Préleveur Robot'.
                        If articleLocationRobot.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleLocationRobot)
                    End If

                    ' Calcul des totaux et sauvegarde dans la base.
                    commande.RecalculTotaux()

                    ' On a successful save, the row is removed and i = -1 restarts the scan at
                    ' index 0.
                    If commande.SaveToDatabase() Then
                        _Elements.RemoveAt(i)
                        i = -1
                    End If

                End If

            Next

        End Sub

        ''' <summary>
        ''' Bills 2013 rows. There is no delta advice article, the ElitePlus advice types get no
        ''' tariff, CZ11 variants are priced separately again, and AZ11Lacto, BR9 and BZ11Lacto are
        ''' priced, with BR9 joining the rental protocols.
        ''' </summary>
        Private Sub GenerateCommandes_2013(an As CBO.Annee,
                                             periode As String)

            If InternalOrganisme Is Nothing Then Return
            If InternalPrestation Is Nothing Then Return
            If an Is Nothing Then Return
            ' Guards against pricing rows of another year with the 2013 codes.
            If an <> 2013 Then Return

            For i As Integer = 0 To _Elements.Count - 1

                If i > _Elements.Count - 1 Then Exit For 'BREAK

                Dim controleLaitier As CFOEA.ControleLaitierQuarelia = _Elements(i)

                ' Not SansPesee is the same test the earlier years write as SansPesee = False. The
                ' qualification is unchanged from 2011.
                If controleLaitier.Selected And ((Not controleLaitier.SansPesee And controleLaitier.NombreVachesFacturees <> 0 And controleLaitier.TypeProtocoleFacture <> Nothing) Or controleLaitier.SansPesee = True) And controleLaitier.TypeConseilFacture <> Nothing Then

                    ' Création de la Commande.
                    Dim commande As New CFO.Commande()

                    ' A Cheptel Tiers is required, as before.
                    Dim cheptel As CEOA.Cheptel = TryCast(controleLaitier.Tiers, CEOA.Cheptel)

                    ' Date rule as in the other years: the year's last day for past years, today
                    ' for the current year.
                    commande.DateValeur = If(New CBO.Annee(Date.Now) <> an, an.DernierJour, Date.Today)
                    commande.Annee = an
                    commande.MoisCL = periode
                    commande.Prestation = InternalPrestation
                    commande.NumeroTiers = cheptel.NumeroCheptel
                    commande.SecteurCL = controleLaitier.SecteurCL
                    commande.Organisme = InternalOrganisme
                    commande.TypeFacture = controleLaitier.TypeFacture
                    commande.TypePaiement = String.Empty
                    commande.Commentaire = controleLaitier.Commentaire

                    Dim articleCotisationBase As CFO.CdeArticle = Nothing
                    Dim articleBase As New CFO.CdeArticle()
                    Dim articleConseil As New CFO.CdeArticle()
                    Dim articleConseilDeltaEleveur As New CFO.CdeArticle()
                    ' Only four article slots remain. The delta advice article from 2011 and 2012
                    ' is gone.
                    Dim articleLocationRobot As CFO.CdeArticle = Nothing

                    If controleLaitier.BallmannExemptCotisationBase = False Then
                        ' Ajout de l'article champ "Base".

                        articleCotisationBase = New CFO.CdeArticle()
                        articleCotisationBase.CodeCommande = -1
                        articleCotisationBase.NombreElement = controleLaitier.NombreCotisationBase
                        ' The base contribution still goes to every non-exempt row.
                        articleCotisationBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "COT_BASE")

                    End If

                    ' Ajout de l'article champ "A4" ou "AR4"
                    articleBase.CodeCommande = -1
                    articleBase.NombreElement = controleLaitier.NombreVachesFacturees
                    articleBase.Observations = If(controleLaitier.BallmannExemptCotisationBase = True, controleLaitier.LibelleListeControles & " - Cheptel exempt de cotisation", controleLaitier.LibelleListeControles)
                    ' The half-contribution wording overrides the exempt wording, as in 2011 and
                    ' 2012.
                    articleBase.Observations = If(controleLaitier.BallmannDemiCotisationBase = True, controleLaitier.LibelleListeControles & " - Cheptel 1/2 cotisation", articleBase.Observations)

                    Dim locationRobotAutorisee As Boolean = False
                    Dim typeProtocolefacture As CEOA.TypageProtocolePeseeCL = controleLaitier.TypeProtocoleFacture
                    If typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A11 Then
                        ' A11 still uses VP_A4_11 with no department split.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AR11 Then
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.A9 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_A5_9")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AT11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AT_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.B11 Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_B4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.BR11 Then
                        locationRobotAutorisee = True
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_BR4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Compteur Then
                        ' CZ11Compteur and CZ11Lacto get separate codes again (VP_CZ_11_C and
                        ' VP_CZ_11_L), the same codes 2009 used.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ_11_C")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.CZ11Lacto Then
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_CZ_11_L")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.AZ11Lacto Then
                        ' AZ11Lacto is priced for the first time, with code VP_AZ4_11. It does not
                        ' allow rental.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_AZ4_11")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.BR9 Then
                        locationRobotAutorisee = True
                        ' BR9 loads VP_BR9 and allows rental, alongside AR11 and BR11.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_BR9")
                    ElseIf typeProtocolefacture = CEOA.TypageProtocolePeseeCL.BZ11Lacto Then
                        ' BZ11Lacto loads VP_BZ11 and does not allow rental.
                        articleBase.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "VP_BZ11")
                    ElseIf controleLaitier.SansPesee = False Then
                        ' A weighed row whose protocol is not listed is skipped. SansPesee rows
                        ' carry on without a protocol tariff.
                        Continue For 'NEXT - Bizarre!
                    End If
                    ' Ajout de l'article champ 'Conseil'
                    articleConseil.CodeCommande = -1
                    ' One advice article is billed per row, by NombreConseilFacture, with no
                    ' reduction counterpart.
                    articleConseil.NombreElement = controleLaitier.NombreConseilFacture

                    ' ElitePlus11 and ElitePlus9 have no branch in 2013, so rows billed with them fall to
                    ' the Else and are skipped.
                    Dim typeConseilFacture As CEOA.TypageConseilCL = controleLaitier.TypeConseilFacture
                    ' The Aucun types still produce a row with no advice line.
                    If typeConseilFacture = CEOA.TypageConseilCL.Aucun11 Or typeConseilFacture = CEOA.TypageConseilCL.Aucun5 Or typeConseilFacture = CEOA.TypageConseilCL.Aucun9 Then
                        ' Pas d'article conseil à facturer.
                        articleConseil.Selected = False
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Elite11 Then
                        ' Elite, Pro and Simp each map to one code. AvecReductionConseil is not
                        ' consulted in 2013.
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_11")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Elite9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_ELI_9")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro11 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_11")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_9")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Pro5 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_PRO_5")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp11 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_11")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp9 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_9")
                    ElseIf typeConseilFacture = CEOA.TypageConseilCL.Simp5 Then
                        articleConseil.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "CO_SIMP_5")
                    Else
                        ' Advice types with no branch, including the ElitePlus ones, leave the row
                        ' unsaved in the grid.
                        Continue For 'NEXT - Bizarre!
                    End If

                    ' Rental needs AR11, BR11 or BR9 as the billed protocol, plus the row-level
                    ' conditions.
                    If locationRobotAutorisee = True Then
                        ' Ajout de l'article champ 'Location Préleveur Robot'.
                        If controleLaitier.LocationPreleveurRobot = True And controleLaitier.ExemptLocationPreleveurRobot = False And controleLaitier.NombreLocationPreleveurRobot > 0 Then

                            articleLocationRobot = New CFO.CdeArticle()
                            articleLocationRobot.CodeCommande = -1
                            ' The rental quantity is the row's own NombreLocationPreleveurRobot,
                            ' priced with LOC_PR_ROB.
                            articleLocationRobot.NombreElement = _Elements(i).NombreLocationPreleveurRobot
                            articleLocationRobot.TarifArticle = CFO.TarifArticle.Load(commande.DateValeur, commande.CodeOrganisme, "CLAIT", "LOC_PR_ROB")

                        End If

                    End If

                    ' Articles are validated in order, as in 2011 and 2012. A failure drops the
                    ' whole order for this row.
                    If articleCotisationBase IsNot Nothing Then
                        ' Validation de l'article champ 'Base'.
                        If articleCotisationBase.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleCotisationBase)
                    End If
                    ' SansPesee rows never get the protocol line.
                    If Not controleLaitier.SansPesee Then
                        ' Validation de l'article champ 'A4' ou 'AR4'.
                        If articleBase.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleBase)
                    End If
                    ' Only an advice article with a loaded tariff is validated and added, so Aucun
                    ' rows skip this step.
                    If articleConseil IsNot Nothing AndAlso articleConseil.TarifArticle IsNot Nothing Then
                        ' Validation de l'article champ 'Conseil'.
                        If articleConseil.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleConseil)
                    End If
                    If articleLocationRobot IsNot Nothing Then
                        ' Validation de l'article champ 'Location Préleveur Robot'.
                        If articleLocationRobot.Validate() = False Then Continue For 'NEXT - Bizarre!
                        commande.Articles.Add(articleLocationRobot)
                    End If

                    ' Calcul des totaux et sauvegarde dans la base.
                    commande.RecalculTotaux()

                    ' A saved row leaves the collection and the scan restarts. Rows that fail stay
                    ' visible for correction.
                    If commande.SaveToDatabase() Then
                        _Elements.RemoveAt(i)
                        i = -1
                    End If

                End If

            Next

        End Sub

#End Region

    End Class

End Namespace
