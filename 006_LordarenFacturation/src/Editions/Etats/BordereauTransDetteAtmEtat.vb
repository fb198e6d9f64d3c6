' Prints a portrait report for one BordereauTransDetteAtm: a cover page with the slip header,
' general totals and a summary table of CVO amounts, then detail pages listing each cotisation
' with one sub-row per species. At print start the cotisations are sorted by NumeroTiersComplet
' and queued. Each detail page takes whole entries from the front of the queue while they fit
' above the footer. InternalCalculNombrePages predicts the same split with the same height rule,
' CalculateNbLignesForElement lines of 27 units each. The summary table has 5, 6 or 7 columns,
' chosen by comparing the accounting year or the campaign against 2009 and 2014. In cover-only
' mode printing stops after the first page.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Linq
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets

Namespace Editions.Etats
    ''' <summary>
    ''' Overrides the data check, the page count and the document print events of
    ''' BaseComptabiliteEtat. The state shared across pages is the queue of cotisations still to
    ''' print.
    ''' </summary>
    Public NotInheritable Class BordereauTransDetteAtmEtat
        Inherits BaseComptabiliteEtat

        ''' <summary>
        ''' The slip being printed. Every page reads it for titles, totals and cotisations, so
        ''' CheckDataIsValid must have accepted it first.
        ''' </summary>
        Private ReadOnly _Bordereau As BordereauTransDetteAtm
        ''' <summary>
        ''' When True, only the cover page is printed, and the page count leaves out detail pages as
        ''' well.
        ''' </summary>
        Private ReadOnly _OnlyPageDeGarde As Boolean
        ''' <summary>
        ''' Entries still to print. It is filled at print start and drained from the front by detail
        ''' pages, so at any moment it holds exactly what remains.
        ''' </summary>
        Private ReadOnly _Cotisations As New Queue(Of BilanCvoCotisation)

        ''' <summary>
        ''' Height of the title band on detail pages. The same 50 is also the left offset of the
        ''' table in PrintDetailCVO and the distance from topBord to the top of the cover frame.
        ''' </summary>
        Private Const _HEntetePagePaysage As Single = 50
        ''' <summary>
        ''' Vertical space taken by the three field rows of the cover block. The same value is
        ''' reused there as a label width and as an x position.
        ''' </summary>
        Private Const _HCaractGeneralSansTableau As Single = 110
        ''' <summary>
        ''' Height of one table line. The column header row is one line, an entry band is at least
        ''' two, and all page-fitting arithmetic multiplies line counts by this value.
        ''' </summary>
        Private Const _HLigne As Single = 27

        ''' <summary>
        ''' Default form: prints the cover followed by the detail pages.
        ''' </summary>
        Public Sub New(bord As BordereauTransDetteAtm, imprimante As String, nbCopies As Integer)
            Me.New(bord, imprimante, nbCopies, False)
        End Sub

        Public Sub New(bord As BordereauTransDetteAtm, imprimante As String, nbCopies As Integer, bOnlyPageGarde As Boolean)
            ' Base setup: report title, 40 on each margin (Margins units, hundredths of an inch),
            ' target printer and number of copies.
            MyBase.New("Bordereau Transfert C.V.O à l'A.T.M", False, 20, New Margins(40, 40, 40, 40), imprimante, nbCopies)

            _Bordereau = bord
            _OnlyPageDeGarde = bOnlyPageGarde
        End Sub

        ''' <summary>
        ''' Calls PromptInfoNoElement and returns False when there is no slip or it has no
        ''' cotisations. The page methods dereference _Bordereau without checking it.
        ''' </summary>
        Protected Overrides Function CheckDataIsValid() As Boolean
            If _Bordereau Is Nothing OrElse _Bordereau.NombreCotisations = 0 Then
                PromptInfoNoElement()
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Predicts the page total by replaying PrintPageDetail's fitting rule over the queued
        ''' entries, reading them without removing them. It therefore counts whatever the queue
        ''' holds when it runs.
        ''' </summary>
        Protected Overrides Function InternalCalculNombrePages(e As EtatPrintPageEventArgs) As Integer
            If e Is Nothing Then Throw New ArgumentNullException("e")

            Dim nbPagesGarde As Integer = 0
            Dim nbPagesDetail As Integer = 0
            Dim nbLignesDispoPageInitiale As Integer = 1

            ' Room left for entries on a detail page: the margin height minus the 50-unit title
            ' band, the 27-unit column header row and the footer. PrintPageDetail reaches the same
            ' limit by starting entries at y 77 and stopping at the margin height minus the
            ' footer.
            Dim hPageDetail As Single = e.MarginBounds.Height - _HEntetePagePaysage - _HLigne - HauteurPiedPage
            Dim hLignesDispo As Single
            Dim elemsdansPage As Integer = 0

            ' Detail pages are counted only when entries are queued and cover-only mode is off.
            ' The first entry always opens detail page 1.
            If _Cotisations.Count > 0 AndAlso Not _OnlyPageDeGarde Then
                nbPagesDetail = 1
                hLignesDispo = hPageDetail
                For Each elem In _Cotisations
                    ' Height of the entry's band, its line count times 27. Two species per line
                    ' gives 54 for up to four species and 81 for five or six.
                    Dim hRequis As Single = CalculateNbLignesForElement(elem) * _HLigne

                    ' An entry that fits is added to the current page. The comparison is <=,
                    ' matching PrintPageDetail, which stops only when the end would pass the
                    ' limit.
                    If hRequis <= hLignesDispo Then
                        hLignesDispo -= hRequis
                        elemsdansPage += 1
                        Continue For
                    End If

                    ' An entry is never split. One that doesn't fit opens a new page as its first
                    ' entry, so that page's remaining room is the full detail height minus this
                    ' entry.
                    elemsdansPage = 1
                    hLignesDispo = hPageDetail - hRequis
                    nbPagesDetail += 1
                Next
            End If

            ' The leading 1 is the cover page; nbPagesGarde stays 0. Example: 7 two-line entries
            ' (54 each) against 400 units of room all fit, since 378 <= 400, giving 1 + 1 = 2
            ' pages. Cover-only mode, or an empty queue, gives 1.
            Return nbLignesDispoPageInitiale + nbPagesDetail + nbPagesGarde
        End Function

        ''' <summary>
        ''' Number of 27-unit lines an entry band needs: half its species count rounded up, never
        ''' less than 2.
        ''' </summary>
        Private Shared Function CalculateNbLignesForElement(elem As BilanCvoCotisation) As Integer
            Dim nbLignesDansElem As Integer = 0
            If elem IsNot Nothing Then
                Dim nbEspeces As Integer = elem.CvoNombreEspeces
                ' Integer division plus a correction gives the ceiling. For 5 species, 5 \ 2 = 2,
                ' and since 2 * 2 < 5 one line is added, giving 3.
                nbLignesDansElem = nbEspeces \ 2
                If nbLignesDansElem * 2 < nbEspeces Then
                    nbLignesDansElem += 1
                End If
            End If
            ' A Nothing element, or 0, 1 or 2 species, still takes 2 lines. For example, 1 species
            ' gives 1 line, which is raised to 2. This leaves room for the address text and
            ' matches the sub-row layout in PrintLigneCVO.
            If nbLignesDansElem < 2 Then
                nbLignesDansElem = 2
            End If

            Return nbLignesDansElem
        End Function

        Protected Overrides Sub OnDocumentBeginPrint(e As Printing.PrintEventArgs)
            ' Sorting here fixes the order of the detail pages. Enqueue appends to whatever the
            ' queue already holds, and on a fresh instance the queue is empty until this runs.
            For Each cot In _Bordereau.Cotisations.OrderBy(Function(c) c.NumeroTiersComplet)
                _Cotisations.Enqueue(cot)
            Next
        End Sub

        Protected Overrides Sub OnDocumentQueryPageSettings(e As System.Drawing.Printing.QueryPageSettingsEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' Every page is forced to portrait, whatever the printer's default.
            e.PageSettings.Landscape = False
        End Sub

        ''' <summary>
        ''' Routes each page: cover only, the cover as page 1 followed by detail pages, or a detail
        ''' page.
        ''' </summary>
        Protected Overrides Sub OnDocumentPrintPage(e As EtatPrintPageEventArgs)
            If e Is Nothing Then Throw New NullReferenceException("e")

            ' Cover-only mode prints a single page. HasMorePages is forced to False after
            ' PrintPageDeGarde has set it to True.
            If _OnlyPageDeGarde Then
                PrintPageDeGarde(e)
                e.HasMorePages = False
                Return
            End If

            ' Page 1 is the cover. PrintPageDeGarde leaves HasMorePages True, so the detail pages
            ' follow.
            If CurrentPageNumber = 1 Then
                PrintPageDeGarde(e)
                Return
            End If

            ' Later pages consume the queue, and PrintPageDetail decides whether another page
            ' follows.
            PrintPageDetail(e)
        End Sub

        ''' <summary>
        ''' No end-of-print work is done. The queue is left as the last page left it.
        ''' </summary>
        Protected Overrides Sub OnDocumentEndPrint(e As System.Drawing.Printing.PrintEventArgs)
        End Sub

        ''' <summary>
        ''' Draws the cover: header, the general block on page 1, the campaign summary and the
        ''' footer, in that vertical order.
        ''' </summary>
        Private Sub PrintPageDeGarde(e As EtatPrintPageEventArgs)
            ' The base-class cover header is drawn from y 0 and returns the next free y. Thirty
            ' units are then left below it.
            Dim yPos As Single = PrintEntetePageGarde(0, "Bordereau transfert C.V.O à l'A.T.M n° {0}".ToFormatInvariant(_Bordereau.LibelleNumeroOrdre), _Bordereau.Description, _Bordereau.AnneeComptable, Nothing, _Bordereau.Organisme, e)
            yPos += 30

            ' The general characteristics block is drawn only when the current page number is 1.
            ' Otherwise the campaign summary starts right under the header.
            If CurrentPageNumber = 1 Then
                yPos = PrintPageDeGarde_CaractGenerale(yPos, e)
                yPos += 20
            End If

            ' Impression du bilan CVO
            PrintDetailCVO(yPos, e)

            ' Impression du bas de page
            PrintBasDePage(e)

            ' Requests the next page so detail pages follow the cover. In cover-only mode,
            ' OnDocumentPrintPage resets this to False right after.
            e.HasMorePages = True
        End Sub

        ''' <summary>
        ''' Draws the general characteristics block from yPos, including the accounting-year summary
        ''' table, inside a rounded frame. Returns the y just below the table plus 10.
        ''' </summary>
        Private Function PrintPageDeGarde_CaractGenerale(ByVal yPos As Single, e As EtatPrintPageEventArgs) As Single
            Dim pageWidth As Single = e.MarginBounds.Width
            ' Remembered so the frame can be drawn around the block once its full height is known.
            Dim topBord As Single = yPos

            Using fontBold = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point),
                fontRegular = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point),
                fontBoldBig = New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Point)

                ' A 20-unit gap, then a 30-unit title. The frame later starts at topBord + 50,
                ' just under this title.
                yPos += 20
                DrawString("Caractéristiques générales :", fontBoldBig, Brushes.Black, New RectangleF(0, yPos, pageWidth, 30), TxtAlignMiddleLeft)
                yPos += 30

                ' The fields sit in three 30-unit rows at yPos + 10, + 40 and + 70, with each
                ' value to the right of its bold label.
                DrawString("Date de validation :", fontBold, Brushes.Black, New RectangleF(10, yPos + 10, 190, 30), TxtAlignMiddleLeft)
                ' DateValidation is read only when HasValidation is True. Otherwise the text NON
                ' VALIDE takes its place.
                If _Bordereau.HasValidation Then
                    DrawString(_Bordereau.DateValidation.ToShortDateString, fontRegular, Brushes.Black, New RectangleF(200, yPos + 10, pageWidth - 200, 30), TxtAlignMiddleLeft)
                Else
                    DrawString("NON VALIDE", fontRegular, Brushes.Black, New RectangleF(200, yPos + 10, pageWidth - 200, 30), TxtAlignMiddleLeft)
                End If

                DrawString("Nb. cheptels :", fontBold, Brushes.Black, New RectangleF(10, yPos + 40, 150, 30), TxtAlignMiddleLeft)
                DrawString(_Bordereau.CvoTotal.NombrePieces.ToNumberString, fontRegular, Brushes.Black, New RectangleF(160, yPos + 40, 70, 30), TxtAlignMiddleLeft)

                ' _HCaractGeneralSansTableau (110) is used here as a label width. It is also the x
                ' position of the HT value and, after the block, the vertical advance.
                DrawString("Total UBE :", fontBold, Brushes.Black, New RectangleF(230, yPos + 40, _HCaractGeneralSansTableau, 30), TxtAlignMiddleLeft)
                DrawString(_Bordereau.CvoTotal.TotalUbe.ToNumberString(2), fontRegular, Brushes.Black, New RectangleF(340, yPos + 40, 120, 30), TxtAlignMiddleLeft)

                DrawString("Total H.T :", fontBold, Brushes.Black, New RectangleF(10, yPos + 70, 100, 30), TxtAlignMiddleLeft)
                DrawString(_Bordereau.CvoTotal.HT.ToCurrencyString(2), fontRegular, Brushes.Black, New RectangleF(_HCaractGeneralSansTableau, yPos + 70, 120, 30), TxtAlignMiddleLeft)

                DrawString("Total T.V.A :", fontBold, Brushes.Black, New RectangleF(230, yPos + 70, _HCaractGeneralSansTableau, 30), TxtAlignMiddleLeft)
                DrawString(_Bordereau.CvoTotal.Tva.ToCurrencyString(2), fontRegular, Brushes.Black, New RectangleF(340, yPos + 70, 120, 30), TxtAlignMiddleLeft)

                DrawString("Total T.T.C :", fontBold, Brushes.Black, New RectangleF(460, yPos + 70, _HCaractGeneralSansTableau, 30), TxtAlignMiddleLeft)
                DrawString(_Bordereau.CvoTotal.Ttc.ToCurrencyString(2), fontRegular, Brushes.Black, New RectangleF(570, yPos + 70, pageWidth - 570, 30), TxtAlignMiddleLeft)
            End Using
            ' Moves past the field rows: the last row's 70 offset plus its 30 height plus 10
            ' equals 110.
            yPos += _HCaractGeneralSansTableau

            ' Impression du bilan CVO
            Dim coin As New PointF(20, yPos)
            ' Layout by accounting year: up to 2009, five columns; above 2009 and up to 2014, six;
            ' later years, seven, with a Forf. Bov. column. The table is inset 20 units, is 40
            ' narrower than the page, and has 30-unit rows and a 10-point header font.
            If _Bordereau.AnneeComptable <= 2009 Then
                yPos = PrintBilanCVO_Mode1(coin, pageWidth - 40, 30, 10, "BILAN C.V.O", _Bordereau)
            ElseIf _Bordereau.AnneeComptable <= 2014 Then
                yPos = PrintBilanCVO_Mode2(coin, pageWidth - 40, 30, 10, "BILAN C.V.O", _Bordereau)
            Else
                yPos = PrintBilanCVO_Mode3(coin, pageWidth - 40, 30, 10, "BILAN C.V.O", _Bordereau)
            End If

            ' Adds 10 units of padding under the table. The rounded frame (corner value 20) then
            ' runs from topBord + 50 down to this y, enclosing the fields and the table but
            ' leaving the title outside.
            yPos += 10

            ' Impression d'un rectangle de couleur autour des caractéristiques génréales
            DrawCurvedRectangle(Pens.Black, New RectangleF(0, topBord + _HEntetePagePaysage, pageWidth, yPos - topBord - _HEntetePagePaysage), 20)

            Return yPos
        End Function

        ''' <summary>
        ''' Draws the titled summary of _Bordereau.BilanCvo inside a frame reaching the footer. It
        ''' is the last content drawn before the footer on the cover.
        ''' </summary>
        Private Sub PrintDetailCVO(ByVal yPos As Single, e As EtatPrintPageEventArgs)
            Dim pageWidth As Single = e.MarginBounds.Width
            Dim pageHeight As Single = e.MarginBounds.Height

            Using fontBoldBig = New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Point)
                DrawString("Détail des campagnes de cotisation :", fontBoldBig, Brushes.Black, New RectangleF(0, yPos, pageWidth, 30), TxtAlignMiddleLeft)
                yPos += 30
            End Using

            ' The frame runs from below the title to the footer line (margin height minus
            ' HauteurPiedPage), whatever the height of the table.
            DrawCurvedRectangle(Pens.Black, New RectangleF(0, yPos, pageWidth, pageHeight - yPos - HauteurPiedPage), 20)
            yPos += 10

            ' Impression du bilan CVO
            Dim coin As New PointF(_HEntetePagePaysage, yPos)
            ' Uses the same 2009 and 2014 thresholds, but compares them with Campagne rather than
            ' the accounting year, so this table and the one in the general block can differ in
            ' layout. The table starts 50 units from the left, is 100 narrower, and uses 20-unit
            ' rows.
            If _Bordereau.Campagne <= 2009 Then
                PrintBilanCVO_Mode1(coin, pageWidth - 100, 20, 10, _Bordereau.Campagne.Notation4Chiffres, _Bordereau.BilanCvo)
            ElseIf _Bordereau.Campagne <= 2014 Then
                PrintBilanCVO_Mode2(coin, pageWidth - 100, 20, 10, _Bordereau.Campagne.Notation4Chiffres, _Bordereau.BilanCvo)
            Else
                PrintBilanCVO_Mode3(coin, pageWidth - 100, 20, 10, _Bordereau.Campagne.Notation4Chiffres, _Bordereau.BilanCvo)
            End If
        End Sub

        ''' <summary>
        ''' Draws a 6-row, 5-column grid at topLeftCorner. Row 0 holds the headers; rows 1 to 5 hold
        ''' piece count, UBE, HT, TVA and TTC, one column per species group. Returns the y given
        ''' back by PrintTableau, which the general block uses as its next position.
        ''' </summary>
        Private Function PrintBilanCVO_Mode1(topLeftCorner As PointF, width As Single, hLigne As Integer,
                                             fontSize As Integer, titreTableau As String,
                                             bil As ITotauxCvo) As Single

            ' Values use 80 % of the header font size converted by CInt, so 10 gives 8.
            Dim fontSmallSize As Integer = CInt(fontSize * 0.8)

            ' Cells are inset 5 units on the left and right so that centred and right-aligned text
            ' stays clear of the grid lines.
            Dim mbox As New Printing.Margins(5, 5, 0, 0)
            ' Equal columns: a width of 700 gives 140 each.
            Dim lCol As Single = width / 5
            ' The grid is drawn before the text, so the text is painted over it.
            Dim y As Single = PrintTableau(topLeftCorner, 6, 5, hLigne, lCol)

            Using fontBold = New Font("Arial", fontSize, FontStyle.Bold, GraphicsUnit.Point),
                fontSmall = New Font("Arial", fontSmallSize, FontStyle.Regular, GraphicsUnit.Point)

                DrawString(titreTableau, fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Bovins", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 1, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Ovins", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 2, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Caprins", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 3, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Mixte", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 4, hLigne, lCol, mbox), TxtAlignMiddleCenter)

                DrawString("Nb. Cotis.", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("{0}".ToFormat(bil.CvoBovin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoOvin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoCaprin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                ' The Mixte column shows the CvoForfaitOC totals.
                DrawString("{0}".ToFormat(bil.CvoForfaitOC.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total UBE", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("{0:N2}".ToFormat(bil.CvoBovin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0:N2}".ToFormat(bil.CvoOvin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0:N2}".ToFormat(bil.CvoCaprin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0:N2}".ToFormat(bil.CvoForfaitOC.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total HT", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoCaprin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total TVA", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoCaprin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total TTC", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoCaprin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
            End Using

            Return y
        End Function

        ''' <summary>
        ''' Six-column form of the same table: a merged Ovi./Cap. column (CvoOvinCaprin), then Forf.
        ''' O/C, Equins and Volailles. The rows, fonts and return value are as in Mode1.
        ''' </summary>
        Private Function PrintBilanCVO_Mode2(topLeftCorner As PointF, width As Single, hLigne As Integer,
                                             fontSize As Integer, titreTableau As String,
                                             bil As ITotauxCvo) As Single

            Dim fontSmallSize As Integer = CInt(fontSize * 0.8)

            Dim mbox As New Printing.Margins(5, 5, 0, 0)
            ' A width of 700 gives about 116.7 per column.
            Dim lCol As Single = width / 6
            Dim y As Single = PrintTableau(topLeftCorner, 6, 6, hLigne, lCol)

            Using fontBold = New Font("Arial", fontSize, FontStyle.Bold, GraphicsUnit.Point),
                fontSmall = New Font("Arial", fontSmallSize, FontStyle.Regular, GraphicsUnit.Point)

                DrawString(titreTableau, fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Bovins", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 1, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Ovi./Cap.", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 2, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Forf. O/C", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 3, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Equins", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 4, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Volailles", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 5, hLigne, lCol, mbox), TxtAlignMiddleCenter)

                DrawString("Nb. Cotis.", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("{0}".ToFormat(bil.CvoBovin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoOvinCaprin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoForfaitOC.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoEquin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoVolaille.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total UBE", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("{0:N2}".ToFormat(bil.CvoBovin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0:N2}".ToFormat(bil.CvoOvinCaprin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                ' Forf. O/C has no UBE figure. Its cell is filled light gray, inset 1 unit on each
                ' side so the grid lines around it stay visible.
                FillRectangle(Brushes.LightGray, GetCaseTableau(topLeftCorner, 2, 3, hLigne, lCol, New Printing.Margins(1, 1, 1, 1)))
                DrawString("{0:N2}".ToFormat(bil.CvoEquin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0:N2}".ToFormat(bil.CvoVolaille.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total HT", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvinCaprin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoEquin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoVolaille.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total TVA", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvinCaprin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoEquin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoVolaille.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total TTC", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvinCaprin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoEquin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoVolaille.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)
            End Using

            Return y
        End Function

        ''' <summary>
        ''' Seven-column form that adds Forf. Bov. (CvoForfaitBovin) after Bovins. Both Forf.
        ''' columns get a gray UBE cell instead of a number.
        ''' </summary>
        Private Function PrintBilanCVO_Mode3(topLeftCorner As PointF, width As Single, hLigne As Integer,
                                             fontSize As Integer, titreTableau As String,
                                             bil As ITotauxCvo) As Single

            Dim fontSmallSize As Integer = CInt(fontSize * 0.8)

            Dim mbox As New Printing.Margins(5, 5, 0, 0)
            ' A width of 700 gives 100 per column.
            Dim lCol As Single = width / 7
            Dim y As Single = PrintTableau(topLeftCorner, 6, 7, hLigne, lCol)

            Using fontBold = New Font("Arial", fontSize, FontStyle.Bold, GraphicsUnit.Point),
                fontSmall = New Font("Arial", fontSmallSize, FontStyle.Regular, GraphicsUnit.Point)

                DrawString(titreTableau, fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Bovins", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 1, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Forf. Bov.", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 2, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Ovi./Cap.", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 3, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Forf. O/C", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 4, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Equins", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 5, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("Volailles", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 0, 6, hLigne, lCol, mbox), TxtAlignMiddleCenter)

                DrawString("Nb. Cotis.", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("{0}".ToFormat(bil.CvoBovin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoForfaitBovin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoOvinCaprin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoForfaitOC.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoEquin.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0}".ToFormat(bil.CvoVolaille.NombrePieces), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 1, 6, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total UBE", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString("{0:N2}".ToFormat(bil.CvoBovin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                FillRectangle(Brushes.LightGray, GetCaseTableau(topLeftCorner, 2, 2, hLigne, lCol, New Printing.Margins(1, 1, 1, 1)))
                DrawString("{0:N2}".ToFormat(bil.CvoOvinCaprin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                FillRectangle(Brushes.LightGray, GetCaseTableau(topLeftCorner, 2, 4, hLigne, lCol, New Printing.Margins(1, 1, 1, 1)))
                DrawString("{0:N2}".ToFormat(bil.CvoEquin.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString("{0:N2}".ToFormat(bil.CvoVolaille.TotalUbe), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 2, 6, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total HT", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitBovin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvinCaprin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoEquin.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoVolaille.HT.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 3, 6, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total TVA", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitBovin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvinCaprin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoEquin.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoVolaille.Tva.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 4, 6, hLigne, lCol, mbox), TxtAlignMiddleRight)

                DrawString("Total TTC", fontBold, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 0, hLigne, lCol, mbox), TxtAlignMiddleCenter)
                DrawString(bil.CvoBovin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 1, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitBovin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 2, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoOvinCaprin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 3, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoForfaitOC.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 4, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoEquin.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 5, hLigne, lCol, mbox), TxtAlignMiddleRight)
                DrawString(bil.CvoVolaille.Ttc.ToCurrencyString(2), fontSmall, Brushes.Black, GetCaseTableau(topLeftCorner, 5, 6, hLigne, lCol, mbox), TxtAlignMiddleRight)
            End Using

            Return y
        End Function

        ''' <summary>
        ''' Draws one detail page: title band, column header row, then whole entries from the front
        ''' of the queue until the next one would cross the footer line.
        ''' </summary>
        Private Sub PrintPageDetail(e As EtatPrintPageEventArgs)
            Dim yPos As Single = 0
            Dim pageWidth As Single = e.MarginBounds.Width
            ' Bottom limit for entry bands: an entry may end exactly on it but not past it.
            Dim hLignesDispo As Single = e.MarginBounds.Height - HauteurPiedPage

            Using fontBoldBig = New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point),
                fontBold = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)

                ' The title and the description share one 45-unit band. The title is aligned to
                ' its top and the description to its bottom.
                DrawString("Bordereau de transfert C.V.O à l'A.T.M n° {0}".ToFormatInvariant(_Bordereau.LibelleNumeroOrdre), fontBoldBig, Brushes.Black, New RectangleF(0, 0, pageWidth, 45), TxtAlignTopCenter)
                DrawString("- {0} -".ToFormatInvariant(_Bordereau.Description), fontBold, Brushes.Black, New RectangleF(0, 0, pageWidth, 45), TxtAlignBottomCenter)
            End Using
            ' Moves past the 50-unit title band. PrintElement called with Nothing then draws the
            ' 27-unit header row and returns y 77, the same start InternalCalculNombrePages
            ' assumes.
            yPos += _HEntetePagePaysage

            ' Impression des entêtes de colonnes
            yPos = PrintElement(e, Nothing, yPos)

            ' Impression des différents types de produits
            Do While _Cotisations.Count > 0
                ' Looks at the head entry without removing it. If its band would cross the limit,
                ' it stays queued for the next page. Example: with a limit of 900 and y at 860, a
                ' 2-line entry would end at 914, so the page stops.
                If yPos + _HLigne * CalculateNbLignesForElement(_Cotisations(0)) > hLignesDispo Then
                    Exit Do
                End If

                ' The entry is removed only once it is certain to be printed, so the queue keeps
                ' exactly the entries still owed.
                yPos = PrintElement(e, _Cotisations.Dequeue, yPos)
            Loop

            ' Impression du bas de page
            PrintBasDePage(e)

            ' Another page is requested only while entries remain.
            If _Cotisations.Count > 0 Then
                e.HasMorePages = True
            End If
        End Sub

        ''' <summary>
        ''' Draws one band of the detail table at yPos and returns yPos plus the band height. With
        ''' elem Nothing it draws the gray 27-unit header row. Otherwise it draws an entry band of
        ''' CalculateNbLignesForElement(elem) lines, with one sub-row per species that has pieces.
        ''' </summary>
        Private Function PrintElement(e As EtatPrintPageEventArgs, elem As BilanCvoCotisation, yPos As Single) As Single
            Dim topElem, bottomElem, heightElem As Single

            ' The fixed columns take 80 + 80 + 270 = 430 units, and the rest is split into 5 equal
            ' columns. With a margin width of 700, each is (700 - 430) / 5 = 54.
            Dim wColonnes As Single = (e.MarginBounds.Width - 80 - 80 - 270) / 5

            Using fontBoldPetite = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point),
                fontPetite = New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)

                ' Impression des entêtes de colonnes
                If elem Is Nothing Then
                    ' The header row is one line high and, unlike entry bands, has both top and
                    ' bottom lines and a gray fill.
                    topElem = yPos
                    heightElem = _HLigne
                    bottomElem = topElem + heightElem

                    ' Impression du fond de couleur
                    FillRectangle(Brushes.LightGray, New RectangleF(0, topElem, e.MarginBounds.Width, heightElem))

                    ' Impression des traits horizontaux
                    DrawLine(Pens.Black, 0, topElem, e.MarginBounds.Width, topElem)
                    DrawLine(Pens.Black, 0, bottomElem, e.MarginBounds.Width, bottomElem)

                    ' Impression des traits verticaux
                    DrawLine(Pens.Black, 0, topElem, 0, bottomElem)
                    ' Vertical separators at x 0, 80 and 160, at 430 + k × wColonnes for k = 0 to
                    ' 4, and at the right edge. These match the text rectangles drawn below.
                    DrawLine(Pens.Black, 80, topElem, 80, bottomElem)
                    DrawLine(Pens.Black, 160, topElem, 160, bottomElem)
                    For compteur = 0 To 4
                        DrawLine(Pens.Black, 430 + wColonnes * compteur, topElem, 430 + wColonnes * compteur, bottomElem)
                    Next
                    DrawLine(Pens.Black, e.MarginBounds.Width, topElem, e.MarginBounds.Width, bottomElem)

                    DrawString("Campagne", fontBoldPetite, Brushes.Black, New RectangleF(0, topElem, 80, heightElem), TxtAlignMiddleCenter)
                    DrawString("N° Cheptel", fontBoldPetite, Brushes.Black, New RectangleF(80, topElem, 80, heightElem), TxtAlignMiddleCenter)
                    DrawString("Nom Eleveur", fontBoldPetite, Brushes.Black, New RectangleF(160, topElem, 270, heightElem), TxtAlignMiddleCenter)
                    DrawString("Espèces", fontBoldPetite, Brushes.Black, New RectangleF(430, topElem, wColonnes, heightElem), TxtAlignMiddleCenter)
                    DrawString("Total UBE", fontBoldPetite, Brushes.Black, New RectangleF(430 + wColonnes * 1, topElem, wColonnes, heightElem), TxtAlignMiddleCenter)
                    DrawString("CVO HT", fontBoldPetite, Brushes.Black, New RectangleF(430 + wColonnes * 2, topElem, wColonnes, heightElem), TxtAlignMiddleCenter)
                    DrawString("CVO TVA", fontBoldPetite, Brushes.Black, New RectangleF(430 + wColonnes * 3, topElem, wColonnes, heightElem), TxtAlignMiddleCenter)
                    DrawString("CVO TTC", fontBoldPetite, Brushes.Black, New RectangleF(430 + wColonnes * 4, topElem, wColonnes, heightElem), TxtAlignMiddleCenter)
                Else
                    Dim nbLignesDansElem As Integer = CalculateNbLignesForElement(elem)

                    ' Impression des traits verticaux
                    topElem = yPos
                    ' The band height uses the same line count as page fitting, so printed bands
                    ' match the page count and the fit check.
                    heightElem = nbLignesDansElem * _HLigne
                    bottomElem = topElem + heightElem
                    ' Entry bands draw no top line. Their top edge is the bottom line of the band
                    ' above, either the header row or the previous entry.
                    DrawLine(Pens.Black, 0, topElem, 0, bottomElem)
                    DrawLine(Pens.Black, 80, topElem, 80, bottomElem)
                    DrawLine(Pens.Black, 160, topElem, 160, bottomElem)
                    For compteur = 0 To 4
                        DrawLine(Pens.Black, 430 + wColonnes * compteur, topElem, 430 + wColonnes * compteur, bottomElem)
                    Next
                    DrawLine(Pens.Black, e.MarginBounds.Width, topElem, e.MarginBounds.Width, bottomElem)
                    DrawLine(Pens.Black, 0, bottomElem, e.MarginBounds.Width, bottomElem)

                    ' Impressions des données
                    DrawString(elem.Campagne.Notation4Chiffres, fontBoldPetite, Brushes.Black, New RectangleF(0, topElem + 1, 80, heightElem - 1), TxtAlignMiddleCenter)
                    ' Text rectangles start 1 unit below the top edge and are 1 unit shorter (2
                    ' for the address) to stay off the border lines.
                    DrawString(elem.NumeroTiersComplet, fontPetite, Brushes.Black, New RectangleF(80, topElem + 1, 80, heightElem - 1), TxtAlignMiddleCenter)
                    DrawString(elem.FactureAdresseCompleteFormatted, fontPetite, Brushes.Black, New RectangleF(160, topElem + 1, 270, heightElem - 2), TxtAlignMiddleCenter)

                    ' Impression Details CVO
                    Dim rangEnCoursImpr = 1

                    ' Species are printed in a fixed order, and those with no pieces are skipped.
                    ' rangEnCoursImpr gives each printed species its sub-row, starting at 1.
                    ' PrintLigneCVO throws when the rank exceeds CvoNombreEspeces, so that count
                    ' must cover every species with pieces.
                    If elem.CvoBovin.NombrePieces > 0 Then
                        PrintLigneCVO(e, rangEnCoursImpr, topElem, 430, wColonnes,
                                      elem.CvoNombreEspeces, "Bovins", elem.CvoBovin, False)
                        rangEnCoursImpr += 1
                    End If
                    If elem.CvoForfaitBovin.NombrePieces > 0 Then
                        ' Forf. rows pass True, so PrintLigneCVO shows 1 forfait instead of a UBE
                        ' total.
                        PrintLigneCVO(e, rangEnCoursImpr, topElem, 430, wColonnes,
                                      elem.CvoNombreEspeces, "Forf. Bov.", elem.CvoForfaitBovin, True)
                        rangEnCoursImpr += 1
                    End If
                    If elem.CvoOvinCaprin.NombrePieces > 0 Then
                        PrintLigneCVO(e, rangEnCoursImpr, topElem, 430, wColonnes,
                                      elem.CvoNombreEspeces, "Ovi./Cap.", elem.CvoOvinCaprin, False)
                        rangEnCoursImpr += 1
                    End If
                    If elem.CvoForfaitOC.NombrePieces > 0 Then
                        PrintLigneCVO(e, rangEnCoursImpr, topElem, 430, wColonnes,
                                      elem.CvoNombreEspeces, "Forf. O/C", elem.CvoForfaitOC, True)
                        rangEnCoursImpr += 1
                    End If
                    If elem.CvoEquin.NombrePieces > 0 Then
                        PrintLigneCVO(e, rangEnCoursImpr, topElem, 430, wColonnes,
                                      elem.CvoNombreEspeces, "Equins", elem.CvoEquin, False)
                        rangEnCoursImpr += 1
                    End If
                    ' Volailles is last in the order, so the rank isn't advanced after it.
                    If elem.CvoVolaille.NombrePieces > 0 Then
                        PrintLigneCVO(e, rangEnCoursImpr, topElem, 430, wColonnes,
                                      elem.CvoNombreEspeces, "Volailles", elem.CvoVolaille, False)
                    End If
                End If
            End Using

            ' For the header, heightElem is 27, so the first entry starts 27 units lower.
            Return yPos + heightElem
        End Function

        ''' <summary>
        ''' Draws one species sub-row inside an entry band: name, then UBE or 1 forfait, then HT,
        ''' TVA and TTC across five columns starting at xPos. The vertical slot depends on the
        ''' entry's species count and this species' rank.
        ''' </summary>
        Private Sub PrintLigneCVO(e As EtatPrintPageEventArgs, rangEspece As Integer,
                                  yPos As Single, xPos As Single, lCol As Single,
                                  nbEspeces As Integer, espece As String, bilCvo As MontantCvo, isForfait As Boolean)

            If e Is Nothing Then Throw New ArgumentNullException("e")

            Dim yPosEspece As Single = 0
            Dim heightEspece As Single

            ' The rank must stay within the declared species count. Callers start ranks at 1, so
            ' an nbEspeces of 0 always fails here.
            If rangEspece > nbEspeces Then
                Throw New InvalidOperationException("Le rang de traitement d'une espèce est plus élevé que le nombre d'espèces de cet élément.")
            End If

            ' Sub-rows are 12.5 units high with a 1-unit gap between them. Except for the 1- and
            ' 3-species cases, rank r starts at yPos + 1 + (r - 1) × 13.5.
            Select Case nbEspeces
                ' A single species gets one taller slot, 25 units (27 - 2) from yPos + 1. That is
                ' the upper part of its 54-unit band.
                Case 1
                    yPosEspece = yPos + 1
                    heightEspece = _HLigne - 2
                ' Two species: slots at + 1 and + 14.5, in a 54-unit band.
                Case 2
                    If rangEspece = 1 Then
                        yPosEspece = yPos + 1
                    End If
                    If rangEspece = 2 Then
                        yPosEspece = yPos + 1 + 12.5F + 1
                    End If
                    heightEspece = 12.5F
                ' Three species are pushed down by 6.25 inside the 54-unit band: slots at + 7.25,
                ' + 20.75 and + 34.25, the last ending at 46.75.
                Case 3
                    If rangEspece = 1 Then
                        yPosEspece = yPos + 6.25F + 1
                    End If
                    If rangEspece = 2 Then
                        yPosEspece = yPos + 6.25F + 1 + 12.5F + 1
                    End If
                    If rangEspece = 3 Then
                        yPosEspece = yPos + 6.25F + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    heightEspece = 12.5F
                ' Four species fill the 54-unit band: slots at + 1, + 14.5, + 28 and + 41.5, the
                ' last ending at 54.
                Case 4
                    If rangEspece = 1 Then
                        yPosEspece = yPos + 1
                    End If
                    If rangEspece = 2 Then
                        yPosEspece = yPos + 1 + 12.5F + 1
                    End If
                    If rangEspece = 3 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    If rangEspece = 4 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    heightEspece = 12.5F
                ' Five species get a 3-line band (81 units). The fifth slot starts at + 55 and
                ' ends at 67.5.
                Case 5
                    If rangEspece = 1 Then
                        yPosEspece = yPos + 1
                    End If
                    If rangEspece = 2 Then
                        yPosEspece = yPos + 1 + 12.5F + 1
                    End If
                    If rangEspece = 3 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    If rangEspece = 4 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    If rangEspece = 5 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    heightEspece = 12.5F
                ' Six species: the sixth slot starts at + 68.5 and ends at 81, the bottom of the
                ' 3-line band.
                Case 6
                    If rangEspece = 1 Then
                        yPosEspece = yPos + 1
                    End If
                    If rangEspece = 2 Then
                        yPosEspece = yPos + 1 + 12.5F + 1
                    End If
                    If rangEspece = 3 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    If rangEspece = 4 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    If rangEspece = 5 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    If rangEspece = 6 Then
                        yPosEspece = yPos + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1 + 12.5F + 1
                    End If
                    heightEspece = 12.5F
                ' The 81-unit band holds 6 slots of 13.5, so an entry with more than 6 species
                ' throws instead of drawing.
                Case Else
                    Throw New InvalidOperationException("Il y a plus de 6 espèces pour cet élément.")
            End Select

            Using fontBold = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point),
                fontRegular = New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)

                ' Each value sits in its column with 5 units of padding on both sides (width lCol
                ' - 10). The species name takes the first column at xPos.
                DrawString(espece, fontRegular, Brushes.Black, New RectangleF(xPos + 5, yPosEspece, lCol - 10, heightEspece), TxtAlignMiddleCenter)
                If isForfait Then
                    ' Forf. rows show the text 1 forfait in the UBE column instead of a figure.
                    DrawString("1 forfait", fontRegular, Brushes.Black, New RectangleF(xPos + lCol * 1 + 5, yPosEspece, lCol - 10, heightEspece), TxtAlignMiddleRight)
                Else
                    DrawString(bilCvo.TotalUbe.ToNumberString(2), fontRegular, Brushes.Black, New RectangleF(xPos + lCol * 1 + 5, yPosEspece, lCol - 10, heightEspece), TxtAlignMiddleRight)
                End If
                ' The HT, TVA and TTC amounts go in the third to fifth columns, right-aligned with
                ' two decimals.
                DrawString(bilCvo.HT.ToCurrencyString(2), fontRegular, Brushes.Black, New RectangleF(xPos + lCol * 2 + 5, yPosEspece, lCol - 10, heightEspece), TxtAlignMiddleRight)
                DrawString(bilCvo.Tva.ToCurrencyString(2), fontRegular, Brushes.Black, New RectangleF(xPos + lCol * 3 + 5, yPosEspece, lCol - 10, heightEspece), TxtAlignMiddleRight)
                DrawString(bilCvo.Ttc.ToCurrencyString(2), fontRegular, Brushes.Black, New RectangleF(xPos + lCol * 4 + 5, yPosEspece, lCol - 10, heightEspece), TxtAlignMiddleRight)
            End Using
        End Sub
    End Class
End Namespace
