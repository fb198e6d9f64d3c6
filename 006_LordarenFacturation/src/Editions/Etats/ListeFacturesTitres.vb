' Prints a table of invoices with their title numbers, 24 rows per page, followed by a totals box
' showing the invoice count and the sum of the rounded TTC amounts. CheckDataIsValid rejects an
' empty list and replaces _Factures with a copy sorted by the chosen TriListe.
' OnDocumentBeginPrint resets the running total and takes the year and organisme for the title
' from the first invoice. Each OnDocumentPrintPage call goes to PrintMode2, which draws the title,
' the column header and that page's slice of rows, and adds each row's amount to _TotalTTC.
' PrintMode2 calls PrintRecap under the last row once CurrentPageNumber reaches TotalPages, while
' InternalCalculNombrePages counts one extra page when fewer than three rows stay free.
Option Strict On
Option Explicit On
Option Infer Off

Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports System.Drawing
Imports GallaTor.Objets.References

Namespace Editions.Etats

    Public NotInheritable Class ListeFacturesTitres
        Inherits BaseEtat

#Region "Membres privés"

        ''' <summary>
        ''' Invoices to list; CheckDataIsValid swaps this for a sorted copy, so every later index
        ''' refers to the sorted order.
        ''' </summary>
        Private _Factures As FacturePaiementMuseCollection
        ''' <summary>
        ''' Running sum of row amounts, each rounded to two decimals, added to page by page and
        ''' shown in the recap; reset at the start of each print.
        ''' </summary>
        Private _TotalTTC As Decimal
        ''' <summary>
        ''' Taken from the first invoice at print start; when this or _Annee stays Nothing the title
        ''' omits organisme and year.
        ''' </summary>
        Private _Organisme As Organisme
        Private _Annee As Annee
        Private ReadOnly _Tri As TriListe
        ''' <summary>
        ''' Rows per page; it also drives the page count and the first index of each page, (page -
        ''' 1) * 24.
        ''' </summary>
        Private Const _MaxLigneParPage As Integer = 24
        ''' <summary>
        ''' Height of the title band, which is also the y where the column header row starts.
        ''' </summary>
        Private Const _HEntetePage As Single = 50
        ''' <summary>
        ''' Height of the header row and of each invoice row; row n of a page starts at 50 + n * 27.
        ''' </summary>
        Private Const _HLigne As Single = 27

#End Region

#Region "Constructeur"

        Public Sub New(ByVal factures As FacturePaiementMuseCollection, ByVal imprimante As String, ByVal nbCopies As Integer, ByVal tri As TriListe)
            MyBase.New("Liste factures titres", True, 20.0F, New Printing.Margins(40, 40, 40, 40), imprimante, nbCopies)
            _Factures = factures
            _Tri = tri
        End Sub

#End Region

#Region "Méthodes surchargées"

        Protected Overrides Function CheckDataIsValid() As Boolean
            ' Returning False after the no-element prompt reports the data as unusable, so no
            ' sorting is attempted on a missing or empty list.
            If _Factures Is Nothing OrElse _Factures.Count = 0 Then
                PromptInfoNoElement()
                Return False
            End If

            ' Sorting fills a fresh collection from a LINQ query; this code leaves the collection
            ' passed to the constructor in its own order.
            Dim fs As FacturePaiementMuseCollection = FacturePaiementMuseCollection.NewInstance
            Select Case _Tri
                Case TriListe.NumTiers
                    ' Sorted by tiers number, then by title number within each tiers.
                    fs.Fill(True, False, From fact As FacturePaiementMuse In _Factures Order By fact.NumeroTiers.Numero, fact.NumeroTitre)
                Case TriListe.NumPieceComptable
                    fs.Fill(True, False, From fact As FacturePaiementMuse In _Factures Order By fact.NumeroTitre)
                ' NonDefini and any other value throw, so no order other than the two above is
                ' ever used.
                Case TriListe.NonDefini
                    Throw New InvalidOperationException("Le tri de la liste n'est pas géré !")
                Case Else
                    Throw New InvalidOperationException("Le tri de la liste n'est pas géré !")
            End Select
            _Factures = fs
            Return True
        End Function

        ''' <summary>
        ''' Worked example: 46 invoices give reste 22 and 1 + 1 = 2 pages, but only 2 rows would
        ''' stay free, so a third page is counted for the recap. 48 invoices give reste 0 and 3
        ''' pages, the last holding only the recap.
        ''' </summary>
        Protected Overrides Function InternalCalculNombrePages(ByVal e As EtatPrintPageEventArgs) As Integer
            Dim reste As Integer = _Factures.Count Mod _MaxLigneParPage
            ' Fix truncates the Double quotient, so this is whole pages plus one, which also
            ' covers the case where the count is an exact multiple of 24.
            Dim nbPages As Integer = CInt(Fix(_Factures.Count / _MaxLigneParPage)) + 1
            If _MaxLigneParPage - reste < 3 Then
                nbPages += 1
            End If

            Return nbPages
        End Function


        Protected Overrides Sub OnDocumentBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
            ' PrintMode2 only ever adds to the total, so resetting it here keeps a second print of
            ' the same report from carrying over the previous sum.
            _TotalTTC = 0

            If _Factures.Count > 0 Then
                _Annee = _Factures(0).Annee
                _Organisme = _Factures(0).Organisme
            End If
        End Sub

        Protected Overrides Sub OnDocumentQueryPageSettings(ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
        End Sub

        Protected Overrides Sub OnDocumentPrintPage(ByVal e As EtatPrintPageEventArgs)
            ' A missing argument is rejected before any drawing.
            If e Is Nothing Then Throw New NullReferenceException("e")
            PrintMode2(e)
        End Sub


        ''' <summary>
        ''' Draws one page: the title, then, if this page has at least one invoice, the grey header
        ''' row and up to 24 rows starting at indicePage; afterwards it decides whether another page
        ''' follows and prints the recap on the last page.
        ''' </summary>
        Private Sub PrintMode2(ByVal e As EtatPrintPageEventArgs)
            'Propriétés pour gérer le multipage.
            Dim indicePage As Integer = (CurrentPageNumber - 1) * _MaxLigneParPage

            Dim titre As String
            ' Stays 0 when the page has no rows, so the recap is then placed at 54, just under the
            ' title band.
            Dim y As Single = 0
            ' Row counter on this page, 1-based; after the loop it is one past the last printed
            ' row.
            Dim idxLigne As Integer = 1  'positionne la premiere ligne à 50 du haut

            ' The fonts are created and disposed again for every page.
            Using ftTitre As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline, GraphicsUnit.Point)
                Using ftColTitre As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
                    Using ftCol As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
                        ' Or evaluates both Nothing tests; either one being Nothing selects the
                        ' plain title without organisme or year.
                        titre = If(_Annee Is Nothing Or _Organisme Is Nothing, "Suivi des factures avec titres", "{0} - Suivi des factures avec titres - Année {1}".ToFormatInvariant(_Organisme.IdOrganisme, _Annee.Notation4Chiffres))
                        DrawString(titre, ftTitre, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, _HEntetePage), TxtAlignMiddleCenter)


                        'Tant qu'un element est dispo
                        If _Factures.Count >= indicePage + idxLigne Then
                            'Trace ligne d'entete à 50 par rapport au haut de la page
                            FillRectangle(Brushes.LightGray, New RectangleF(0, _HEntetePage, e.MarginBounds.Width, _HLigne))
                            ' The header row spans y 50 to 77 (50 + 27); the vertical lines at 60,
                            ' 100, 150, 230, 419, 608, 847, 907 and 967 are the same column edges
                            ' repeated for each invoice row below.
                            DrawLine(Pens.Black, 0, _HEntetePage, e.MarginBounds.Width, _HEntetePage)          'haut
                            DrawLine(Pens.Black, 0, 77, e.MarginBounds.Width, 77)                              'bas
                            DrawLine(Pens.Black, 0, _HEntetePage, 0, 77)                                        'gauche
                            DrawLine(Pens.Black, 60, _HEntetePage, 60, 77)                                      'Num Titre
                            DrawLine(Pens.Black, 100, _HEntetePage, 100, 77)                                    'paye
                            DrawLine(Pens.Black, 150, _HEntetePage, 150, 77)                                    'Num ordre
                            DrawLine(Pens.Black, 230, _HEntetePage, 230, 77)                                    'Num cheptel
                            DrawLine(Pens.Black, 419, _HEntetePage, 419, 77)                                    'Nom tiers
                            DrawLine(Pens.Black, 608, _HEntetePage, 608, 77)                                    'Commune
                            DrawLine(Pens.Black, 847, _HEntetePage, 847, 77)                                    'Detail prestation
                            DrawLine(Pens.Black, 907, _HEntetePage, 907, 77)                                    'Statut
                            DrawLine(Pens.Black, 967, _HEntetePage, 967, 77)                                    'reste à payer
                            DrawLine(Pens.Black, e.MarginBounds.Width, _HEntetePage, e.MarginBounds.Width, 77)  'droit

                            DrawString("N° Titre", ftColTitre, Brushes.Black, New RectangleF(0, _HEntetePage, 60, _HLigne), TxtAlignMiddleCenter)
                            DrawString("Payé", ftColTitre, Brushes.Black, New RectangleF(60, _HEntetePage, 40, _HLigne), TxtAlignMiddleCenter)
                            ' The N° Ordre column runs from 100 to 150, so its width of 50 is
                            ' given here by _HEntetePage.
                            DrawString("N° Ordre", ftColTitre, Brushes.Black, New RectangleF(100, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)
                            DrawString("N° Cheptel", ftColTitre, Brushes.Black, New RectangleF(150, _HEntetePage, 80, _HLigne), TxtAlignMiddleCenter)
                            DrawString("Nom", ftColTitre, Brushes.Black, New RectangleF(230, _HEntetePage, 189, _HLigne), TxtAlignMiddleCenter)
                            DrawString("Commune", ftColTitre, Brushes.Black, New RectangleF(419, _HEntetePage, 189, _HLigne), TxtAlignMiddleCenter)
                            DrawString("Détail de la prestation", ftColTitre, Brushes.Black, New RectangleF(608, _HEntetePage, 239, _HLigne), TxtAlignMiddleCenter)
                            DrawString("Total TTC", ftColTitre, Brushes.Black, New RectangleF(847, _HEntetePage, 60, _HLigne), TxtAlignMiddleCenter)
                            DrawString("Reste à payer", ftColTitre, Brushes.Black, New RectangleF(907, _HEntetePage, 60, _HLigne), TxtAlignMiddleCenter)
                            DrawString("Statut", ftColTitre, Brushes.Black, New RectangleF(967, _HEntetePage, 120, _HLigne), TxtAlignMiddleCenter)


                            ' Stops at the 24th row or when the collection runs out; indicePage +
                            ' idxLigne - 1 is the zero-based index, so page 2 row 1 reads
                            ' _Factures(24).
                            Do While idxLigne <= _MaxLigneParPage And _Factures.Count >= indicePage + idxLigne
                                Dim fact As Facture = _Factures(indicePage + idxLigne - 1)

                                ' Rounding each amount before adding makes the recap sum the
                                ' two-decimal values; Decimal.Round rounds midpoints to even, so
                                ' 1.005 counts as 1.00. The total is only complete once the last
                                ' page has been drawn.
                                _TotalTTC += Decimal.Round(fact.MontantTotal, 2)

                                'Position y de la ligne a imprimer
                                y = _HEntetePage + idxLigne * _HLigne

                                'fond grisé
                                If fact.RestePayer = 0 Then
                                    ' A fully paid invoice is marked only by shading the Payé
                                    ' cell; its top and bottom edges are drawn again over the
                                    ' fill.
                                    FillRectangle(Brushes.LightGray, New RectangleF(60, y, 40, _HLigne))
                                    DrawLine(Pens.Black, 60, y, 100, y)
                                    DrawLine(Pens.Black, 60, y + _HLigne, 100, y + _HLigne)
                                End If
                                'Trace bord gauche
                                DrawLine(Pens.Black, 0, y, 0, y + _HLigne)
                                DrawLine(Pens.Black, 60, y, 60, y + _HLigne)
                                DrawLine(Pens.Black, 100, y, 100, y + _HLigne)
                                DrawLine(Pens.Black, 150, y, 150, y + _HLigne)
                                DrawLine(Pens.Black, 230, y, 230, y + _HLigne)
                                DrawLine(Pens.Black, 419, y, 419, y + _HLigne)
                                DrawLine(Pens.Black, 608, y, 608, y + _HLigne)
                                DrawLine(Pens.Black, 847, y, 847, y + _HLigne)
                                DrawLine(Pens.Black, 907, y, 907, y + _HLigne)
                                DrawLine(Pens.Black, 967, y, 967, y + _HLigne)
                                DrawLine(Pens.Black, e.MarginBounds.Width, y, e.MarginBounds.Width, y + _HLigne)

                                'Trace falbala bas
                                DrawLine(Pens.Black, 0, y + _HLigne, e.MarginBounds.Width, y + _HLigne)

                                'Affichage N°Titre (60)
                                DrawString(fact.LibelleNumeroTitre, ftColTitre, Brushes.Black, New RectangleF(0, y + 1, 60, 26), TxtAlignMiddleCenter)

                                'Affichage N°Ordre (50)
                                DrawString(fact.LibelleNumeroOrdre, ftCol, Brushes.Black, New RectangleF(100, y + 1, _HEntetePage, 26), TxtAlignMiddleCenter)

                                'Affichage Cheptel (80)
                                DrawString(fact.Tiers.FormattedNumeroTiers, ftCol, Brushes.Black, New RectangleF(150, y + 1, 80, 26), TxtAlignMiddleCenter)

                                'Affichage Nom (189)
                                DrawString(fact.Destinataire1.Trim, ftCol, Brushes.Black, New RectangleF(230, y + 1, 189, 26), TxtAlignMiddleCenter)

                                'Affichage Ville (189)
                                DrawString(fact.Commune, ftCol, Brushes.Black, New RectangleF(419, y + 1, 189, 26), TxtAlignMiddleCenter)

                                'Affichage Prestation (239)
                                If String.IsNullOrEmpty(fact.LibelleAnneeMoisCL) Then
                                    ' Cell text boxes start at y + 1 and are 26 high so they sit
                                    ' inside the 27-high row borders.
                                    DrawString(fact.LibelleTypePrestation, ftCol, Brushes.Black, New RectangleF(608, y + 1, 239, 26), TxtAlignMiddleCenter)
                                Else
                                    ' When a month label exists, type and month share the same
                                    ' cell on two lines.
                                    DrawString(("{0}" & vbCrLf & "{1}").ToFormatInvariant(fact.LibelleTypePrestation, fact.LibelleAnneeMoisCL), ftCol, Brushes.Black, New RectangleF(608, y + 1, 239, 26), TxtAlignMiddleCenter)
                                End If

                                'Affichage TTC (60)
                                DrawString(fact.MontantTotal.ToCurrencyString(2), ftCol, Brushes.Black, New RectangleF(847, y + 1, 60, 26), TxtAlignMiddleRight)

                                'Affichage RestePayer (60)
                                DrawString(fact.RestePayer.ToCurrencyString(2), ftCol, Brushes.Black, New RectangleF(907, y + 1, 60, 26), TxtAlignMiddleRight)

                                'Affichage Statut (120)
                                DrawString(fact.LibelleStatutCourt, ftColTitre, Brushes.Black, New RectangleF(967, y + 1, 120, 26), TxtAlignMiddleCenter)

                                'compteur de ligne
                                idxLigne = idxLigne + 1
                            Loop
                        End If

                    End Using
                End Using
            End Using

            ' The footer is drawn on every page, before deciding whether more pages follow.
            PrintBasDePage(e)

            ' indicePage + idxLigne is the 1-based position just after the last printed row, so a
            ' larger count means rows remain. With exactly one invoice left this test is false,
            ' and the page-number test below still requests another page unless this is the last
            ' one.
            If _Factures.Count > indicePage + idxLigne Then
                e.HasMorePages = True
            Else ' Les factures à imprimer sont toutes affichées
                ' The recap is drawn only on the page numbered TotalPages; an earlier page that
                ' finishes the rows still requests one more page.
                If CurrentPageNumber = TotalPages Then    'Page Récapitulative

                    ' y is the top of the last printed row, so y + 54 leaves one empty row height
                    ' under it; with 3 rows the recap starts at 50 + 81 + 54 = 185.
                    PrintRecap(e, y + 54)
                Else
                    e.HasMorePages = True
                End If
            End If

        End Sub

        Protected Overrides Sub OnDocumentEndPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)

        End Sub

#End Region

#Region "Méthodes privées"

        ''' <summary>
        ''' Draws a 140-wide, 54-high box against the right edge: a 13.5 band for TOTAL, a 13.5 band
        ''' of labels and a 27 band of values, split 80 from the right into a 60-wide count column
        ''' and an 80-wide sum column.
        ''' </summary>
        Private Sub PrintRecap(ByRef e As EtatPrintPageEventArgs, ByVal yPos As Single)

            'Dessin de la zone de recap
            FillRectangle(Brushes.LightGray, New RectangleF(e.MarginBounds.Width - 140, yPos, 140, _HLigne))

            'haut
            DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos, e.MarginBounds.Width, yPos)
            'Ligne entete de la sous page
            DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos + 13.5F, e.MarginBounds.Width, yPos + 13.5F)
            'Ligne bas de l'entete
            DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos + _HLigne, e.MarginBounds.Width, yPos + _HLigne)
            'Bas
            DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos + 54, e.MarginBounds.Width, yPos + 54)
            'Gauche
            DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos, e.MarginBounds.Width - 140, yPos + 54)
            'Separateur Nb / Somme
            DrawLine(Pens.Black, e.MarginBounds.Width - 80, yPos + 13.5F, e.MarginBounds.Width - 80, yPos + 54)
            'Droit
            DrawLine(Pens.Black, e.MarginBounds.Width, yPos, e.MarginBounds.Width, yPos + 54)

            Using ftGras As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
                Using ftRecap As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
                    DrawString("TOTAL", ftGras, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos, 140, 13.5F), TxtAlignMiddleCenter)

                    'Affichage Nombre de Factures (60)
                    DrawString("Nb Fact.", ftGras, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + 13.5F, 60, 13.5F), TxtAlignMiddleCenter)
                    ' Counts every invoice in the list, not just those on this page.
                    DrawString(_Factures.Count.ToNumberString, ftRecap, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + _HLigne, 60, _HLigne), TxtAlignMiddleCenter)

                    'Affichage Somme TTC (80)
                    DrawString("Somme", ftGras, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + 13.5F, 80, 13.5F), TxtAlignMiddleCenter)
                    ' Shows the sum built up row by row in PrintMode2 rather than recomputing it
                    ' from _Factures.
                    DrawString(_TotalTTC.ToCurrencyString(2), ftRecap, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + _HLigne, 80, _HLigne), TxtAlignMiddleRight)
                End Using
            End Using

        End Sub

#End Region

    End Class

End Namespace
