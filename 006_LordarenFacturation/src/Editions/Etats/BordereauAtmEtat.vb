' Lays out and prints an A.T.M reversal slip as a paged report. Cover pages show the slip's
' general characteristics and one C.V.O summary table per detail entry. Element pages follow,
' listing either the slip's sub-slips and invoices or its invoices grouped per tiers and year,
' depending on the chosen model. OnDocumentBeginPrint copies the source data into four queues,
' which are the state shared across page events: each OnDocumentPrintPage call dequeues only what
' fits and requests another page while anything is left. InternalCalculNombrePages replays the
' same fitting rules on the queue contents to predict the page total, so it and the print methods
' must change together.
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports System.Drawing
Imports System.Drawing.Printing
Imports GallaTor.Objets.References

Namespace Editions.Etats

    ''' <summary>
    ''' Etat qui présente le détail d'un bordereau de reversement A.T.M.
    ''' </summary>
    Public NotInheritable Class BordereauAtmEtat
        Inherits BaseComptabiliteEtat

        ''' <summary>
        ''' Becomes True once the cover's detail queue has been drained, marking the switch from
        ''' cover pages to element pages. It is reset to False at the start of each print run and
        ''' read by OnDocumentQueryPageSettings.
        ''' </summary>
        Private _IsPrintingElements As Boolean
        ''' <summary>
        ''' Direct invoices of the slip, filled only for the BordereauxTitres model. PrintPageDetail
        ''' dequeues each one as it is printed, so the count is what still remains to print.
        ''' </summary>
        Private ReadOnly _Factures As Queue(Of BilanCvoFacture) = New Queue(Of BilanCvoFacture)
        ''' <summary>
        ''' Sub-slips of the slip, filled only for the BordereauxTitres model. They print before the
        ''' direct invoices because OnDocumentPrintPage checks this queue first.
        ''' </summary>
        Private ReadOnly _Bordereaux As Queue(Of BilanCvoBordereau) = New Queue(Of BilanCvoBordereau)
        ''' <summary>
        ''' Invoice groups, one per tiers/year key, filled only for the Cheptels model and queued in
        ''' key order. Each group supplies its own aggregated C.V.O totals through BilanCvo.
        ''' </summary>
        Private ReadOnly _Cheptels As Queue(Of FactureCollection) = New Queue(Of FactureCollection)
        ''' <summary>
        ''' Per-campaign detail entries shown on the cover pages, filled for both models.
        ''' PrintDetails drains this queue, and its becoming empty is what ends the cover and starts
        ''' the element pages.
        ''' </summary>
        Private ReadOnly _Details As Queue(Of BordereauAtmDetail) = New Queue(Of BordereauAtmDetail)
        ''' <summary>
        ''' Number of distinct CodeBellemex values across the direct invoices and the invoices inside
        ''' each slip. Computed in OnDocumentBeginPrint.
        ''' </summary>
        Private _NbTiers As Integer
        ''' <summary>
        ''' Kind of element the current element page prints. OnDocumentPrintPage picks it afresh at
        ''' each page from the first non-empty queue, so one page never mixes two kinds.
        ''' </summary>
        Private _Mode As ModeElements

#Region " Fields & properties "
        ''' <summary>
        ''' Source slip supplying every printed value and all the collections copied into the
        ''' queues; it is only read here.
        ''' </summary>
        Private ReadOnly _Bordereau As Objets.BordereauAtm
        ''' <summary>
        ''' When True, only cover pages are printed, and the element queues count neither for
        ''' printing nor for the page total.
        ''' </summary>
        Private ReadOnly _OnlyPageDeGarde As Boolean
        ''' <summary>
        ''' Layout model. It decides which queues are filled, which columns PrintElement draws and
        ''' which values PrintLigneCVO writes; the constructor refuses NonDefini.
        ''' </summary>
        Private ReadOnly _ModeleDoc As ModeleBordereauAtm = ModeleBordereauAtm.NonDefini

#Region " Const "
        ''' <summary>
        ''' Hauteur de l'entête des pages autres que la première et la dernière.
        ''' </summary>
        Private Const _HEntetePagePaysage As Single = 50F
        ''' <summary>
        ''' Hauteur du bloc réservé pour les caractéristiques générales du bordereau atm.
        ''' </summary>
        Private Const _HCaractGeneralSansTableau As Single = 140F
        ''' <summary>
        ''' Hauteur standard des lignes d'un tableau.
        ''' </summary>
        Private Const _HLigne As Single = 27.0F
#End Region
#End Region

#Region " Constructors "
        ''' <summary>
        ''' Overload that prints the full report, with both cover and element pages.
        ''' </summary>
        Public Sub New(bordereauAtm As Objets.BordereauAtm, imprimante As String, nbCopies As Integer, modele As ModeleBordereauAtm)
            Me.New(bordereauAtm, imprimante, nbCopies, modele, False)
        End Sub

        ''' <summary>
        ''' Passes the report title, 40-unit margins on every side, the printer name and the copy
        ''' count to the base class. An undefined model is rejected at once, so the layout methods
        ''' can rely on one of the two known models.
        ''' </summary>
        Public Sub New(bordereauAtm As Objets.BordereauAtm, imprimante As String, nbCopies As Integer, modele As ModeleBordereauAtm, bOnlyPageGarde As Boolean)
            MyBase.New("Bordereau Reversement ATM", False, 20.0F, New System.Drawing.Printing.Margins(40, 40, 40, 40), imprimante, nbCopies)
            ' Throws before any field is set, so no instance ever exists with an undefined model.
            If modele = ModeleBordereauAtm.NonDefini Then
                Throw New InvalidOperationException("Le modèle utilisé pour l'impression de ce bordereau A.T.M doit être défini !")
            End If
            _Bordereau = bordereauAtm
            _ModeleDoc = modele
            _OnlyPageDeGarde = bOnlyPageGarde
        End Sub
#End Region

#Region " Methods "
        ''' <summary>
        ''' Rejects a missing slip or a slip with no elements, showing the base class's "no element"
        ''' prompt before returning False.
        ''' </summary>
        Protected Overrides Function CheckDataIsValid() As Boolean
            ' OrElse stops evaluation on a missing slip before NombreElements is read.
            If _Bordereau Is Nothing OrElse (_Bordereau.NombreElements = 0) Then
                PromptInfoNoElement()
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Predicts the total page count without printing: the cover pages needed for the detail
        ''' tables, plus the element pages of each kind unless only the cover is wanted. Each
        ''' element kind is counted from a fresh page, matching OnDocumentPrintPage, which switches
        ''' kind only at the start of a page. It reads the queues, so the result reflects them only
        ''' once OnDocumentBeginPrint has filled them.
        ''' </summary>
        Protected Overrides Function InternalCalculNombrePages(e As EtatPrintPageEventArgs) As Integer
            If e Is Nothing Then Throw New ArgumentNullException("e")

            Dim nbPagesDetail As Integer = 0
            Dim nbPagesBordereau As Integer = 0
            Dim nbPagesFacture As Integer = 0
            Dim nbPagesCheptel As Integer = 0

            ' Height used on the first cover page before any detail table. It adds the header, a
            ' 30 gap, the 50 and 140 blocks of the general characteristics, the 200-high slip-wide
            ' table (GetHauteurBilanCVO(30, 20) = 6 × 30 + 20), the spacing and the footer.
            Dim hPageDeGardeSurPremierePage As Single = HauteurEntetePageGarde +
                                                        30.0F +
                                                        _HEntetePagePaysage +
                                                        _HCaractGeneralSansTableau +
                                                        GetHauteurBilanCVO(30.0F, 20.0F) + 10.0F + 30.0F +
                                                        HauteurPiedPage
            ' Each detail table is GetHauteurBilanCVO(20, 10) = 6 × 20 + 10 = 130 high. The free
            ' height is divided by 130 and rounded down, so 400 free units hold 3 tables.
            Dim nbLignesDetailSurPremierePage As Integer = CInt(Math.Floor((e.MarginBounds.Height - hPageDeGardeSurPremierePage) / GetHauteurBilanCVO(20.0F, 10.0F)))
            ' Later cover pages lose only the header, the 30 gap and the footer, because the
            ' general characteristics print on page 1 only.
            Dim nbLignesDetailSurAutresPages As Integer = CInt(Math.Floor((e.MarginBounds.Height - HauteurEntetePageGarde - 30.0F - HauteurPiedPage) / GetHauteurBilanCVO(20.0F, 10.0F)))

            ' Calcul du nombre de feuilles pour imprimer le détail.
            If _Details.Count <= nbLignesDetailSurPremierePage Then
                ' Even with no detail entry at all, one cover page is counted.
                nbPagesDetail = 1
            Else
                ' Entries left over after filling the first cover page.
                Dim nbLignesDetailRestantes As Integer = _Details.Count - nbLignesDetailSurPremierePage
                ' Ceiling division of the leftover entries by the per-page capacity, plus the
                ' first page. With 7 leftover and 3 per page, 7 Mod 3 = 1, giving 1 + 2 + 1 = 4
                ' pages; with 6 leftover the exact branch gives 1 + 2 = 3.
                If nbLignesDetailRestantes Mod nbLignesDetailSurAutresPages = 0 Then
                    nbPagesDetail = 1 + CInt(Math.Round(nbLignesDetailRestantes / nbLignesDetailSurAutresPages))
                Else
                    ' Integer division gives the full pages, and the extra 1 covers the partial
                    ' last page.
                    nbPagesDetail = 1 + (nbLignesDetailRestantes \ nbLignesDetailSurAutresPages) + 1
                End If
            End If

            Dim nbPages As Integer = 0
            Dim yPos As Single
            Dim hRestant As Single
            Dim hPiece As Single
            ' Element page capacity is the page height less the 50 title band, the 27 column
            ' header row and the footer. PrintPageDetail reserves the same amounts.
            If _ModeleDoc = ModeleBordereauAtm.BordereauxTitres Then
                ' Calcul du nombre de pages pour imprimer les bordereaux.
                hRestant = e.MarginBounds.Height - _HEntetePagePaysage - _HLigne - HauteurPiedPage
                ' No sub-slips means zero pages of that kind, not one.
                If _Bordereaux.Count > 0 Then
                    nbPagesBordereau = 1

                    yPos = hRestant
                    ' Greedy fill that mirrors PrintPageDetail. Each element takes
                    ' CalculateNbLignesForElement × 27 units, and when it no longer fits the
                    ' remaining height a new page starts holding it. With 800 units and 54-high
                    ' elements, fourteen fit (756); the fifteenth sees 44 left and opens page 2
                    ' with 746 remaining.
                    For Each bordereau As BilanCvoBordereau In _Bordereaux
                        hPiece = CalculateNbLignesForElement(bordereau) * _HLigne
                        If hPiece <= yPos Then
                            yPos -= hPiece
                        Else
                            ' The new page already holds the element that did not fit, so its
                            ' height is taken off straight away.
                            yPos = hRestant - hPiece
                            nbPagesBordereau += 1
                        End If

                    Next bordereau
                End If

                ' Calcul du nombre de pages pour imprimer les factures.
                If _Factures.Count > 0 Then
                    ' Invoices are counted from a fresh page, because OnDocumentPrintPage moves to
                    ' invoices only on a new page once the sub-slips are exhausted.
                    nbPagesFacture = 1

                    yPos = hRestant
                    For Each facture As BilanCvoFacture In _Factures
                        hPiece = CalculateNbLignesForElement(facture) * _HLigne
                        If hPiece <= yPos Then
                            yPos -= hPiece
                        Else
                            yPos = hRestant - hPiece
                            nbPagesFacture += 1
                        End If
                    Next facture
                End If

            ElseIf _ModeleDoc = ModeleBordereauAtm.Cheptels Then
                ' Same capacity and greedy fill as the BordereauxTitres branch, applied to the
                ' invoice groups.
                hRestant = e.MarginBounds.Height - _HEntetePagePaysage - _HLigne - HauteurPiedPage
                If _Cheptels.Count > 0 Then
                    nbPagesCheptel = 1

                    yPos = hRestant
                    For Each cheptel As FactureCollection In _Cheptels
                        ' A group's height comes from its aggregated totals, just as
                        ' PrintPageDetail measures it.
                        hPiece = CalculateNbLignesForElement(cheptel.BilanCvo) * _HLigne
                        If hPiece <= yPos Then
                            yPos -= hPiece
                        Else
                            yPos = hRestant - hPiece
                            nbPagesCheptel += 1
                        End If
                    Next cheptel
                End If
            End If
            ' In cover-only mode the element counts are dropped. In the full report, the sub-slip
            ' and invoice counts stay zero for the Cheptels model and the group count stays zero
            ' for BordereauxTitres.
            If _OnlyPageDeGarde Then
                nbPages = nbPagesDetail
            Else
                nbPages = nbPagesDetail + nbPagesBordereau + nbPagesFacture + nbPagesCheptel
            End If
            Return nbPages
        End Function

        ''' <summary>
        ''' Number of 27-high rows an element needs. PrintLigneCVO stacks species about two per row,
        ''' so this is the ceiling of CvoNombreEspeces / 2. For 5 species, 5 \ 2 = 2 and 2 × 2 &lt;
        ''' 5, giving 3 rows. A Nothing element, or one with no species, needs 0 rows.
        ''' </summary>
        Private Shared Function CalculateNbLignesForElement(elem As ITotauxCvo) As Integer
            Dim nbLignes As Integer = 0
            If elem IsNot Nothing Then
                Dim nbEspeces As Integer = elem.CvoNombreEspeces
                ' Integer division rounds down; the next line adds one row for an odd count.
                nbLignes = nbEspeces \ 2
                If (nbLignes * 2) < nbEspeces Then nbLignes += 1
            End If
            Return nbLignes
        End Function

        ''' <summary>
        ''' Fills the queues that the page count and the page events read and drain. The queues are
        ''' appended to here, not reset.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginPrint(e As PrintEventArgs)
            _IsPrintingElements = False
            ' Called for its prompt to the user when the slip has no element.
            CheckDataIsValid()

            Dim comptes As HashSet(Of String)

            ' Sub-slips and invoices are queued in source order, which is the order they print.
            If _ModeleDoc = ModeleBordereauAtm.BordereauxTitres Then
                For Each facture As BilanCvoFacture In _Bordereau.Factures
                    _Factures.Enqueue(facture)
                Next facture

                For Each bordereau As BilanCvoBordereau In _Bordereau.Bordereaux
                    _Bordereaux.Enqueue(bordereau)
                Next bordereau

            ElseIf _ModeleDoc = ModeleBordereauAtm.Cheptels Then
                ' Groups every invoice, whether direct or inside a sub-slip, under a
                ' "NumeroTiers-Annee" key. Each group therefore gathers one tiers' invoices for
                ' one year across the whole slip.
                Dim dic As Dictionary(Of String, FactureCollection) = New Dictionary(Of String, FactureCollection)
                Dim key As String
                For Each facture As BilanCvoFacture In _Bordereau.Factures
                    ' Invariant formatting keeps the key independent of the current culture.
                    key = "{0}-{1}".ToFormatInvariant(facture.Facture.NumeroTiers, facture.Facture.Annee)
                    If Not dic.ContainsKey(key) Then dic.Add(key, FactureCollection.NewInstance)
                    dic(key).Add(facture.Facture)
                Next facture

                ' Invoices inside sub-slips join the same groups as direct invoices with the same
                ' tiers and year.
                For Each bordereau As BilanCvoBordereau In _Bordereau.Bordereaux
                    For Each facture As Facture In bordereau.Bordereau.Factures
                        key = "{0}-{1}".ToFormatInvariant(facture.NumeroTiers, facture.Annee)
                        If Not dic.ContainsKey(key) Then dic.Add(key, FactureCollection.NewInstance)
                        dic(key).Add(facture)
                    Next facture
                Next bordereau

                ' Groups are queued in text order of their key, so a key starting "12-" comes
                ' before one starting "9-".
                For Each kvp As KeyValuePair(Of String, FactureCollection) In dic.OrderBy(Function(elt) elt.Key)
                    _Cheptels.Enqueue(kvp.Value)
                Next kvp

            End If

            ' Calcul du nombre de tiers.
            comptes = New HashSet(Of String)
            ' Counts tiers over the same invoices as the grouping, in both models: first the
            ' direct invoices, then those inside each sub-slip. The key here is CodeBellemex, not
            ' NumeroTiers.
            For Each facture As BilanCvoFacture In _Bordereau.Factures
                Dim codeBellemex As String = facture.Facture.CodeBellemex
                If Not comptes.Contains(codeBellemex) Then
                    comptes.Add(codeBellemex)
                End If
            Next facture

            ' Invoices inside sub-slips add to the same set, so a code already seen among direct
            ' invoices is not counted again.
            For Each bordereau As BilanCvoBordereau In _Bordereau.Bordereaux
                For Each facture As Facture In bordereau.Bordereau.Factures
                    Dim codeBellemex As String = facture.CodeBellemex
                    If Not comptes.Contains(codeBellemex) Then
                        comptes.Add(codeBellemex)
                    End If
                Next facture
            Next bordereau

            ' Shown on the first cover page as "Nb. Tiers".
            _NbTiers = comptes.Count

            ' Detail entries are queued last, in source order; PrintDetails prints one table per
            ' entry.
            For Each detail As BordereauAtmDetail In _Bordereau.Details
                _Details.Enqueue(detail)
            Next detail
        End Sub

        ''' <summary>
        ''' Every branch sets portrait, so cover pages and element pages of either model all print
        ''' in portrait.
        ''' </summary>
        Protected Overrides Sub OnDocumentQueryPageSettings(e As QueryPageSettingsEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            If _IsPrintingElements Then
                If _ModeleDoc = ModeleBordereauAtm.BordereauxTitres Then
                    e.PageSettings.Landscape = False
                ElseIf _ModeleDoc = ModeleBordereauAtm.Cheptels Then
                    e.PageSettings.Landscape = False
                End If
            Else
                e.PageSettings.Landscape = False
            End If
        End Sub

        ''' <summary>
        ''' Called once per page. What it prints depends on what is left in the queues, so the same
        ''' handler serves the cover pages and then the element pages in turn.
        ''' </summary>
        Protected Overrides Sub OnDocumentPrintPage(e As GallaTor.Objets.Editions.EtatPrintPageEventArgs)
            If e Is Nothing Then Throw New NullReferenceException("e")

            ' Cover-only run: PrintPageDeGarde has set HasMorePages to True, and the document ends
            ' here once the detail queue is empty.
            If _OnlyPageDeGarde Then
                PrintPageDeGarde(e)
                If _Details.Count = 0 Then
                    e.HasMorePages = False
                End If
            Else
                ' Full run: cover pages continue while detail entries remain. With no detail entry
                ' at all, the report starts directly with element pages.
                If _Details.Count > 0 Then
                    PrintPageDeGarde(e)
                Else
                    ' Priority is sub-slips, then invoices, then invoice groups. Since a page
                    ' prints one kind only, a new kind always starts on a fresh page. If every
                    ' queue is empty, _Mode keeps its previous value.
                    If _Bordereaux.Count > 0 Then
                        _Mode = ModeElements.Bordereaux
                    ElseIf _Factures.Count > 0 Then
                        _Mode = ModeElements.Factures
                    ElseIf _Cheptels.Count > 0 Then
                        _Mode = ModeElements.ListeCheptels
                    End If
                    ' PrintPageDetail sets HasMorePages only while some element remains, which
                    ' otherwise ends the document.
                    PrintPageDetail(e)
                End If
            End If
        End Sub

        Protected Overrides Sub OnDocumentEndPrint(e As PrintEventArgs)
            ' rien.
        End Sub

        ''' <summary>
        ''' Imprime la page de garde du bordereau atm.
        ''' </summary>
        ''' <param name="e">paramètre d'impression.</param>
        Private Sub PrintPageDeGarde(e As EtatPrintPageEventArgs)
            ' Impression de l'entête.
            Dim yPos As Single = PrintEntetePageGarde(0.0F,
                                                      "Bordereau A.T.M n° {0}".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauAtmComplet),
                                                      _Bordereau.Description,
                                                      _Bordereau.AnneeComptable, Nothing,
                                                      _Bordereau.Organisme,
                                                      e)
            ' 30-unit gap below the header before the page body.
            yPos += 30.0F

            ' Impression des caractéristiques générales du bordereau atm.
            If (CurrentPageNumber = 1) Then
                ' The general characteristics and the slip-wide table appear on the first page
                ' only. Later cover pages go straight from the header to the detail tables, which
                ' is what InternalCalculNombrePages assumes.
                yPos = PrintPageDeGarde_CaractGenerale(yPos, e)
                yPos += 20
            End If

            ' Impression du détail des campagnes.
            PrintDetails(yPos, _Details, e)

            ' Impression du bas de page.
            PrintBasDePage(e)

            ' Once the last detail table has printed, the next page event switches to element
            ' pages and element page settings apply.
            If _Details.Count = 0 Then
                _IsPrintingElements = True
            End If
            ' Always asks for another page. OnDocumentPrintPage clears this in cover-only mode
            ' once nothing remains; in a full run the following page prints the elements.
            e.HasMorePages = True
        End Sub

        ''' <summary>
        ''' Imprimes les caractéristiques générales du bordereau a.t.m, ainsi que le rappel du bilan C.V.O
        ''' (le total par espèce).
        ''' </summary>
        ''' <param name="yPos">Coordonnée Y du point de départ.</param>
        ''' <param name="e">Paramètres d'impression.</param>
        ''' <returns>Coordonnée Y en fin d'impression.</returns>
        Private Function PrintPageDeGarde_CaractGenerale(yPos As Single, e As EtatPrintPageEventArgs) As Single
            ' x is the printable width, and y keeps the starting Y so the frame drawn at the end
            ' can span the whole block.
            Dim x As Single = e.MarginBounds.Width
            Dim y As Single = yPos

            Using fontTitre As Font = New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Point)
                Using fontLibelle As Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
                    Using fontValeur As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
                        ' The title sits 20 below the start. The frame drawn at the end begins 50
                        ' below the start, just under this 30-high title.
                        yPos += 20
                        DrawString("Caractéristiques générales :", fontTitre, Brushes.Black, New RectangleF(0, yPos, x, 30.0F), TxtAlignMiddleLeft)

                        yPos += 30.0F
                        ' The count line depends on the model. BordereauxTitres shows the total
                        ' with sub-slip and invoice counts; Cheptels shows the number of
                        ' tiers/year groups built by OnDocumentBeginPrint.
                        If _ModeleDoc = ModeleBordereauAtm.BordereauxTitres Then
                            DrawString("Nombre d'éléments :", fontLibelle, Brushes.Black, New RectangleF(10, yPos + 10, 190, 30), TxtAlignMiddleLeft)
                            DrawString(String.Format("{0} (Bordereaux : {1} - Titres : {2})", _Bordereau.NombreElements, _Bordereau.NombreBordereaux, _Bordereau.NombreFactures), fontValeur, Brushes.Black, New RectangleF(200, yPos + 10, x - 200, 30), TxtAlignMiddleLeft)

                        ElseIf _ModeleDoc = ModeleBordereauAtm.Cheptels Then
                            DrawString("Nombre de cheptels :", fontLibelle, Brushes.Black, New RectangleF(10, yPos + 10, 190, 30), TxtAlignMiddleLeft)
                            DrawString(String.Concat(_Cheptels.Count.ToNumberString, " (regroupement cheptel/campagne)"), fontValeur, Brushes.Black, New RectangleF(200, yPos + 10, x - 200, 30), TxtAlignMiddleLeft)
                        End If

                        DrawString("Date de clôture :", fontLibelle, Brushes.Black, New RectangleF(10, yPos + 40, 190, 30), TxtAlignMiddleLeft)
                        DrawString(_Bordereau.DateClotureCompte.ToShortDateString, fontValeur, Brushes.Black, New RectangleF(200, yPos + 40, 200, 30), TxtAlignMiddleLeft)

                        DrawString("Date de validation :", fontLibelle, Brushes.Black, New RectangleF(400, yPos + 40, 200, 30), TxtAlignMiddleLeft)
                        ' Without a validation, "NON VALIDE" is printed where the date would be.
                        If _Bordereau.HasValidation Then
                            DrawString(_Bordereau.DateValidation.ToShortDateString, fontValeur, Brushes.Black, New RectangleF(600, yPos + 40, x - 600, 30), TxtAlignMiddleLeft)
                        Else
                            DrawString("NON VALIDE", fontValeur, Brushes.Black, New RectangleF(600, yPos + 40, x - 600, 30), TxtAlignMiddleLeft)
                        End If

                        DrawString("Nb. cotisations :", fontLibelle, Brushes.Black, New RectangleF(10, yPos + 70, 150, 30), TxtAlignMiddleLeft)
                        DrawString(_Bordereau.CvoTotal.NombrePieces.ToNumberString, fontValeur, Brushes.Black, New RectangleF(160, yPos + 70, 70, 30), TxtAlignMiddleLeft)

                        DrawString("Total UBE :", fontLibelle, Brushes.Black, New RectangleF(230, yPos + 70, 110, 30), TxtAlignMiddleLeft)
                        DrawString(_Bordereau.CvoTotal.TotalUbe.ToNumberString(2), fontValeur, Brushes.Black, New RectangleF(340, yPos + 70, 120, 30), TxtAlignMiddleLeft)

                        DrawString("Nb. Tiers :", fontLibelle, Brushes.Black, New RectangleF(460, yPos + 70, 110, 30), TxtAlignMiddleLeft)
                        DrawString(_NbTiers.ToNumberString(), fontValeur, Brushes.Black, New RectangleF(570, yPos + 70, x - 570, 30), TxtAlignMiddleLeft)

                        DrawString("Total H.T :", fontLibelle, Brushes.Black, New RectangleF(10, yPos + 100, 100, 30), TxtAlignMiddleLeft)
                        DrawString(_Bordereau.CvoTotal.HT.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(110, yPos + 100, 120, 30), TxtAlignMiddleLeft)

                        DrawString("Total T.V.A :", fontLibelle, Brushes.Black, New RectangleF(230, yPos + 100, 110, 30), TxtAlignMiddleLeft)
                        DrawString(_Bordereau.CvoTotal.Tva.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(340, yPos + 100, 120, 30), TxtAlignMiddleLeft)

                        DrawString("Total T.T.C :", fontLibelle, Brushes.Black, New RectangleF(460, yPos + 100, 110, 30), TxtAlignMiddleLeft)
                        DrawString(_Bordereau.CvoTotal.Ttc.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(570, yPos + 100, x - 570, 30), TxtAlignMiddleLeft)
                    End Using
                End Using
            End Using

            ' Fixed 140-high block for the label rows, whatever was drawn. The last row ends 130
            ' below the row origin, inside this block.
            yPos += _HCaractGeneralSansTableau

            Dim corner As PointF = New PointF(20, yPos)
            ' The table layout follows the accounting year: five columns up to 2009, six from 2010
            ' to 2014, seven from 2015. PrintDetails applies the same thresholds to each detail's
            ' year.
            If _Bordereau.AnneeComptable <= 2009 Then
                yPos = PrintBilanCVO_Mode1(corner, x - 40.0F, 30, 10, "BILAN C.V.O", _Bordereau)
            ElseIf _Bordereau.AnneeComptable <= 2014 Then
                yPos = PrintBilanCVO_Mode2(corner, x - 40.0F, 30, 10, "BILAN C.V.O", _Bordereau)
            Else
                yPos = PrintBilanCVO_Mode3(corner, x - 40.0F, 30, 10, "BILAN C.V.O", _Bordereau)
            End If
            yPos += 10

            ' Rounded frame with radius 20, from just under the title down to 10 below the table.
            DrawCurvedRectangle(Pens.Black, New RectangleF(0, y + _HEntetePagePaysage, x, yPos - y - _HEntetePagePaysage), 20)
            Return yPos
        End Function

        ''' <summary>
        ''' Prints detail tables on the current cover page until the next one would not fit. Entries
        ''' are dequeued as they print, so the rest continue on the next cover page. At least one
        ''' entry prints per call, because the fit check runs only after printing.
        ''' </summary>
        Private Sub PrintDetails(yPos As Single, details As Queue(Of BordereauAtmDetail), e As EtatPrintPageEventArgs)
            Dim x As Single = e.MarginBounds.Width
            Dim y As Single = e.MarginBounds.Height

            Using fontTitre As Font = New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Point)
                DrawString("Détail des campagnes de cotisation :", fontTitre, Brushes.Black, New RectangleF(0, yPos, x, 30.0F), TxtAlignMiddleLeft)
                yPos += 30.0F
            End Using

            ' The frame always reaches down to the footer, however many tables follow.
            DrawCurvedRectangle(Pens.Black, New RectangleF(0, yPos, x, y - yPos - HauteurPiedPage), 20)

            yPos += 10

            ' 130 units per table with the 20-high rows, including the 10-unit gap added after
            ' each table.
            Dim hDetail As Single = GetHauteurBilanCVO(20.0F, 10.0F)
            ' The loop tests _Details while dequeuing from details; the only caller passes
            ' _Details, so both refer to the same queue.
            Do While _Details.Count > 0
                Dim detail As BordereauAtmDetail = details.Dequeue
                ' Tables are indented 50 units and are x − 100 wide, leaving 50 on each side.
                Dim corner As PointF = New PointF(_HEntetePagePaysage, yPos)

                ' Same year thresholds as the slip-wide table; each table is titled with the
                ' detail's year in four digits.
                If detail.Annee <= 2009 Then
                    yPos = PrintBilanCVO_Mode1(corner, x - 100.0F, 20, 10, detail.Annee.Notation4Chiffres, detail)
                ElseIf detail.Annee <= 2014 Then
                    yPos = PrintBilanCVO_Mode2(corner, x - 100.0F, 20, 10, detail.Annee.Notation4Chiffres, detail)
                Else
                    yPos = PrintBilanCVO_Mode3(corner, x - 100.0F, 20, 10, detail.Annee.Notation4Chiffres, detail)
                End If
                yPos += 10
                ' Stops when the next 130-high table would cross the footer. Entries
                ' already dequeued have been printed.
                If (yPos + hDetail) > (y - HauteurPiedPage) Then Exit Do
            Loop
        End Sub

        ''' <summary>
        ''' Height of a C.V.O table with six rows (header plus five value rows) and a trailing
        ''' margin. Arguments (20, 10) give 130 and (30, 20) give 200.
        ''' </summary>
        Private Shared Function GetHauteurBilanCVO(hLigne As Single, marge As Single) As Single
            Return (hLigne * 6.0F) + marge
        End Function

        ''' <summary>
        ''' Five-column table for years up to 2009: row labels, Bovins, Ovins, Caprins and a "Mixte"
        ''' column fed from CvoForfaitOC. It returns what PrintTableau returns, which callers use as
        ''' the next Y position.
        ''' </summary>
        Private Function PrintBilanCVO_Mode1(topLeftCorner As PointF, width As Single, hLigne As Integer, fontSize As Integer, titreTableau As String, bil As ITotauxCvo) As Single
            ' Values use 80% of the title size, rounded to Integer by CInt, so 10 gives 8.
            Dim tailleCommentaire As Integer = CInt(fontSize * 0.8)
            Dim mgs As Margins = New Margins(5, 5, 0, 0)
            Dim largeurCellule As Single = width / 5.0F
            ' The 6 × n grid is drawn first. Text then goes into its cells: row 0 holds the
            ' species headers, column 0 the row labels, with 5 units of left and right padding.
            Dim h As Single = PrintTableau(topLeftCorner, 6, 5, hLigne, largeurCellule)

            Using fontTitres As Font = New Font("Arial", fontSize, FontStyle.Bold, GraphicsUnit.Point)
                Using fontValeurs As Font = New Font("Arial", tailleCommentaire, FontStyle.Regular, GraphicsUnit.Point)

                    DrawString(titreTableau, fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Bovins", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Ovins", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Caprins", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Mixte", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)

                    ' nombre de cotisations.
                    DrawString("Nb. Cotis.", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    ' Piece counts are printed unformatted, while UBE totals use two decimals
                    ' (N2).
                    DrawString(String.Format("{0}", bil.CvoBovin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoOvin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoCaprin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoForfaitOC.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total UBE
                    DrawString("Total UBE", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(String.Format("{0:N2}", bil.CvoBovin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0:N2}", bil.CvoOvin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0:N2}", bil.CvoCaprin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0:N2}", bil.CvoForfaitOC.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total HT.
                    DrawString("Total HT", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoCaprin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total TVA.
                    DrawString("Total TVA", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoCaprin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total TTC.
                    DrawString("Total TTC", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoCaprin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                End Using
            End Using
            Return h
        End Function

        ''' <summary>
        ''' Six-column table for years 2010 to 2014. Sheep and goats are merged, and forfait, horse
        ''' and poultry columns are added.
        ''' </summary>
        Private Function PrintBilanCVO_Mode2(topLeftCorner As PointF, width As Single, hLigne As Integer, fontSize As Integer, titreTableau As String, bil As ITotauxCvo) As Single
            Dim tailleCommentaire As Integer = CInt(fontSize * 0.8)
            Dim mgs As Margins = New Margins(5, 5, 0, 0)
            ' Width is split evenly between the label column and the five species columns.
            Dim largeurCellule As Single = width / 6.0F
            Dim h As Single = PrintTableau(topLeftCorner, 6, 6, hLigne, largeurCellule)

            Using fontTitres As Font = New Font("Arial", fontSize, FontStyle.Bold, GraphicsUnit.Point)
                Using fontValeurs As Font = New Font("Arial", tailleCommentaire, FontStyle.Regular, GraphicsUnit.Point)

                    DrawString(titreTableau, fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Bovins", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Ovi./Cap.", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Forf. O/C", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Equins", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Volailles", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)

                    ' nombre de cotisations.
                    DrawString("Nb. Cotis.", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(String.Format("{0}", bil.CvoBovin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoOvinCaprin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoForfaitOC.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoEquin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoVolaille.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total UBE
                    DrawString("Total UBE", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(String.Format("{0:N2}", bil.CvoBovin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0:N2}", bil.CvoOvinCaprin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    ' The forfait column has no UBE. Its cell is shaded grey instead, inset 1 unit
                    ' so the grid lines stay visible.
                    FillRectangle(Brushes.LightGray, GetCaseTableau(topLeftCorner, 2, 3, hLigne, largeurCellule, New Margins(1, 1, 1, 1)))
                    DrawString(String.Format("{0:N2}", bil.CvoEquin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0:N2}", bil.CvoVolaille.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total HT.
                    DrawString("Total HT", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvinCaprin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoEquin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoVolaille.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total TVA.
                    DrawString("Total TVA", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvinCaprin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoEquin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoVolaille.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total TTC.
                    DrawString("Total TTC", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvinCaprin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoEquin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoVolaille.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                End Using
            End Using
            Return h
        End Function

        ''' <summary>
        ''' Seven-column table for years from 2015, adding a bovine forfait column before the
        ''' sheep/goat column.
        ''' </summary>
        Private Function PrintBilanCVO_Mode3(topLeftCorner As PointF, width As Single, hLigne As Integer, fontSize As Integer, titreTableau As String, bil As ITotauxCvo) As Single
            Dim tailleCommentaire As Integer = CInt(fontSize * 0.8)
            Dim mgs As Margins = New Margins(5, 5, 0, 0)
            ' Width is split evenly between the label column and the six species columns.
            Dim largeurCellule As Single = width / 7.0F
            Dim h As Single = PrintTableau(topLeftCorner, 6, 7, hLigne, largeurCellule)

            Using fontTitres As Font = New Font("Arial", fontSize, FontStyle.Bold, GraphicsUnit.Point)
                Using fontValeurs As Font = New Font("Arial", tailleCommentaire, FontStyle.Regular, GraphicsUnit.Point)

                    DrawString(titreTableau, fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Bovins", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Forf. Bov.", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Ovi./Cap.", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Forf. O/C", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Equins", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString("Volailles", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 6, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)

                    ' nombre de cotisations.
                    DrawString("Nb. Cotis.", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(String.Format("{0}", bil.CvoBovin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoForfaitBovin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoOvinCaprin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoForfaitOC.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoEquin.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0}", bil.CvoVolaille.NombrePieces), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 6, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total UBE
                    DrawString("Total UBE", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(String.Format("{0:N2}", bil.CvoBovin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    ' Both forfait columns get a grey UBE cell instead of a value.
                    FillRectangle(Brushes.LightGray, GetCaseTableau(topLeftCorner, 2, 2, hLigne, largeurCellule, New Margins(1, 1, 1, 1)))
                    DrawString(String.Format("{0:N2}", bil.CvoOvinCaprin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    FillRectangle(Brushes.LightGray, GetCaseTableau(topLeftCorner, 2, 4, hLigne, largeurCellule, New Margins(1, 1, 1, 1)))
                    DrawString(String.Format("{0:N2}", bil.CvoEquin.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(String.Format("{0:N2}", bil.CvoVolaille.TotalUbe), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 6, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total HT.
                    DrawString("Total HT", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitBovin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvinCaprin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoEquin.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoVolaille.HT.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 6, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total TVA.
                    DrawString("Total TVA", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitBovin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvinCaprin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoEquin.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoVolaille.Tva.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 6, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                    ' Total TTC.
                    DrawString("Total TTC", fontTitres, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 0, hLigne, largeurCellule, mgs), TxtAlignMiddleCenter)
                    DrawString(bil.CvoBovin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 1, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitBovin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 2, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoOvinCaprin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 3, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoForfaitOC.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 4, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoEquin.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 5, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)
                    DrawString(bil.CvoVolaille.Ttc.ToCurrencyString(2), fontValeurs, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 6, hLigne, largeurCellule, mgs), TxtAlignMiddleRight)

                End Using
            End Using
            Return h
        End Function

        ''' <summary>
        ''' Prints one element page of the current _Mode: the title band, a column header row, then
        ''' as many elements as fit above the footer, dequeuing each one printed.
        ''' </summary>
        Private Sub PrintPageDetail(e As EtatPrintPageEventArgs)
            Dim yPos As Single = 0.0F
            Dim x As Single = e.MarginBounds.Width
            ' Bottom limit for elements: the printable height less the footer.
            Dim y As Single = e.MarginBounds.Height - HauteurPiedPage

            Using fontData As Font = New Font("Arial", 12.0F, FontStyle.Bold, GraphicsUnit.Point)
                Using fontTitle As Font = New Font("Arial", 16.0F, FontStyle.Bold, GraphicsUnit.Point)
                    ' Title and subtitle share the same 45-high band, the title aligned to the top
                    ' and the subtitle to the bottom.
                    DrawString("Bordereau de reversement A.T.M n° {0}".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauAtmComplet), fontTitle, Brushes.Black, New RectangleF(0, 0, x, 45), TxtAlignTopCenter)
                    If _Mode = ModeElements.Bordereaux Then
                        DrawString("- Bordereaux -", fontData, Brushes.Black, New RectangleF(0, 0, x, 45), TxtAlignBottomCenter)
                    ElseIf _Mode = ModeElements.Factures Then
                        DrawString("- Titres -", fontData, Brushes.Black, New RectangleF(0, 0, x, 45), TxtAlignBottomCenter)
                    ElseIf _Mode = ModeElements.ListeCheptels Then
                        DrawString("- Cheptels -", fontData, Brushes.Black, New RectangleF(0, 0, x, 45), TxtAlignBottomCenter)
                    End If
                End Using
            End Using
            ' Elements start below a 50-unit band, the same amount InternalCalculNombrePages
            ' reserves.
            yPos += _HEntetePagePaysage

            ' Called with Nothing, it draws the grey column header row, 27 high, and returns its
            ' bottom.
            yPos = PrintElement(e, Nothing, String.Empty, String.Empty, Nothing, yPos)

            If _Mode = ModeElements.Bordereaux Then
                ' impression des éléments de bordereaux.
                Do While (_Bordereaux.Count > 0)
                    ' Reads the head of the queue without removing it, so an element that does not
                    ' fit stays queued for the next page. With y = 900 and yPos = 880, a 2-row
                    ' element (54) reaches 934 > 900, so the loop stops.
                    Dim h As Single = _HLigne * CalculateNbLignesForElement(_Bordereaux(0))
                    If yPos + h > y Then Exit Do

                    ' Dequeued only after the fit check, so the queue always holds exactly what is
                    ' still unprinted.
                    Dim bilanCvoBordereau As BilanCvoBordereau = _Bordereaux.Dequeue
                    yPos = PrintElement(e, bilanCvoBordereau.Campagne, bilanCvoBordereau.LibellePiece, bilanCvoBordereau.DatePiece.ToShortDateString, bilanCvoBordereau, yPos)
                Loop

            ElseIf _Mode = ModeElements.Factures Then
                ' impression des éléments de factures.
                Do While (_Factures.Count > 0)
                    Dim h As Single = _HLigne * CalculateNbLignesForElement(_Factures(0))
                    If yPos + h > y Then Exit Do

                    Dim bilanCvoFacture As BilanCvoFacture = _Factures.Dequeue
                    yPos = PrintElement(e, bilanCvoFacture.Campagne, bilanCvoFacture.LibellePiece, bilanCvoFacture.DatePiece.ToShortDateString, bilanCvoFacture, yPos)
                Loop
            ElseIf _Mode = ModeElements.ListeCheptels Then
                Do While (_Cheptels.Count > 0)
                    ' The group's aggregated totals decide its height.
                    Dim h As Single = _HLigne * CalculateNbLignesForElement(_Cheptels(0).BilanCvo)
                    If yPos + h > y Then Exit Do

                    Dim bilanCvoCheptel As FactureCollection = _Cheptels.Dequeue
                    ' The group's first invoice supplies the year, the tiers number and the
                    ' name-and-postcode text. Every invoice in a group shares NumeroTiers and
                    ' Annee because of how the key was built.
                    Dim facture As Facture = bilanCvoCheptel.Item(0)
                    yPos = PrintElement(e, facture.Annee, facture.NumeroTiersComplet, String.Concat(facture.Destinataire1, Environment.NewLine, facture.CodePostalCommune), bilanCvoCheptel.BilanCvo, yPos)
                Loop
            End If

            PrintBasDePage(e)

            ' Another page is requested while any of the three queues still holds an element; the
            ' next page picks its kind again in OnDocumentPrintPage.
            If (_Bordereaux.Count + _Factures.Count + _Cheptels.Count) > 0 Then
                e.HasMorePages = True
            End If
        End Sub

        ''' <summary>
        ''' Draws one table row: the column header when elem is Nothing, otherwise the element's row
        ''' with one sub-line per species. It returns the row's bottom Y, which becomes the top of
        ''' the next row.
        ''' </summary>
        Private Function PrintElement(e As EtatPrintPageEventArgs, campagne As Annee, col1 As String, col2 As String, elem As ITotauxCvo, yPos As Single) As Single
            Dim titreCol1 As String = String.Empty
            Dim titreCol2 As String = String.Empty
            Dim lCol1 As Single = 0.0F
            Dim lCol2 As Single = 0.0F
            Dim nbEspeceColsMax As Integer
            Dim sFontSizeEspeces As Integer
            ' Column layout per model: Campagne always spans 0 to 80, then col1 and col2, then
            ' equal species columns filling the rest of the width.
            If _ModeleDoc = ModeleBordereauAtm.BordereauxTitres Then
                lCol1 = 100.0F
                lCol2 = 80.0F
                titreCol1 = "N° Pièce"
                titreCol2 = "Date"
                nbEspeceColsMax = 6
                sFontSizeEspeces = 8
            ElseIf _ModeleDoc = ModeleBordereauAtm.Cheptels Then
                lCol1 = 80.0F
                lCol2 = 270.0F
                titreCol1 = "N° Cheptel"
                titreCol2 = "Nom Eleveur"
                nbEspeceColsMax = 5
                sFontSizeEspeces = 7
            End If

            ' With a 740 width, BordereauxTitres gives (740 − 80 − 100 − 80) / 6 = 80 per column
            ' and Cheptels gives (740 − 80 − 80 − 270) / 5 = 62.
            Dim lColEspece As Single = (e.MarginBounds.Width - 80 - lCol1 - lCol2) / nbEspeceColsMax
            Dim xEspece As Single = 80.0F + lCol1
            ' xMemoEspece is where the first species column starts.
            Dim xMemoEspece As Single = xEspece + lCol2

            Dim hEntete As Single
            Dim hLigne As Single
            Dim bottom As Single

            Using fontTitres As Font = New Font("Arial", 8.0F, FontStyle.Bold, GraphicsUnit.Point)
                Using fontLib As Font = New Font("Arial", 8.0F, FontStyle.Regular, GraphicsUnit.Point)
                    Using fontValeur As Font = New Font("Arial", sFontSizeEspeces, FontStyle.Regular, GraphicsUnit.Point)
                        ' The header row is always 27 high, whatever the model.
                        If elem Is Nothing Then
                            hEntete = yPos
                            hLigne = _HLigne
                            bottom = hEntete + hLigne

                            ' As the first row of the table, the header draws its full box: grey
                            ' fill, top, bottom and side lines.
                            FillRectangle(Brushes.LightGray, New RectangleF(0, hEntete, e.MarginBounds.Width, hLigne))

                            DrawLine(Pens.Black, 0, hEntete, e.MarginBounds.Width, hEntete)
                            DrawLine(Pens.Black, 0, bottom, e.MarginBounds.Width, bottom)
                            DrawLine(Pens.Black, 0, hEntete, 0, bottom)

                            DrawLine(Pens.Black, 80, hEntete, 80, bottom)
                            DrawLine(Pens.Black, xEspece, hEntete, xEspece, bottom)
                            ' One separator per species column, at its left edge; the right page
                            ' edge closes the last column.
                            For iLine As Integer = 0 To nbEspeceColsMax - 1
                                DrawLine(Pens.Black, xMemoEspece + (lColEspece * iLine), hEntete, xMemoEspece + (lColEspece * iLine), bottom)
                            Next iLine
                            DrawLine(Pens.Black, e.MarginBounds.Width, hEntete, e.MarginBounds.Width, bottom)

                            DrawString("Campagne", fontTitres, Brushes.Black, New RectangleF(0.0F, hEntete, 80.0F, hLigne), TxtAlignMiddleCenter)
                            DrawString(titreCol1, fontTitres, Brushes.Black, New RectangleF(80.0F, hEntete, lCol1, hLigne), TxtAlignMiddleCenter)
                            DrawString(titreCol2, fontTitres, Brushes.Black, New RectangleF(xEspece, hEntete, lCol2, hLigne), TxtAlignMiddleCenter)
                            If _ModeleDoc = ModeleBordereauAtm.BordereauxTitres Then
                                DrawString("Espèces", fontTitres, Brushes.Black, New RectangleF(xMemoEspece, hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Nb. Cotis.", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 1.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Total UBE", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 2.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Total HT", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 3.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Total TVA", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 4.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Total TTC", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 5.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)

                            ElseIf _ModeleDoc = ModeleBordereauAtm.Cheptels Then
                                DrawString("Espèces", fontTitres, Brushes.Black, New RectangleF(xMemoEspece, hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Total UBE", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 1.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Total HT", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 2.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Total TVA", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 3.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                                DrawString("Total TTC", fontTitres, Brushes.Black, New RectangleF(xMemoEspece + (lColEspece * 4.0F), hEntete, lColEspece, hLigne), TxtAlignMiddleCenter)
                            End If
                        Else
                            ' The row's height grows with the number of species: 27 per pair.
                            Dim nbLignes As Integer = CalculateNbLignesForElement(elem)
                            hEntete = yPos
                            hLigne = nbLignes * _HLigne
                            bottom = hEntete + hLigne

                            ' Data rows draw no top line, because the bottom line of the row
                            ' above, or of the header, serves as their top.
                            DrawLine(Pens.Black, 0, hEntete, 0, bottom)

                            DrawLine(Pens.Black, 80, hEntete, 80, bottom)
                            DrawLine(Pens.Black, xEspece, hEntete, xEspece, bottom)
                            For iLine As Integer = 0 To nbEspeceColsMax - 1
                                DrawLine(Pens.Black, xMemoEspece + (lColEspece * iLine), hEntete, xMemoEspece + (lColEspece * iLine), bottom)
                            Next iLine
                            DrawLine(Pens.Black, e.MarginBounds.Width, hEntete, e.MarginBounds.Width, bottom)
                            DrawLine(Pens.Black, 0, bottom, e.MarginBounds.Width, bottom)

                            ' campagne is dereferenced only here, so Nothing is acceptable only on
                            ' the header call.
                            DrawString(campagne.Notation4Chiffres, fontTitres, Brushes.Black, New RectangleF(0.0F, hEntete + 1, 80.0F, hLigne - 1), TxtAlignMiddleCenter)
                            DrawString(col1, fontLib, Brushes.Black, New RectangleF(80.0F, hEntete + 1, lCol1, hLigne - 1), TxtAlignMiddleCenter)
                            ' col2 uses the model's value font size: 8 for BordereauxTitres, 7 for
                            ' Cheptels.
                            DrawString(col2, fontValeur, Brushes.Black, New RectangleF(xEspece, hEntete + 1, lCol2, hLigne - 2), TxtAlignMiddleCenter)

                            ' Species print in a fixed order, and each species with pieces takes
                            ' the next rank, which picks its sub-line in PrintLigneCVO. If more
                            ' species have pieces than CvoNombreEspeces reports, PrintLigneCVO
                            ' throws.
                            Dim rangEspece As Integer = 1
                            If elem.CvoBovin.NombrePieces > 0 Then
                                PrintLigneCVO(e, rangEspece, hEntete, xMemoEspece, lColEspece, elem.CvoNombreEspeces, "Bovins", elem.CvoBovin, False)
                                rangEspece += 1
                            End If

                            ' Forfait lines are flagged so the Cheptels model shows "1 forfait" in
                            ' place of a UBE total.
                            If elem.CvoForfaitBovin.NombrePieces > 0 Then
                                PrintLigneCVO(e, rangEspece, hEntete, xMemoEspece, lColEspece, elem.CvoNombreEspeces, "Forf. Bov.", elem.CvoForfaitBovin, True)
                                rangEspece += 1
                            End If

                            If elem.CvoOvinCaprin.NombrePieces > 0 Then
                                PrintLigneCVO(e, rangEspece, hEntete, xMemoEspece, lColEspece, elem.CvoNombreEspeces, "Ovi./Cap.", elem.CvoOvinCaprin, False)
                                rangEspece += 1
                            End If

                            If elem.CvoForfaitOC.NombrePieces > 0 Then
                                PrintLigneCVO(e, rangEspece, hEntete, xMemoEspece, lColEspece, elem.CvoNombreEspeces, "Forf. O/C", elem.CvoForfaitOC, True)
                                rangEspece += 1
                            End If

                            If elem.CvoEquin.NombrePieces > 0 Then
                                PrintLigneCVO(e, rangEspece, hEntete, xMemoEspece, lColEspece, elem.CvoNombreEspeces, "Equins", elem.CvoEquin, False)
                                rangEspece += 1
                            End If

                            ' Poultry is the last species, so the rank is not advanced.
                            If elem.CvoVolaille.NombrePieces > 0 Then
                                PrintLigneCVO(e, rangEspece, hEntete, xMemoEspece, lColEspece, elem.CvoNombreEspeces, "Volailles", elem.CvoVolaille, False)
                            End If
                        End If

                    End Using
                End Using
            End Using
            Return bottom
        End Function

        ''' <summary>
        ''' Writes one species sub-line inside an element row. rangEspece (1-based) and nbEspeces
        ''' choose its Y and height, so the sub-lines fit in the row height given by
        ''' CalculateNbLignesForElement.
        ''' </summary>
        Private Sub PrintLigneCVO(e As EtatPrintPageEventArgs, rangEspece As Integer, yPos As Single, xPos As Single, lCol As Single, nbEspeces As Integer, espece As String, bilCvo As MontantCvo, isForfait As Boolean)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' Sub-lines are 12.5 high, so two sub-lines with 1-unit gaps fill one 27-high row.
            Const hEspece As Single = 25.0F / 2.0F
            Dim yLigneEspece As Single = 0.0F
            ' Rejects a rank beyond the species count, so a species count of zero always throws
            ' here.
            If (rangEspece > nbEspeces) Then Throw New InvalidOperationException("Le rang de traitement d'une espèce est plus élevé que le nombre d'espèces de cet élément.")

            Dim hLigneEspece As Single
            ' Offsets from yPos: 2 species fill a 27 row at +1 and +14.5. 3 species sit in a 54
            ' row at +7.25, +20.75 and +34.25, leaving 7.25 spare above and below. 4 species sit
            ' at +1, +14.5, +28 and +41.5, ending at 54. 5 and 6 species share an 81 row, and the
            ' sixth sub-line ends exactly at 81.
            Select Case nbEspeces
                ' A single species gets a full 25-high line within its 27 row.
                Case 1
                    ' 1 seule espèce dans le bilan cvo : on a la place de la faire tenir sur la ligne.
                    yLigneEspece = yPos + 1
                    hLigneEspece = 25.0F
                    Exit Select

                Case 2
                    ' 2 espèces dans le bilan cvo.
                    If (rangEspece = 1) Then yLigneEspece = yPos + 1
                    ' Each later rank moves down by one sub-line height plus a 1-unit gap (13.5).
                    If (rangEspece = 2) Then yLigneEspece = yPos + 1 + hEspece + 1
                    hLigneEspece = hEspece
                    Exit Select

                Case 3
                    ' Half a sub-line of offset centres the three sub-lines in the two-row height.
                    If (rangEspece = 1) Then yLigneEspece = yPos + (hEspece / 2) + 1
                    If (rangEspece = 2) Then yLigneEspece = yPos + (hEspece / 2) + 1 + hEspece + 1
                    If (rangEspece = 3) Then yLigneEspece = yPos + (hEspece / 2) + 1 + hEspece + 1 + hEspece + 1
                    hLigneEspece = hEspece
                    Exit Select

                Case 4
                    If (rangEspece = 1) Then yLigneEspece = yPos + 1
                    If (rangEspece = 2) Then yLigneEspece = yPos + 1 + hEspece + 1
                    If (rangEspece = 3) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1
                    If (rangEspece = 4) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1
                    hLigneEspece = hEspece
                    Exit Select

                Case 5
                    If (rangEspece = 1) Then yLigneEspece = yPos + 1
                    If (rangEspece = 2) Then yLigneEspece = yPos + 1 + hEspece + 1
                    If (rangEspece = 3) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1
                    If (rangEspece = 4) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1
                    If (rangEspece = 5) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1
                    hLigneEspece = hEspece
                    Exit Select

                Case 6
                    If (rangEspece = 1) Then yLigneEspece = yPos + 1
                    If (rangEspece = 2) Then yLigneEspece = yPos + 1 + hEspece + 1
                    If (rangEspece = 3) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1
                    If (rangEspece = 4) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1
                    If (rangEspece = 5) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1
                    If (rangEspece = 6) Then yLigneEspece = yPos + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1 + hEspece + 1
                    hLigneEspece = hEspece
                    Exit Select

                ' More than six species cannot be placed in the layout, so the method throws.
                Case Else
                    Throw New InvalidOperationException("Il y a plus de 6 espèces pour cet élément.")

            End Select

            ' The same 8-point font is used for every value, whatever the model.
            Using fontValeur As Font = New Font("Arial", 8.0F, FontStyle.Regular, GraphicsUnit.Point)
                ' BordereauxTitres writes six cells across the species columns: name, piece count,
                ' UBE, HT, TVA and TTC. Each cell keeps 5 units of padding on each side.
                If _ModeleDoc = ModeleBordereauAtm.BordereauxTitres Then
                    DrawString(espece, fontValeur, Brushes.Black, New RectangleF(xPos + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleCenter)
                    DrawString(bilCvo.NombrePieces.ToNumberString, fontValeur, Brushes.Black, New RectangleF(xPos + lCol + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                    DrawString(bilCvo.TotalUbe.ToNumberString(2), fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 2.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                    DrawString(bilCvo.HT.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 3.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                    DrawString(bilCvo.Tva.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 4.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                    DrawString(bilCvo.Ttc.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 5.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)

                ElseIf _ModeleDoc = ModeleBordereauAtm.Cheptels Then
                    DrawString(espece, fontValeur, Brushes.Black, New RectangleF(xPos + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleCenter)
                    ' Cheptels has no piece-count column. A forfait line shows "1 forfait" where
                    ' other species show their UBE total.
                    If isForfait Then
                        DrawString("1 forfait", fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 1.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                    Else
                        DrawString(bilCvo.TotalUbe.ToNumberString(2), fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 1.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                    End If
                    DrawString(bilCvo.HT.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 2.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                    DrawString(bilCvo.Tva.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 3.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                    DrawString(bilCvo.Ttc.ToCurrencyString(2), fontValeur, Brushes.Black, New RectangleF(xPos + (lCol * 4.0F) + 5.0F, yLigneEspece, lCol - 10.0F, hLigneEspece), TxtAlignMiddleRight)
                End If
            End Using
        End Sub
#End Region

#Region " Private enum "

        ''' <summary>
        ''' Kind of element on the current element page; NonDefini is the value before any element
        ''' page has been chosen.
        ''' </summary>
        Private Enum ModeElements As Integer
            NonDefini = 0
            Bordereaux = 1
            Factures = 2
            ListeCheptels = 3
        End Enum
#End Region
    End Class

End Namespace
