' Prints a paginated list of one contribution type's invoices for a single organism, then a recap
' box of paid and unpaid counts and sums on the final page. The constructor checks that all
' invoices belong to the organism of the contribution type and keeps that organism's account
' summary for the recap. The base print class calls CheckDataIsValid, InternalCalculNombrePages
' and OnDocumentPrintPage; each page locates its rows from CurrentPageNumber and compares it with
' TotalPages. Each page gets the titles, a header band, up to 24 invoice rows and the page footer.
Imports GallaTor.Extensions

Namespace Facturation.Editions.Etats

  Public Class ListeCotisation
    Inherits GallaTor.Objets.Editions.BaseEtat

#Region " Constantes "

    ''' <summary>
    ''' Rows per page, used both to count pages and to find the first invoice of each page, so both
    ''' stay consistent.
    ''' </summary>
    Private Const _MaxLigneParPage As Integer = 24
    ''' <summary>
    ''' Height of the title band, 50 units, which is also the Y of the column header row and the
    ''' width of the order number, postal code and title number columns; changing it moves all of
    ''' these.
    ''' </summary>
    Private Const _HEntetePage As Single = 50.0F
    ''' <summary>
    ''' Row height; the header band runs from 50 to 50 + 27 = 77, the literal 77 used for the
    ''' header's vertical lines.
    ''' </summary>
    Private Const _HLigne As Single = 27.0F

#End Region

#Region " Membres "

    Private ReadOnly _Factures As Objets.FactureCollection
    Private ReadOnly _Bilan As Objets.EtatCompteEleveur
    ''' <summary>
    ''' Left Nothing when the invoice collection is empty, a case CheckDataIsValid reports as having
    ''' nothing to print.
    ''' </summary>
    Private ReadOnly _TypCot As Objets.TypeCotisation

#End Region

#Region " Constructeurs "

    ''' <summary>
    ''' Initialise une nouvelle instance de <see cref="ListeCotisation"/>.
    ''' </summary>
    ''' <param name="typCot">Type de cotisation concentré par la liste.</param>
    ''' <param name="factures">Factures de l'état.</param>
    ''' <param name="imprimante">Nom de l'imprimante</param>
    ''' <param name="iNombreCopies">Nombre de copies à imprimer</param>
    Public Sub New(ByVal typCot As Objets.TypeCotisation, ByVal factures As Objets.FactureCollection, ByVal imprimante As String, ByVal iNombreCopies As Integer)
      MyBase.New("Liste cotisation", True, 20.0F, New Printing.Margins(40, 40, 40, 40), imprimante, iNombreCopies)
      ' Argument checks come after MyBase.New because Visual Basic requires the base constructor
      ' call to be the first statement.
      If typCot Is Nothing Then Throw New ArgumentNullException("typCot")
      If factures Is Nothing Then Throw New ArgumentNullException("factures")

      _Factures = factures
      _TypCot = typCot

      ' With no invoices there is no organism to look up, so the constructor stops here and _Bilan
      ' stays Nothing.
      If factures.Count = 0 Then
        Return
      End If

      ' The summary is keyed by organism code; exactly one entry, equal to the contribution type's
      ' CodeOrganisme, is required. Invoices from two organisms give Count = 2 and an
      ' InvalidOperationException.
      Dim bilan As Objets.EtatCompteEleveurDictionary = factures.EtatCompte
      If bilan.Count <> 1 OrElse (Not bilan.ContainsKey(_TypCot.CodeOrganisme)) Then
        Throw New InvalidOperationException("Les factures de cette liste sont issues de plusieurs organismes ou l'organisme relatif à ces factures n'est pas présent dans le bilan final, ce qui n'est pas normal.")
      End If

      ' This is the only summary read by PrintRecap.
      Me._Bilan = bilan.Item(_TypCot.CodeOrganisme)
    End Sub

#End Region

#Region " CheckValide "

    ''' <summary>
    ''' Vérifie que les données pour imprimer cet état ne présentent pas 
    ''' d'incohérences.
    ''' </summary>
    ''' <returns><c>True</c> si les données sont correctes; <c>False</c></returns>
    Protected Overrides Function CheckDataIsValid() As Boolean
      ' An empty list shows the "no element" prompt and cancels printing instead of producing a
      ' blank report.
      If _Factures Is Nothing OrElse _Factures.Count = 0 Then
        Me.PromptInfoNoElement()
        Return False
      End If

      Return True
    End Function

#End Region

#Region " Calcul Nb Pages "

    ''' <summary>
    ''' Calcule le nombre de pages à imprimer et définit la propriété 
    ''' <see cref="BaseEtat.NombrePages"/>.
    ''' </summary>
    ''' <param name="e">Argument</param>
    ''' <returns>Nombre de pages</returns>
    Protected Overrides Function InternalCalculNombrePages(ByVal e As GallaTor.Objets.Editions.EtatPrintPageEventArgs) As Integer
      Dim iNbPages As Integer
      Dim iNbOrphelin As Integer

      'Calcul du nombre de pages
      iNbOrphelin = _Factures.Count Mod _MaxLigneParPage
      ' Integer division plus one page. With 30 invoices: 30 Mod 24 = 6 orphans, 30 \ 24 + 1 = 2
      ' pages, and 24 - 6 = 18 free rows is enough room. With 22 invoices: 1 page, but only 2 rows
      ' are free (< 5), so a second page is added for the footer and recap.
      iNbPages = _Factures.Count \ _MaxLigneParPage + 1

      'Si le nombre d'emplacements libres est < à 5 on ajoute une page 
      '(pour le pied de page et pour le bilan)
      If ((_MaxLigneParPage - iNbOrphelin) < 5) Then iNbPages += 1

      ' The returned count is what OnDocumentPrintPage later compares against through TotalPages
      ' to decide where the recap goes.
      Return iNbPages
    End Function

#End Region

#Region "PrintPage"

    ''' <summary>
    ''' Required overrides with no work to do for this report.
    ''' </summary>
    Protected Overrides Sub OnDocumentBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
      'Pas de traitement ici
    End Sub

    Protected Overrides Sub OnDocumentQueryPageSettings(ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
      'Pas de traitement ici
    End Sub

    'Impression du contenu de la page
    Protected Overrides Sub OnDocumentPrintPage(ByVal e As GallaTor.Objets.Editions.EtatPrintPageEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")

      ' Number of invoices already printed on previous pages; on page 2 this is 24, so the first
      ' row shows item 24 (zero-based).
      Dim iNonPrint As Integer = (Me.CurrentPageNumber - 1) * _MaxLigneParPage
      ' Top Y of the last row drawn; stays 0 on a page with no rows, which puts the recap at 54,
      ' just below the title band.
      Dim s As Single = 0
      ' One-based row counter within the page; row n sits at 50 + n * 27, so row 1 starts at 77,
      ' right under the header band.
      Dim headerLine As Integer = 1

      ' The organism name and contribution label are repeated at the top of every page, in the
      ' same band, one at top-left and one centred.
      Using fntTitre As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Point)
        Using fntTitre2 As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Underline Or FontStyle.Italic, GraphicsUnit.Point)
          'Titres
          Me.DrawString(_TypCot.Organisme.LibelleLong, fntTitre, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, _HEntetePage), TxtAlignTopLeft)
          Me.DrawString(_TypCot.Libelle, fntTitre2, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, _HEntetePage), TxtAlignMiddleCenter)
        End Using
      End Using

      ' The header row and invoice rows are drawn only if at least one invoice remains for this
      ' page; an extra page added for the recap gets only titles, footer and recap.
      If _Factures.Count >= iNonPrint + headerLine Then
        Using fntEntete As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
          Using fntCorps As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)

            Me.FillRectangle(Brushes.LightGray, New RectangleF(0, _HEntetePage, e.MarginBounds.Width, _HLigne))
            Me.DrawLine(Pens.Black, 0, _HEntetePage, e.MarginBounds.Width, _HEntetePage)
            Me.DrawLine(Pens.Black, 0, 77, e.MarginBounds.Width, 77)

            Me.DrawLine(Pens.Black, 0, _HEntetePage, 0, 77)
            ' Column separators at X 50, 130, 319, 518, 568, 757, 817, 937 and 1037; each matches
            ' the left edge and width of a header text rectangle (for example 130 = 50 + 80), and
            ' the row loop repeats the same positions.
            Me.DrawLine(Pens.Black, _HEntetePage, _HEntetePage, _HEntetePage, 77)
            Me.DrawLine(Pens.Black, 130, _HEntetePage, 130, 77)
            Me.DrawLine(Pens.Black, 319, _HEntetePage, 319, 77)
            Me.DrawLine(Pens.Black, 518, _HEntetePage, 518, 77)        ' Code postal
            Me.DrawLine(Pens.Black, 568, _HEntetePage, 568, 77)
            Me.DrawLine(Pens.Black, 757, _HEntetePage, 757, 77)        ' Total TTC
            Me.DrawLine(Pens.Black, 817, _HEntetePage, 817, 77)
            Me.DrawLine(Pens.Black, 937, _HEntetePage, 937, 77)
            Me.DrawLine(Pens.Black, 1037, _HEntetePage, 1037, 77)       ' n° Titre
            Me.DrawLine(Pens.Black, e.MarginBounds.Width, _HEntetePage, e.MarginBounds.Width, 77)

            Me.DrawString("N° Ordre", fntEntete, Brushes.Black, New RectangleF(0, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("N° Cheptel", fntEntete, Brushes.Black, New RectangleF(_HEntetePage, _HEntetePage, 80, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("Nom", fntEntete, Brushes.Black, New RectangleF(130, _HEntetePage, 189, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("Adresse", fntEntete, Brushes.Black, New RectangleF(319, _HEntetePage, 199, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("Code Postal", fntEntete, Brushes.Black, New RectangleF(518, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("Commune", fntEntete, Brushes.Black, New RectangleF(568, _HEntetePage, 189, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("Total TTC", fntEntete, Brushes.Black, New RectangleF(757, _HEntetePage, 60, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("Statut", fntEntete, Brushes.Black, New RectangleF(817, _HEntetePage, 120, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("Paye par", fntEntete, Brushes.Black, New RectangleF(937, _HEntetePage, 100, _HLigne), TxtAlignMiddleCenter)
            Me.DrawString("N° Titre", fntEntete, Brushes.Black, New RectangleF(1037, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)

            Dim modePaiementLibelle As String = String.Empty
            ' Stops at 24 rows or when the collection runs out, whichever comes first.
            While ((headerLine <= _MaxLigneParPage) And (_Factures.Count >= iNonPrint + headerLine))

              ' Zero-based index: page 1, row 1 gives 0 + 1 - 1 = 0.
              Dim oCot As Objets.Facture = _Factures.Item(iNonPrint + headerLine - 1)
              modePaiementLibelle = oCot.LibelleModePaiement

              s = _HEntetePage + headerLine * _HLigne
              Me.DrawLine(Pens.Black, 0, s, 0, s + _HLigne)
              Me.DrawLine(Pens.Black, _HEntetePage, s, _HEntetePage, s + _HLigne)
              Me.DrawLine(Pens.Black, 130, s, 130, s + _HLigne)
              Me.DrawLine(Pens.Black, 319, s, 319, s + _HLigne)
              Me.DrawLine(Pens.Black, 518, s, 518, s + _HLigne)       ' Code postal
              Me.DrawLine(Pens.Black, 568, s, 568, s + _HLigne)
              Me.DrawLine(Pens.Black, 757, s, 757, s + _HLigne)       ' Total TTC
              Me.DrawLine(Pens.Black, 817, s, 817, s + _HLigne)
              Me.DrawLine(Pens.Black, 937, s, 937, s + _HLigne)
              Me.DrawLine(Pens.Black, 1037, s, 1037, s + _HLigne)       ' n° Titre
              Me.DrawLine(Pens.Black, e.MarginBounds.Width, s, e.MarginBounds.Width, s + _HLigne)
              ' Each row draws its own bottom border, closing the grid under the last row.
              Me.DrawLine(Pens.Black, 0, s + _HLigne, e.MarginBounds.Width, s + _HLigne)

              ' Text rectangles start 1 unit below the row top and are 26 high, so text stays
              ' inside the 27-unit row borders.
              Me.DrawString(oCot.NumeroOrdre.ToNumberFixedString(4), fntEntete, Brushes.Black, New RectangleF(0, s + 1, _HEntetePage, 26), TxtAlignMiddleCenter)
              Me.DrawString(oCot.Tiers.FormattedNumeroTiers, fntCorps, Brushes.Black, New RectangleF(_HEntetePage, s + 1, 80, 26), TxtAlignMiddleCenter)
              Me.DrawString(oCot.Destinataire1.Trim, fntCorps, Brushes.Black, New RectangleF(130, s + 1, 189, 26), TxtAlignMiddleCenter)
              Me.DrawString(oCot.AdresseSeuleFormatted, fntCorps, Brushes.Black, New RectangleF(319, s + 1, 199, 26), TxtAlignMiddleCenter)
              Me.DrawString(oCot.CodePostal, fntCorps, Brushes.Black, New RectangleF(518, s + 1, _HEntetePage, 26), TxtAlignMiddleCenter)
              Me.DrawString(oCot.Commune, fntCorps, Brushes.Black, New RectangleF(568, s + 1, 189, 26), TxtAlignMiddleCenter)
              Me.DrawString(oCot.Net.Ttc.ToCurrencyString(2), fntCorps, Brushes.Black, New RectangleF(757, s + 1, 60, 26), TxtAlignMiddleRight)
              Me.DrawString(oCot.LibelleStatutCourt, fntEntete, Brushes.Black, New RectangleF(817, s + 1, 120, 26), TxtAlignMiddleCenter)
              Me.DrawString(modePaiementLibelle, fntCorps, Brushes.Black, New RectangleF(937, s + 1, 100, 26), TxtAlignMiddleCenter)
              ' The title number is printed only when the invoice has a title date; an unset date
              ' leaves the cell empty.
              If oCot.DateTitre <> Date.MinValue Then Me.DrawString(oCot.NumeroTitre.ToNumberFixedString(7), fntCorps, Brushes.Black, New RectangleF(1037, s + 1, _HEntetePage, 26), TxtAlignMiddleCenter)

              headerLine += 1
            End While
          End Using
        End Using
      End If

      ' The base class footer is printed on every page, including the recap page.
      Me.PrintBasDePage(e)

      ' After the loop headerLine is one past the last row printed. With 30 invoices, page 1 ends
      ' at headerLine 25 and 30 > 0 + 25 asks for another page; page 2 ends at 7, 30 > 24 + 7 is
      ' false and, being page 2 of 2, gets the recap.
      If _Factures.Count > iNonPrint + headerLine Then
        e.HasMorePages = True
      Else
        ' When all invoices are printed but pages remain (the extra page added by
        ' InternalCalculNombrePages), printing continues so the recap lands on the last page.
        If Me.CurrentPageNumber = Me.TotalPages Then
          ' With 6 rows on the last page, s = 50 + 6 * 27 = 212, the row ends at 239 and the recap
          ' starts at 266, leaving one blank row.
          Me.PrintRecap(e, s + 54.0F)
        Else
          e.HasMorePages = True
        End If
      End If
    End Sub

    ''' <summary>
    ''' Draws a small grid anchored to the right margin: a "TOTAL" heading over "Nb Cot." and
    ''' "Somme" columns, then Payé, Impayé and Total lines at yPos + 27, + 54 and + 81, ending at
    ''' yPos + 108.
    ''' </summary>
    Private Sub PrintRecap(ByRef e As GallaTor.Objets.Editions.EtatPrintPageEventArgs, ByVal yPos As Single)
      Using fntEntete As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
        Using fntCorps As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)

          'Récap
          Me.FillRectangle(Brushes.LightGray, New RectangleF(e.MarginBounds.Width - 140, yPos, 140, _HLigne))
          Me.FillRectangle(Brushes.LightGray, New RectangleF(e.MarginBounds.Width - 240, yPos + _HLigne, 100, 81))
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos, e.MarginBounds.Width, yPos)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos + 13.5F, e.MarginBounds.Width, yPos + 13.5F)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + _HLigne, e.MarginBounds.Width, yPos + _HLigne)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + 54, e.MarginBounds.Width, yPos + 54)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + 81, e.MarginBounds.Width, yPos + 81)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + 108, e.MarginBounds.Width, yPos + 108)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + _HLigne, e.MarginBounds.Width - 240, yPos + 108)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos, e.MarginBounds.Width - 140, yPos + 108)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width - 80, yPos + 13.5F, e.MarginBounds.Width - 80, yPos + 108)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width, yPos, e.MarginBounds.Width, yPos + 108)

          Me.DrawString("TOTAL", fntEntete, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos, 140, 13.5F), TxtAlignMiddleCenter)
          Me.DrawString("Payé", fntEntete, Brushes.Black, New RectangleF(e.MarginBounds.Width - 240, yPos + _HLigne, 100, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("Impayé", fntEntete, Brushes.Black, New RectangleF(e.MarginBounds.Width - 240, yPos + 54, 100, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("Total", fntEntete, Brushes.Black, New RectangleF(e.MarginBounds.Width - 240, yPos + 81, 100, _HLigne), TxtAlignMiddleCenter)

          Me.DrawString("Nb Cot.", fntEntete, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + 13.5F, 60, 13.5F), TxtAlignMiddleCenter)
          Me.DrawString(_Bilan.NombreFacturePaye.ToNumberString, fntCorps, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + _HLigne, 60, _HLigne), TxtAlignMiddleCenter)
          ' The Impayé line adds invoices still waiting to the unpaid ones, both for the count
          ' here and for the sum below.
          Me.DrawString((_Bilan.NombreFactureImpaye + _Bilan.NombreFactureAttente).ToNumberString, fntCorps, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + 54, 60, _HLigne), TxtAlignMiddleCenter)
          ' The Total line shows the summary's own totals as given, not a sum computed from the
          ' two lines above.
          Me.DrawString(_Bilan.NombreFactureTotal.ToNumberString, fntEntete, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + 81, 60, _HLigne), TxtAlignMiddleCenter)

          Me.DrawString("Somme", fntEntete, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + 13.5F, 80, 13.5F), TxtAlignMiddleCenter)
          Me.DrawString(_Bilan.SommePaye.ToCurrencyString(2), fntCorps, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + _HLigne, 80, _HLigne), TxtAlignMiddleRight)
          Me.DrawString((_Bilan.SommeImpaye + _Bilan.SommeAttente).ToCurrencyString(2), fntCorps, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + 54, 80, _HLigne), TxtAlignMiddleRight)
          Me.DrawString(_Bilan.SommeTotal.ToCurrencyString(2), fntEntete, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + 81, 80, _HLigne), TxtAlignMiddleRight)
        End Using
      End Using
    End Sub

    Protected Overrides Sub OnDocumentEndPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
      'Pas de traitement ici
    End Sub

#End Region

  End Class

End Namespace
