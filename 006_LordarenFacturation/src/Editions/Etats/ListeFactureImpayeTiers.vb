' Prints lists of unpaid invoices for one third party, or for each selected unpaid follow-up entry
' in turn. Each organisme gets its own section. CreateDictionnaryFactures filters the invoices and
' groups them into one queue per organisme. OnDocumentPrintPage walks those queues by position and
' prints the address header on a section's first page, then as many invoice rows as fit. On the
' section's last page it adds the total, an optional reply slip and an optional passport notice.
' Rows are dequeued as they print, so a print pass consumes the queues, and
' InternalCalculNombrePages repeats PrintTableauFactures' room checks, so the two must change
' together.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Drawing
Imports GallaTor.Objets.Editions
Imports GallaTor.Extensions
Imports System.Collections.Generic
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Core

Namespace Editions.Etats

   ''' <summary>
   ''' Cette classe permet de créer l'état de la liste des impayés d'un tiers
   ''' </summary>
   Public NotInheritable Class ListeFactureImpayeTiers
      Inherits BaseEtatMulti

#Region "Champs privés"

      ''' <summary>Liste des factures à lister</summary>
      Private _Factures As FactureCollection
      ''' <summary>Listes des factures spécifiques par organisme</summary>
      Private _DicFactures As Dictionary(Of Lordaren.InterServices.Objets.Organisme, Queue(Of Facture))
      ''' <summary>Indique si le commentaire doit être imprimé ou non</summary>
      Private ReadOnly _AvecBlocReponse As Boolean
      ''' <summary>File d'attente de suivis d'impayés</summary>
      Private ReadOnly _Suivis As Queue(Of SuiviImpaye)

      ''' <summary>Collection des organismes</summary>
      Private ReadOnly _ColOrganisme As Lordaren.InterServices.Objets.OrganismeCollection
      ''' <summary>Contient le mode d'impression de la liste de factures</summary>
      Private ReadOnly _Mode As ModeleListeFactureImpaye

      ''' <summary>Organisme courant pour lequel on liste les factures</summary>
      Private _CurrentOrganisme As Lordaren.InterServices.Objets.Organisme
      ''' <summary>Position de l'organisme courant pour lequel on liste les factures</summary>
      Private _OrganismeOffset As Integer
      ''' <summary>Numéro de page de l'organisme courant</summary>
      Private _OrganismeCurrentPage As Integer
      ''' <summary>File d'attente des factures à lister pour l'organisme courant</summary>
      Private _OrganismeFactures As Queue(Of Facture)
      ''' <summary>Montant total restant à payer pour l'organisme courant à lister</summary>
      Private _OrganismeTotalAPayer As Decimal
      ''' <summary>Tiers des factures à lister</summary>
      Private _Tiers As Lordaren.InterServices.Objets.Tiers

#End Region

#Region " Constantes "

      ''' <summary>Hauteur de l'entete (pour la première page)</summary>
      Private Const _HEntetePage1 As Single = 300.0F
      ''' <summary>Hauteur d'une ligne de facture</summary>
      Private Const _HLigne As Single = 40.0F
      'Largeurs absolues des colonnes
      Private Const _LColReference As Single = 90.0F
      Private Const _LColAnnee As Single = 47.0F
      Private Const _LColLibelle As Single = 240.0F
      Private Const _LColTotalTTC As Single = 80.0F
      Private Const _LColTitre As Single = 80.0F
      Private Const _LColRelance As Single = 130.0F
      Private Const _LColResteAPayer As Single = 80.0F
      'Positions X des colonnes
      Private Const _XColReference As Single = 0.0F
      ''' <summary>
      ''' _XColAnnee (90) equals _XColReference plus _LColReference, and _XColLibelle (137) adds
      ''' _LColAnnee (47), so each column starts where the previous one ends.
      ''' </summary>
      Private Const _XColAnnee As Single = 90.0F
      Private Const _XColLibelle As Single = 137.0F
      ''' <summary>
      ''' The derived positions chain the widths: 137 + 240 = 377 for Total TTC, then 457, 537 and
      ''' 667 for Reste à payer. The drawing code runs the last column from 667 to the right edge of
      ''' the margin box.
      ''' </summary>
      Private Const _XColTotalTTC As Single = _XColLibelle + _LColLibelle
      Private Const _XColTitre As Single = _XColTotalTTC + _LColTotalTTC
      Private Const _XColRelance As Single = _XColTitre + _LColTitre
      Private Const _XColResteAPayer As Single = _XColRelance + _LColRelance

#End Region

#Region "Constructeur(s)"

      ''' <summary>Crée une nouvelle instance d'impression listant les factures impayées d'un Tiers donné</summary>
      Public Sub New(factures As VisuFactureCollection, ti As Lordaren.InterServices.Objets.Tiers, orga As Lordaren.InterServices.Objets.OrganismeCollection, mode As ModeleListeFactureImpaye, imprimante As String, nbCopies As Integer, avecBlocReponse As Boolean)
         ' The same base settings are used by all three constructors; only the title differs in
         ' group mode.
         MyBase.New("Liste des impayés d'un tiers", False, 20.0F, New System.Drawing.Printing.Margins(40, 40, 40, 40), imprimante, nbCopies)

         If factures Is Nothing Then
            Throw New ArgumentNullException(NameOf(factures))
         End If

         ' A null collection is rejected first, so the conversion always has input.
         _Factures = factures.ToFactures(False)

         _ColOrganisme = orga
         _Tiers = ti
         _AvecBlocReponse = avecBlocReponse
         _Mode = mode
         ' A null _Suivis marks single-third-party mode, which OnMultiPrintInitialize turns into
         ' HasMoreElements = False.
         _Suivis = Nothing

      End Sub

      ''' <summary>
      ''' Same setup as the previous constructor, but it takes invoices directly and does not check
      ''' for null. A null or empty collection is reported later by CheckDataIsValid.
      ''' </summary>
      Public Sub New(factures As FactureCollection, ti As Lordaren.InterServices.Objets.Tiers, orga As Lordaren.InterServices.Objets.OrganismeCollection, mode As ModeleListeFactureImpaye, imprimante As String, nbCopies As Integer, avecBlocReponse As Boolean)
         MyBase.New("Liste des impayés d'un tiers", False, 20.0F, New System.Drawing.Printing.Margins(40, 40, 40, 40), imprimante, nbCopies)

         _Factures = factures

         _ColOrganisme = orga
         _Tiers = ti
         _AvecBlocReponse = avecBlocReponse
         _Mode = mode

         _Suivis = Nothing

      End Sub

      ''' <summary>Crée une nouvelle instance d'impression listant les factures impayées d'un Tiers donné</summary>
      Public Sub New(suivis As SuiviImpayeCollection, orga As Lordaren.InterServices.Objets.OrganismeCollection, mode As ModeleListeFactureImpaye, imprimante As String, nbCopies As Integer, avecBlocReponse As Boolean)
         ' In group mode the third party and the invoices start empty. OnMultiPrintBeginElement
         ' fills them for each follow-up entry.
         MyBase.New("Liste des impayés d'un groupe de tiers", False, 20.0F, New System.Drawing.Printing.Margins(40, 40, 40, 40), imprimante, nbCopies)

         If suivis Is Nothing Then
            Throw New ArgumentNullException(NameOf(suivis))
         End If

         _Factures = Nothing

         _ColOrganisme = orga
         _Tiers = Nothing
         _AvecBlocReponse = avecBlocReponse
         _Mode = mode

         _Suivis = New Queue(Of SuiviImpaye)

         ' Only selected entries are queued, in the collection's order. An empty result makes
         ' OnMultiPrintInitialize stop the multi-print.
         For Each suivi As SuiviImpaye In suivis
            If suivi.Selected Then
               _Suivis.Enqueue(suivi)
            End If
         Next

      End Sub

#End Region

#Region "Base acceseur(s)"

      ''' <summary>
      ''' Decides, before any element, whether the multi-print has elements at all.
      ''' </summary>
      Protected Overrides Sub OnMultiPrintInitialize(e As EtatMultiPrintEventArgs)
         If e Is Nothing Then
            Throw New ArgumentNullException(NameOf(e))
         End If

         ' HasMoreElements is cleared in single mode (_Suivis is Nothing) and also when no entry
         ' was selected.
         If Not (_Suivis IsNot Nothing AndAlso _Suivis.Count > 0) Then
            e.HasMoreElements = False
         End If

      End Sub

      Protected Overrides Sub OnMultiPrintBeginElement(e As EtatMultiPrintEventArgs)
         ' Each element takes the next follow-up entry and replaces _Factures and _Tiers with its
         ' Cheptel and that Cheptel's loaded invoices. The grouping built afterwards from these
         ' fields therefore reflects only this entry.
         Dim suivi As SuiviImpaye = _Suivis.Dequeue
         _Factures = FactureCollection.Load(suivi.Cheptel)
         _Tiers = suivi.Cheptel
      End Sub

      Protected Overrides Sub OnMultiPrintEndElement(e As EtatMultiPrintEventArgs)
         If e Is Nothing Then
            Throw New ArgumentNullException(NameOf(e))
         End If

         ' The check runs after each element, so the last queued entry is printed before
         ' HasMoreElements is cleared.
         If _Suivis.Count <= 0 Then
            e.HasMoreElements = False
         End If

      End Sub

      Protected Overrides Sub OnMultiPrintTerminate(e As EtatMultiPrintEventArgs)
      End Sub

      ''' <summary>
      ''' Rejects the print with a prompt in three cases: no invoices, no third party, or no invoice
      ''' left after filtering. The third check needs the grouped queues, so they are built here.
      ''' </summary>
      Protected Overrides Function CheckDataIsValid() As Boolean

         ' A Nothing collection, which the second constructor can pass through, is reported the
         ' same way as an empty one.
         If _Factures Is Nothing OrElse _Factures.Count = 0 Then
            PromptInfoNoElement()
            Return False
         End If

         If _Tiers Is Nothing Then
            PromptParamNotInitialized(NameOf(Lordaren.InterServices.Objets.Tiers))
            Return False
         End If

         CreateDictionnaryFactures()

         ' The dictionary is empty when every invoice is paid, or belongs to an organisme absent
         ' from a non-empty _ColOrganisme, or, in BloquePasseportIpg mode, is not IPG.
         If _DicFactures.Count = 0 Then
            PromptInfoNoElement()
            Return False
         End If

         Return True

      End Function

      ''' <summary>
      ''' Groups the unpaid invoices into one queue per organisme, oldest creation date first.
      ''' </summary>
      Private Sub CreateDictionnaryFactures()
         Dim dicOrga As New Dictionary(Of String, Lordaren.InterServices.Objets.Organisme)

         'création dictionnaire d'organisme
         If _ColOrganisme IsNot Nothing AndAlso _ColOrganisme.Count > 0 Then
            Dim o As Lordaren.InterServices.Objets.Organisme
            For Each o In _ColOrganisme
               ' For a duplicate identifier the first organisme is kept. A missing or empty
               ' _ColOrganisme leaves dicOrga empty, and the query below reads that as no
               ' organisme filter.
               If Not dicOrga.ContainsKey(o.IdOrganisme) Then
                  dicOrga.Add(o.IdOrganisme, o)
               End If
            Next
         End If

         'tri par date de création
         Dim filteredFacts As IEnumerable(Of Facture) = From f In _Factures
                                                        Where f.Etat = EtatFacture.Impaye _
                                                        And (dicOrga.Count = 0 Or dicOrga.ContainsKey(f.CodeOrganisme))
                                                        Order By f.DateCreation

         'Select pour ne rien modifier dans la vue
         Dim sortedFacts As IEnumerable(Of Facture) = From f In filteredFacts
                                                      Select f

         ' A fresh dictionary is created on each call, which replaces queues drained by an earlier
         ' print pass.
         _DicFactures = New Dictionary(Of Lordaren.InterServices.Objets.Organisme, Queue(Of Facture))

         'création dictionnaire de factures
         If sortedFacts.Any Then
            For Each f As Facture In sortedFacts
               ' In BloquePasseportIpg mode only IPG invoices are kept; in any other mode the
               ' condition lets every filtered invoice through.
               If Not _Mode = ModeleListeFactureImpaye.BloquePasseportIpg OrElse f.IsIpg Then
                  Dim o As Lordaren.InterServices.Objets.Organisme = f.Organisme

                  ' Invoices of EDE67, EDE68, CRAEL and CARAE are filed under the CAIAE organisme
                  ' so they print in one section. Whether they really merge depends on how
                  ' Organisme compares as a dictionary key.
                  Select Case o.IdOrganisme
                     Case "EDE67", "EDE68", "CRAEL", "CARAE"
                        o = Lordaren.InterServices.Objets.Organisme.GetOrganisme("CAIAE")
                     Case Else
                        'do nothing
                  End Select


                  ' A queue is created on the first invoice of each organisme, so keys are added
                  ' in order of first appearance by creation date.
                  If Not _DicFactures.ContainsKey(o) Then
                     _DicFactures.Add(o, New Queue(Of Facture))
                  End If

                  ' Totals are recomputed on each kept invoice before it is queued, ahead of the
                  ' MontantTotal and RestePayer reads in PrintTableauFactures.
                  f.RecalculTotaux()
                  _DicFactures(o).Enqueue(f)
               End If
            Next
         End If

      End Sub

      ''' <summary>
      ''' Simulates the page layout of the current organisme's queue and returns how many pages that
      ''' section needs.
      ''' </summary>
      Protected Overrides Function InternalCalculNombrePages(e As EtatPrintPageEventArgs) As Integer
         If e Is Nothing Then
            Throw New ArgumentNullException(NameOf(e))
         End If

         ' The simulation counts down from the full page height using the same reserves as the
         ' room check in PrintTableauFactures.
         Dim totHeight As Single = e.MarginBounds.Height
         Dim posY As Single
         Dim currentLine As Integer = 0
         Dim currentPage As Integer = 1

         'est appelée avant OnDocumentBeginPrint
         'donc si aucun organisme trouvé => init dico
         If _CurrentOrganisme Is Nothing Then
            ' Before any page is printed no organisme is current, so the queues are built and a
            ' placeholder count of 1 is returned. OnDocumentBeginPrint sets _CurrentOrganisme back
            ' to Nothing so this branch is reached again.
            CreateDictionnaryFactures()
            Return 1
         End If

         'calcul de la place restante pour les lignes de factures lorsque l'en-tête et le total apparaissent
         For i As Integer = _OrganismeFactures.Count To 1 Step -1
            'initialisation des données de calcul pour une nouvelle page
            If currentLine = 0 Then
               'hauteur restante pour poser les factures = hauteur totale - entête - total TTC - bas de page
               posY = totHeight - _HLigne - _HLigne - _HLigne - HauteurPiedPage
               'si 1ère page: retire la hauteur d'entête Organisme et Tiers
               If currentPage = 1 Then
                  ' Must match the 300 added by PrintEnteteAdresse. The reply slip and notice
                  ' heights are kept only for the last row, as in PrintTableauFactures.
                  posY -= _HEntetePage1
               End If
            End If

            'pose 1 ligne de facture
            currentLine += 1
            ' Here i is the number of invoices not yet placed, counting this one. The break test
            ' below checks whether one more row fits, and when i = 2 that next row is the last, so
            ' HauteurBlocsFin is reserved with it.
            posY -= _HLigne

            '3. Passe à la ligne suivante
            If i > 1 AndAlso posY - _HLigne - If(i = 2, HauteurBlocsFin(), 0.0F) < 0.0F Then
               'pas la place pour une facture de plus, saut de page
               currentLine = 0
               ' Example with a margin height of 1000, a footer of 40 and no closing blocks: page
               ' 1 starts at 1000 - 120 - 40 - 300 = 540 and breaks after 13 rows, since 540 -
               ' 13×40 = 20 and 20 - 40 < 0. Later pages start at 840 and hold 21 rows, the same
               ' counts PrintTableauFactures reaches.
               currentPage += 1
            End If

         Next

         ' The count covers only the current organisme, because _OrganismeFactures holds just its
         ' queue.
         Return currentPage

      End Function

      ''' <summary>
      ''' Moves back to the first organisme's first page. Clearing _CurrentOrganisme makes the next
      ''' InternalCalculNombrePages call rebuild the queues that an earlier pass emptied.
      ''' </summary>
      Protected Overrides Sub OnDocumentBeginPrint(e As System.Drawing.Printing.PrintEventArgs)
         _OrganismeOffset = 0
         _OrganismeCurrentPage = 1
         _CurrentOrganisme = Nothing
      End Sub

      Protected Overrides Sub OnDocumentQueryPageSettings(e As System.Drawing.Printing.QueryPageSettingsEventArgs)
      End Sub

      ''' <summary>
      ''' Prints one page of the current section and advances either to the next page of that
      ''' section or to the next organisme.
      ''' </summary>
      Protected Overrides Sub OnDocumentPrintPage(e As EtatPrintPageEventArgs)
         If e Is Nothing Then
            Throw New ArgumentNullException(NameOf(e))
         End If

         Dim posY As Single = 0

         ' Sections are picked by position among the dictionary keys. _OrganismeOffset only
         ' advances once a section's queue is empty, so each section fills consecutive pages.
         _CurrentOrganisme = _DicFactures.Keys(_OrganismeOffset)
         If _OrganismeCurrentPage = 1 Then
            ' The header, the queue and the running total are set up only on a section's first
            ' page, so every organisme starts on a new page with its own logo.
            posY = PrintEnteteAdresse(posY, _Tiers, _Tiers.AdresseCourrier, _CurrentOrganisme, e)

            ' _OrganismeFactures is the same queue object stored in _DicFactures, so the dequeuing
            ' in PrintTableauFactures empties the dictionary's queues too.
            _OrganismeFactures = _DicFactures(_CurrentOrganisme)
            _OrganismeTotalAPayer = 0D

            ' This must come after _OrganismeFactures is assigned and before PrintTableauFactures
            ' dequeues rows, so the page count covers the whole section.
            CalculerNombrePages(e)
         End If

         posY = PrintTableauFactures(posY, e)

         ' test si toute les factures sont imprimées
         If _OrganismeFactures.Count = 0 Then
            ' The closing blocks print only on the section's last page, where PrintTableauFactures
            ' has already kept room for them.
            posY = PrintTotal(posY, e)
            If _AvecBlocReponse Then
               posY = PrintBlocReponse(posY, e)
            End If

            If _Mode = ModeleListeFactureImpaye.BloquePasseportIpg Then
               PrintInfoBlocagePasseport(posY, e)
            End If

            ' Footer page numbers restart at 1 for each organisme because _OrganismeCurrentPage is
            ' reset below.
            PrintBasDePage(e, _CurrentOrganisme.LibelleLong, _OrganismeCurrentPage)
            _OrganismeOffset += 1
            _OrganismeCurrentPage = 1
            _OrganismeTotalAPayer = 0D
         Else
            PrintBasDePage(e, _CurrentOrganisme.LibelleLong, _OrganismeCurrentPage)
            _OrganismeCurrentPage += 1
         End If

         ' Printing continues while rows remain in this section or sections remain after it. Once
         ' the last section is finished, the offset equals the key count and printing stops.
         e.HasMorePages = (_OrganismeFactures.Count <> 0 Or _OrganismeOffset < _DicFactures.Count)

      End Sub

      Protected Overrides Sub OnDocumentEndPrint(e As System.Drawing.Printing.PrintEventArgs)
      End Sub

#End Region

#Region "Méthodes privées"

      ''' <summary>Procédure qui imprime l'en-tête de l'organisme et les coordonnées du tiers</summary>
      Private Function PrintEnteteAdresse(initPosY As Single, ti As Lordaren.InterServices.Objets.Tiers, adresse As IAdresse, orga As Lordaren.InterServices.Objets.Organisme, e As EtatPrintPageEventArgs) As Single
         ' Drawing uses fixed coordinates from the top of the page; initPosY only feeds the
         ' returned value, so this header belongs at the top of a page.
         Dim posY As Single = initPosY
         Dim totMargeW As Single = e.MarginBounds.Width

         'logo de l'organisme
         Select Case orga.CodeComptabilite
            ' The logo is chosen by the accounting code. ATM prints none, and any unlisted code
            ' throws, so a new accounting type needs a case here before its sections can print.
            Case "CAB"
               Dim logo As Image = My.Resources.LogoCA67_New
               DrawImage(logo, 30, 0, 120, 135)
            Case "GDB"
               Dim logo As Image = My.Resources.GDS67
               DrawImage(logo, 0, 0, 180, 72)
            Case "CRA"
               Dim logo As Image = My.Resources.LogoCRA_New
               DrawImage(logo, 30, 0, 120, 135)
            Case "CAR"
               Dim logo As Image = My.Resources.LogoCARA
               DrawImage(logo, 30, 0, 120, 136)
            Case "CAI"
               Dim logo As Image = My.Resources.LogoCAIA
               DrawImage(logo, 30, 0, 120, 136)
            Case "ALV"
               Dim logo As Image = My.Resources.LogoCAIA
               DrawImage(logo, 30, 0, 120, 136)
               ' ALV adds a second logo aligned to the right margin, 85 units in from its edge.
               Dim logoVolaille As Image = My.Resources.QuareliaVolaille
               DrawImage(logoVolaille, totMargeW - 85.0F, 0.0F, 80.0F, 64.0F)
            Case "GDS"
               Dim logo As Image = My.Resources.LogoGdsQuarelia
               DrawImage(logo, 0, 0, 180, 60)
            Case "ATM"
               'pas de logo
            Case Else
               Throw New InvalidOperationException("Aucun logo n'est défini pour la comptabilité de type '{0}'.".ToFormatInvariant(orga.CodeComptabilite))
         End Select

         'création des polices de caractères
         Using police As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
            Using policeService As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
               Using policeValeur As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)
                  Using policeLibelle As New Font("Arial", 10, FontStyle.Underline, GraphicsUnit.Point)
                     Using policeAdresse As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)

                        ' The service name sits under the logo area at y 135; the recipient
                        ' address block starts at x 365.
                        DrawString(orga.NomService, policeService, Brushes.Black, New RectangleF(0, 135, 180, 15), TxtAlignMiddleCenter)
                        DrawString(adresse.AdresseCompleteFormatted, policeAdresse, Brushes.Black, New RectangleF(365, 140, totMargeW - 60, 160), TxtAlignTopLeft)

                        ' The contact lines are stacked every 25 units from y 160 to y 235.
                        DrawString("N° de tiers :", policeLibelle, Brushes.Black, New RectangleF(0, 160, 90, 25), TxtAlignTopLeft)
                        DrawString(ti.FormattedNumeroTiers, policeValeur, Brushes.Black, New RectangleF(90, 160, 200, 25), TxtAlignTopLeft)
                        DrawString("Téléphone 1 :", policeLibelle, Brushes.Black, New RectangleF(0, 185, 100, 25), TxtAlignTopLeft)
                        DrawString(ti.Telephone1Formatted, policeValeur, Brushes.Black, New RectangleF(100, 185, 200, 25), TxtAlignTopLeft)
                        DrawString("Télephone 2 :", policeLibelle, Brushes.Black, New RectangleF(0, 210, 100, 25), TxtAlignTopLeft)
                        DrawString(ti.Telephone2Formatted, policeValeur, Brushes.Black, New RectangleF(100, 210, 200, 25), TxtAlignTopLeft)
                        DrawString("N° de fax :", policeLibelle, Brushes.Black, New RectangleF(0, 235, 100, 25), TxtAlignTopLeft)
                        DrawString(ti.FaxFormatted, policeValeur, Brushes.Black, New RectangleF(100, 235, 200, 25), TxtAlignTopLeft)

                        ' The controller line appears only for EDE organismes whose third party
                        ' has a controller name, and never in BloquePasseportIpg mode.
                        If orga.EstEde AndAlso (Not String.IsNullOrEmpty(ti.NomAgentCL) And Not _Mode = ModeleListeFactureImpaye.BloquePasseportIpg) Then
                           DrawString("N° contrôleur :", policeLibelle, Brushes.Black, New RectangleF(0, 270, 110, 30), TxtAlignTopLeft)
                           DrawString(ti.NomAgentCL, policeValeur, Brushes.Black, New RectangleF(110, 270, 400, 30), TxtAlignTopLeft)
                        End If

                        ' The date box reuses _HEntetePage1 (300) as its width and right-aligns
                        ' the current date, not an invoice date.
                        DrawString("Villebourg, le {0}".ToFormatInvariant(DateTime.Now.ToShortDateString), police, Brushes.Black, New RectangleF(totMargeW - _HEntetePage1, 270, _HEntetePage1, 30), TxtAlignTopRight)

                     End Using
                  End Using
               End Using
            End Using
         End Using

         ' The position always advances by _HEntetePage1, the same height
         ' InternalCalculNombrePages removes on a section's first page.
         Return posY + _HEntetePage1

      End Function

      ''' <summary>Procédure qui effectue l'impression du tableau de factures</summary>
      ''' <remarks>Appelée depuis la méthode EndPrint, cette procédure effectue l'impression de la page courante au niveau
      ''' des factures. Elle permet également la gestion des sauts de pages avant l'impression du bas de page</remarks>
      Private Function PrintTableauFactures(ByVal initPosY As Single, ByVal e As EtatPrintPageEventArgs) As Single
         ' The title and column header are drawn on every call, so each page of a section repeats
         ' them. Rows are then printed until the room check fails or the queue is empty.
         Dim posY As Single = initPosY
         Dim totMargeW As Single = e.MarginBounds.Width
         Dim totMargeH As Single = e.MarginBounds.Height

         'création des polices de caractères
         Using titrePolice As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
            Using enTetes As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
               Using totalPlice As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
                  Using policeReporteignement As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)
                     Using policeTitre As New Font("Arial", 16, FontStyle.Bold Or FontStyle.Italic)

                        'Tableau de facture
                        'creation du titre tableau

                        Dim titreTxt As String
                        ' Both titles show today's date; the passport mode names IPG/CPB invoices
                        ' only.
                        If _Mode = ModeleListeFactureImpaye.BloquePasseportIpg Then
                           titreTxt = String.Format("Liste des factures IPG/CPB impayées au {0}", DateTime.Now.ToShortDateString)
                        Else
                           titreTxt = String.Format("Liste des factures impayées au {0}", DateTime.Now.ToShortDateString)
                        End If

                        ' The title frame is inset by 50 on each side and is one line high.
                        DrawCurvedRectangle(Pens.Black, New RectangleF(50, posY, totMargeW - 100, 30), 10)
                        DrawString(titreTxt, policeTitre, Brushes.Black, New RectangleF(50, posY, totMargeW - 100, 30), TxtAlignMiddleCenter)


                        ' The grey header row starts one line below the title.
                        posY += _HLigne

                        FillRectangle(Brushes.LightGray, New RectangleF(0, posY, e.MarginBounds.Width, _HLigne))
                        'création du cadre pour la ligne
                        DrawLine(Pens.Black, 0, posY, e.MarginBounds.Width, posY)
                        DrawLine(Pens.Black, 0, posY + _HLigne, e.MarginBounds.Width, posY + _HLigne)
                        DrawLine(Pens.Black, 0, posY, 0, posY + _HLigne)
                        ' The year column's left edge is written here as 90, which equals
                        ' _XColAnnee.
                        DrawLine(Pens.Black, 90, posY, 90, posY + _HLigne)
                        DrawLine(Pens.Black, _XColLibelle, posY, _XColLibelle, posY + _HLigne)
                        DrawLine(Pens.Black, _XColTotalTTC, posY, _XColTotalTTC, posY + _HLigne)
                        DrawLine(Pens.Black, _XColTitre, posY, _XColTitre, posY + _HLigne)
                        DrawLine(Pens.Black, _XColRelance, posY, _XColRelance, posY + _HLigne)
                        DrawLine(Pens.Black, _XColResteAPayer, posY, _XColResteAPayer, posY + _HLigne)
                        DrawLine(Pens.Black, e.MarginBounds.Width, posY, e.MarginBounds.Width, posY + _HLigne)

                        DrawString("Type" + Environment.NewLine + "Référence", enTetes, Brushes.Black, New RectangleF(0, posY, 90, _HLigne), TxtAlignMiddleCenter)
                        DrawString("Année", enTetes, Brushes.Black, New RectangleF(90, posY, _LColAnnee, _HLigne), TxtAlignMiddleCenter)
                        DrawString("Détail de la prestation", enTetes, Brushes.Black, New RectangleF(_XColLibelle, posY, _LColLibelle, _HLigne), TxtAlignMiddleCenter)
                        DrawString("Total TTC", enTetes, Brushes.Black, New RectangleF(_XColTotalTTC, posY, 80, _HLigne), TxtAlignMiddleCenter)
                        DrawString("N° titre CA" + Environment.NewLine + "Date titre", enTetes, Brushes.Black, New RectangleF(_XColTitre, posY, 80, _HLigne), TxtAlignMiddleCenter)
                        DrawString("Date dernière relance" + Environment.NewLine + "Type relance", enTetes, Brushes.Black, New RectangleF(_XColRelance, posY, _LColRelance, _HLigne), TxtAlignMiddleCenter)
                        DrawString("Reste à payer", enTetes, Brushes.Black, New RectangleF(_XColResteAPayer, posY, 80, _HLigne), TxtAlignMiddleCenter)

                        'Contenu du tableau
                        'test si la page est plein
                        While _OrganismeFactures.Count > 0
                           'Si la page est pleine alors on sort de la boucle
                           If (posY + _HLigne + _HLigne + _HLigne + HauteurPiedPage + If(_OrganismeFactures.Count = 1, HauteurBlocsFin(), 0.0F)) > totMargeH Then Exit While
                           ' The room check above keeps space for this row, two more lines and the
                           ' footer, plus the closing blocks for the last row.
                           posY += _HLigne
                           ' Example with a margin height of 1000, a footer of 40 and no closing
                           ' blocks: on a first page posY is 340 after the title. A row is
                           ' accepted while posY + 160 ≤ 1000, so checks pass for posY 340 through
                           ' 820 and 13 rows print, matching InternalCalculNombrePages.
                           Dim f As Facture = _OrganismeFactures.Dequeue

                           ' Only the bottom border is drawn; the row's top edge is the previous
                           ' row's bottom line or the header's.
                           DrawLine(Pens.Black, 0, posY + _HLigne, e.MarginBounds.Width, posY + _HLigne)

                           DrawLine(Pens.Black, 0, posY, 0, posY + _HLigne)
                           DrawLine(Pens.Black, 90, posY, 90, posY + _HLigne)
                           DrawLine(Pens.Black, _XColLibelle, posY, _XColLibelle, posY + _HLigne)
                           DrawLine(Pens.Black, _XColTotalTTC, posY, _XColTotalTTC, posY + _HLigne)
                           DrawLine(Pens.Black, _XColResteAPayer, posY, _XColResteAPayer, posY + _HLigne)
                           DrawLine(Pens.Black, _XColTitre, posY, _XColTitre, posY + _HLigne)
                           DrawLine(Pens.Black, _XColRelance, posY, _XColRelance, posY + _HLigne)
                           DrawLine(Pens.Black, e.MarginBounds.Width, posY, e.MarginBounds.Width, posY + _HLigne)

                           ' An invoice with a title shows only its type here, because its title
                           ' number has its own column. Other invoices add their full order number
                           ' on a second line.
                           If f.HasTitre Then
                              DrawString(f.LibelleTypeFacture, titrePolice, Brushes.Black, New RectangleF(0, posY, 90, _HLigne), TxtAlignMiddleCenter)
                           Else
                              DrawString(String.Format("{0}" + Environment.NewLine + "{1}", f.LibelleTypeFacture, f.LibelleNumeroOrdreComplet), titrePolice, Brushes.Black, New RectangleF(0, posY, 90, _HLigne), TxtAlignMiddleCenter)

                           End If

                           DrawString(f.LibelleAnnee, titrePolice, Brushes.Black, New RectangleF(90, posY, _LColAnnee, _HLigne), TxtAlignMiddleCenter)
                           If String.IsNullOrEmpty(f.LibelleAnneeMoisCL) Then
                              DrawString(f.LibelleTypePrestation, titrePolice, Brushes.Black, New RectangleF(_XColLibelle, posY, _LColLibelle, _HLigne), TxtAlignMiddleCenter)
                           Else
                              DrawString(String.Format("{0}" + Environment.NewLine + "{1}", f.LibelleTypePrestation, f.LibelleAnneeMoisCL), titrePolice, Brushes.Black, New RectangleF(_XColLibelle, posY, _LColLibelle, _HLigne), TxtAlignMiddleCenter)
                           End If

                           DrawString(f.MontantTotal.ToCurrencyString(), titrePolice, Brushes.Black, New RectangleF(_XColTotalTTC, posY, 80, _HLigne), TxtAlignMiddleRight)
                           ' The title and reminder cells stay blank when the invoice has no title
                           ' or no reminder.
                           If f.HasTitre Then
                              DrawString(String.Format("n° {0}" + Environment.NewLine + "{1}", f.LibelleNumeroTitre, f.DateTitre.ToShortDateString), titrePolice, Brushes.Black, New RectangleF(_XColTitre, posY, 80, _HLigne), TxtAlignMiddleCenter)
                           End If
                           If f.HasRelance Then
                              DrawString(String.Format("{0}" + Environment.NewLine + "{1}", f.DateDerniereRelance.ToShortDateString, f.LibelleTypeDerniereRelance), titrePolice, Brushes.Black, New RectangleF(_XColRelance, posY, _LColRelance, _HLigne), TxtAlignMiddleCenter)
                           End If
                           DrawString(f.RestePayer.ToCurrencyString(), totalPlice, Brushes.Black, New RectangleF(_XColResteAPayer, posY, 80, _HLigne), TxtAlignMiddleRight)
                           ' The total builds up across all pages of the section.
                           ' OnDocumentPrintPage resets it on the section's first page and after
                           ' its last one.
                           _OrganismeTotalAPayer += f.RestePayer
                        End While

                        ' Rows left in the queue mean the room check stopped the loop. When only
                        ' the last row is left, it may fit alone but not with HauteurBlocsFin, so
                        ' it moves to the next page together with the closing blocks.
                        If _OrganismeFactures.Count > 0 Then
                           'Encart suite à la page n
                           posY += _HLigne
                           ' The next page number is the current one plus one, because
                           ' OnDocumentPrintPage increments _OrganismeCurrentPage after this
                           ' returns.
                           DrawString(String.Format("Suite à la page {0}", Me._OrganismeCurrentPage + 1), policeReporteignement, Brushes.Black, New RectangleF(0, posY, totMargeW, _HLigne), TxtAlignMiddleRight)
                        End If

                     End Using
                  End Using
               End Using
            End Using
         End Using

         ' The returned value is the top of the last line drawn, which PrintTotal moves one line
         ' down from.
         Return posY

      End Function

      ''' <summary>Hauteur des blocs imprimés après le total (bloc réponse 80 + 160, information passeport 80 + 80)</summary>
      Private Function HauteurBlocsFin() As Single
         ' With both flags set the reserve is 240 + 160 = 400. The 240 comes from _LColLibelle,
         ' whose value equals the reply block's 80 + 160 advance, so changing that column width
         ' also changes this reserve.
         Dim h As Single = 0.0F
         If _AvecBlocReponse Then h += _LColLibelle
         If _Mode = ModeleListeFactureImpaye.BloquePasseportIpg Then h += 160.0F
         Return h
      End Function

      Private Function PrintTotal(initPosY As Single, e As EtatPrintPageEventArgs) As Single
         ' The returned value is the top of the total line, not its bottom, so the following
         ' blocks measure their 80-unit gap from there.
         Dim posY As Single = initPosY
         Dim totMargeW As Single = e.MarginBounds.Width

         'Total à payer
         posY += _HLigne
         'création des polices de caractères
         Using itemTxt As New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            Using totalPlice As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)

               ' The frame covers only the Reste à payer column, directly under the row amounts.
               DrawLine(Pens.Black, _XColResteAPayer, posY, _XColResteAPayer, posY + _HLigne)
               DrawLine(Pens.Black, totMargeW, posY, totMargeW, posY + _HLigne)
               DrawLine(Pens.Black, _XColResteAPayer, posY + _HLigne, totMargeW, posY + _HLigne)

               DrawString(_OrganismeTotalAPayer.ToCurrencyString, totalPlice, Brushes.Black, New RectangleF(_XColResteAPayer, posY, totMargeW - _XColResteAPayer, _HLigne), TxtAlignMiddleRight)

               ' Payment details come from the organisme's accounting options in force today.
               Dim opts As Lordaren.InterServices.Objets.OptionsComptabilite = _CurrentOrganisme.Comptabilite.GetOptions(DateTime.Now)
               Dim txt As String
               ' The IBAN and BIC line is added only when an IBAN is set.
               If String.IsNullOrEmpty(opts.Iban) Then
                  txt = "Somme à règler par chèque à l'ordre de : {0}" + Environment.NewLine + "Ou par virement sur le compte {1} n°{2}"
                  DrawString(txt.ToFormatInvariant(opts.OrdreCheque, opts.DomiciliationRib, opts.ReleveIdentiteBancaire), totalPlice, Brushes.Black, New RectangleF(0, posY, _XColResteAPayer, 60), TxtAlignMiddleLeft)
               Else
                  txt = "Somme à règler par chèque à l'ordre de : {0}" + Environment.NewLine + "Ou par virement sur le compte {1} n°{2}" + Environment.NewLine + "IBAN : {3}    -    BIC : {4}"
                  DrawString(txt.ToFormatInvariant(opts.OrdreCheque, opts.DomiciliationRib, opts.ReleveIdentiteBancaire, opts.Iban, opts.Bic), totalPlice, Brushes.Black, New RectangleF(0, posY, _XColResteAPayer, 60), TxtAlignMiddleLeft)
               End If

            End Using
         End Using

         Return posY

      End Function

      Private Function PrintBlocReponse(initPosY As Single, e As EtatPrintPageEventArgs) As Single
         ' The position advances 80 for spacing and 160 for the box, 240 in total, which must stay
         ' equal to the reserve in HauteurBlocsFin.
         Dim posY As Single = initPosY
         Dim totMargeW As Single = e.MarginBounds.Width

         'espace
         posY += 80
         Using itemTxt As New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            'infos pour la feuille retour
            DrawCurvedRectangle(Pens.Black, New RectangleF(20, posY - 20, totMargeW - _HLigne, 160), 25)
            ' Four option lines follow at 20-unit steps (the 40 step is written as _HLigne), each
            ' starting with the same Unicode symbol as a box to tick.
            DrawString(Char.ConvertFromUtf32(&H25A1) + " Paiement ce jour avec un chèque d'un montant de _________ € (2 factures au moins, cotisation bovine en priorité).", itemTxt, Brushes.Black, New RectangleF(50, posY, totMargeW - 50, 20), TxtAlignMiddleLeft)
            DrawString(Char.ConvertFromUtf32(&H25A1) + " Demande d'échéancier avec courrier de demande qui est adressé à M. l'agent comptable.", itemTxt, Brushes.Black, New RectangleF(50, posY + 20, totMargeW - 50, 20), TxtAlignMiddleLeft)
            DrawString(Char.ConvertFromUtf32(&H25A1) + " Echéancier en cours.", itemTxt, Brushes.Black, New RectangleF(50, posY + _HLigne, totMargeW - 50, 20), TxtAlignMiddleLeft)
            DrawString(Char.ConvertFromUtf32(&H25A1) + " Pas de paiement, ni de demande d'échéancier.", itemTxt, Brushes.Black, New RectangleF(50, posY + 60, totMargeW - 50, 20), TxtAlignMiddleLeft)
            ' The date and the two signatures share one line, split into thirds of the width less
            ' 50.
            DrawString("Date :", itemTxt, Brushes.Black, New RectangleF(50, posY + 80, (totMargeW - 50) / 3, 20), TxtAlignMiddleLeft)
            DrawString("Signature agent :", itemTxt, Brushes.Black, New RectangleF((totMargeW - 50) / 3, posY + 80, (totMargeW - 50) / 3, 20), TxtAlignMiddleLeft)
            DrawString("Signature éleveur :", itemTxt, Brushes.Black, New RectangleF((totMargeW - 50) / 3 * 2, posY + 80, (totMargeW - 50) / 3, 20), TxtAlignMiddleLeft)
            posY = posY + 160
         End Using

         Return posY

      End Function

      Private Function PrintInfoBlocagePasseport(initPosY As Single, e As EtatPrintPageEventArgs) As Single
         ' The position advances 80 for spacing and 80 for the red frame, matching the 160
         ' reserved by HauteurBlocsFin. OnDocumentPrintPage ignores the returned position because
         ' nothing prints after this block.
         Dim posY As Single = initPosY
         Dim totMargeW As Single = e.MarginBounds.Width

         posY += 80
         DrawCurvedRectangle(Pens.Red, New RectangleF(20, posY, totMargeW - 20, 80), 25)

         Using itemTxt As New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            Using itemTxtBold As New Font("Arial", 9, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Point)

               DrawString("Information :", itemTxtBold, Brushes.Red, New RectangleF(50, posY, totMargeW - 50, 20), TxtAlignMiddleLeft)
               ' The message box is one line high, 40 units, under the red heading.
               DrawString("Cette liste ne comporte que les impayés IPG/CPB de la Chambre d'Agriculture. Il est possible que d'autres factures restent impayées au niveau de la Chambre d'Agriculture ou du GDS. Pour recevoir à nouveau vos passeports/ASDA, il faudra d'abord règler les factures ci-dessus, ainsi que les éventuels impayés du GDS.", itemTxt, Brushes.Red, New RectangleF(50, posY + 20, totMargeW - 50, _HLigne), TxtAlignMiddleLeft)

            End Using
         End Using

         posY += 80

         Return posY

      End Function

#End Region

   End Class

End Namespace
