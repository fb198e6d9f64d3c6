' Prints a paged table of the orders in a lot, with a title band, a gray column-header row, up to
' 24 order rows per page, a footer, and a total box on the last page. Validation first builds a
' sorted copy of the lot's orders. The page count is computed up front, and each page takes its
' slice of that copy from the current page number. The TTC total is reset when the document starts
' and grows row by row as pages print, so the recap holds the full sum only when every page has
' printed in order.
Imports System.Drawing
Imports System.Drawing.Printing
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions

Namespace Editions.Etats

  Public NotInheritable Class ListeLotCommandes
    Inherits BaseEtat

    Private ReadOnly _Lot As Objets.LotCde
    ''' <summary>
    ''' Sorted copy of the lot's orders, filled by CheckDataIsValid; every page reads its rows from
    ''' here.
    ''' </summary>
    Private _Commandes As Objets.CommandeCollection
    ''' <summary>
    ''' Running sum of the rounded TTC amounts of the rows printed so far, shown in the recap.
    ''' </summary>
    Private _TotalTTC As Decimal
    Private ReadOnly _TriListe As TriListe

    Private Const _MaxLigneParPage As Integer = 24
    ''' <summary>
    ''' Height of the title band, and so the y of the column-header row; also reused as the 50-unit
    ''' width of the postal code and booklet columns.
    ''' </summary>
    Private Const _HEntetePage As Single = 50
    ''' <summary>
    ''' Height of one row; the header row spans y 50 to 77, which is why 77 appears literally below.
    ''' </summary>
    Private Const _HLigne As Single = 27

    Public Sub New(lot As Objets.LotCde, imprimante As String, nbCopies As Integer, tri As TriListe)
      MyBase.New("Liste - Lot de commandes", True, 20, New Margins(40, 40, 40, 40), imprimante, nbCopies)
      _Lot = lot
      _TriListe = tri
    End Sub

    ''' <summary>
    ''' Fails with a prompt when there is no lot or it has no orders. For a sort value other than
    ''' the two tested, the copy stays empty and no rows are printed.
    ''' </summary>
    Protected Overrides Function CheckDataIsValid() As Boolean
      If _Lot Is Nothing OrElse _Lot.Commandes.Count = 0 Then Me.PromptInfoNoElement() : Return False

      _Commandes = Objets.CommandeCollection.NewInstance
      If _TriListe = TriListe.NumTiers Then
        _Commandes.Fill(True, False, From cde As Objets.Commande In _Lot.Commandes Order By cde.NumeroTiers)
      ElseIf _TriListe = TriListe.NumPieceComptable Then
        _Commandes.Fill(True, False, From cde As Objets.Commande In _Lot.Commandes Order By cde.NumeroCommande)
      End If

      Return True
    End Function


    ''' <summary>
    ''' Worked example: 50 orders give 50 Mod 24 = 2 and Truncate(2.08) + 1 = 3 pages. With 23
    ''' orders only 1 row is free on the last page (24 - 23 &lt; 3), so 0 + 1 + 1 = 2 pages and the
    ''' recap goes on the second, empty page. 24 orders give 1 + 1 = 2 pages.
    ''' </summary>
    Protected Overrides Function InternalCalculNombrePages(e As EtatPrintPageEventArgs) As Integer
      Dim restePage As Integer = Me._Commandes.Count Mod _MaxLigneParPage
      Dim nbPage As Integer

      nbPage = CInt(Math.Truncate(Me._Commandes.Count / _MaxLigneParPage)) + 1
      If _MaxLigneParPage - restePage < 3 Then nbPage += 1
      Return nbPage
    End Function


    Protected Overrides Sub OnDocumentBeginPrint(e As PrintEventArgs)
      ' Cleared here so that printing the document again does not add onto the previous run's
      ' total.
      _TotalTTC = 0
    End Sub

    Protected Overrides Sub OnDocumentQueryPageSettings(e As QueryPageSettingsEventArgs)
    End Sub

    Protected Overrides Sub OnDocumentPrintPage(e As EtatPrintPageEventArgs)
      If e Is Nothing Then Throw New NullReferenceException("e")

      ' Zero-based index of this page's first order, for example page 3 gives 48; n counts rows on
      ' the page from 1.
      Dim indexDebut As Integer = (Me.CurrentPageNumber - 1) * _MaxLigneParPage
      Dim yPosCell As Single = 0.0!
      Dim n As Integer = 1

      Me.PrinEntete(e, Me._Lot)
      ' Skipped on a page with no rows left, such as the extra recap page. yPosCell then stays 0
      ' and the recap is drawn at y 54.
      If _Commandes.Count >= indexDebut + n Then

        Using fontHeader As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point), fontLine As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
          '#### Entête de colonnes #######################################################################
          Me.FillRectangle(Brushes.LightGray, New RectangleF(0, _HEntetePage, e.MarginBounds.Width, _HLigne))
          Me.DrawLine(Pens.Black, 0, _HEntetePage, e.MarginBounds.Width, _HEntetePage)
          Me.DrawLine(Pens.Black, 0, 77, e.MarginBounds.Width, 77)

          Me.DrawLine(Pens.Black, 0, _HEntetePage, 0, 77)
          ' Column borders sit at 0, 85, 214, 294, 484, 679, 729, 899, 979 and 1029. The last
          ' column is 60 wide, ending at 1089, while the outer border follows MarginBounds.Width.
          Me.DrawLine(Pens.Black, 85, _HEntetePage, 85, 77)
          Me.DrawLine(Pens.Black, 214, _HEntetePage, 214, 77)
          Me.DrawLine(Pens.Black, 294, _HEntetePage, 294, 77)
          Me.DrawLine(Pens.Black, 484, _HEntetePage, 484, 77)
          Me.DrawLine(Pens.Black, 679, _HEntetePage, 679, 77)
          Me.DrawLine(Pens.Black, 729, _HEntetePage, 729, 77)
          Me.DrawLine(Pens.Black, 899, _HEntetePage, 899, 77)
          Me.DrawLine(Pens.Black, 979, _HEntetePage, 979, 77)
          Me.DrawLine(Pens.Black, 1029, _HEntetePage, 1029, 77)
          Me.DrawLine(Pens.Black, e.MarginBounds.Width, _HEntetePage, e.MarginBounds.Width, 77)

          Me.DrawString("N° Com.", fontHeader, Brushes.Black, New RectangleF(0, _HEntetePage, 85, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("Type Com.", fontHeader, Brushes.Black, New RectangleF(85, _HEntetePage, 129, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("N° Cheptel", fontHeader, Brushes.Black, New RectangleF(214, _HEntetePage, 80, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("Nom", fontHeader, Brushes.Black, New RectangleF(294, _HEntetePage, 190, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("Adresse", fontHeader, Brushes.Black, New RectangleF(484, _HEntetePage, 195, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("C. Post.", fontHeader, Brushes.Black, New RectangleF(679, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("Ville", fontHeader, Brushes.Black, New RectangleF(729, _HEntetePage, 170, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("Montant", fontHeader, Brushes.Black, New RectangleF(899, _HEntetePage, 80, _HLigne), TxtAlignMiddleCenter)
          Me.DrawString("Nb carnets", fontHeader, Brushes.Black, New RectangleF(979, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)
          ' Before 2020 the last column shows the R97 loop label, otherwise the sheet count; the
          ' row text at 136 uses the same year test.
          Me.DrawString(If(_Lot.Annee < 2020, "Boucles réf. 97", "Nb Feuillets"), fontHeader, Brushes.Black, New RectangleF(1029, _HEntetePage, 60, _HLigne), TxtAlignMiddleCenter)

          '#### Ligne de Cde ##############################################################################
          While n <= _MaxLigneParPage And _Commandes.Count >= indexDebut + n
            Dim cde As Objets.Commande = _Commandes(indexDebut + n - 1)
            ' Each amount is rounded to 2 decimals before being added, so the recap equals the sum
            ' of the displayed amounts.
            _TotalTTC += Decimal.Round(cde.TotalTtc, 2)
            yPosCell = _HEntetePage + (n * _HLigne)

            If cde.CanHaveCarnets = False Then
              ' Grays the booklet cell when the order cannot have booklets. The fill covers the
              ' border already drawn by the previous row, so the top and bottom edges are drawn
              ' again.
              Me.FillRectangle(Brushes.LightGray, New RectangleF(979, yPosCell, _HEntetePage, _HLigne))
              Me.DrawLine(Pens.Black, 979, yPosCell, 1029, yPosCell)
              Me.DrawLine(Pens.Black, 979, yPosCell + _HLigne, 1029, yPosCell + _HLigne)
            End If
            ' The last cell is grayed only when the order can have neither R97 loops nor sheets.
            If cde.CanHaveBouclesR97OC = False And cde.CanHaveFeuillets = False Then
              Me.FillRectangle(Brushes.LightGray, New RectangleF(1029, yPosCell, 60, _HLigne))
              Me.DrawLine(Pens.Black, 1029, yPosCell, 1089, yPosCell)
              Me.DrawLine(Pens.Black, 1029, yPosCell + _HLigne, 1089, yPosCell + _HLigne)
            End If

            Me.DrawLine(Pens.Black, 0, yPosCell, 0, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 85, yPosCell, 85, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 214, yPosCell, 214, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 294, yPosCell, 294, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 484, yPosCell, 484, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 679, yPosCell, 679, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 729, yPosCell, 729, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 899, yPosCell, 899, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 979, yPosCell, 979, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 1029, yPosCell, 1029, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, e.MarginBounds.Width, yPosCell, e.MarginBounds.Width, yPosCell + _HLigne)
            Me.DrawLine(Pens.Black, 0, yPosCell + _HLigne, e.MarginBounds.Width, yPosCell + _HLigne)

            ' Each text box is inset 1 unit from the top and 1 shorter, so it sits inside the cell
            ' borders.
            Me.DrawString(cde.LibelleNumeroCommandeComplet, fontLine, Brushes.Black, New RectangleF(0, yPosCell + 1, 85, _HLigne - 1), TxtAlignMiddleCenter)
            Me.DrawString(cde.LibelleTypePrestation, fontLine, Brushes.Black, New RectangleF(85, yPosCell + 1, 129, _HLigne - 1), TxtAlignMiddleCenter)
            Me.DrawString(cde.Tiers.FormattedNumeroTiers, fontHeader, Brushes.Black, New RectangleF(214, yPosCell + 1, 80, _HLigne - 1), TxtAlignMiddleCenter)
            Me.DrawString(cde.Facture.Destinataire1, fontLine, Brushes.Black, New RectangleF(294, yPosCell + 1, 190, _HLigne - 1), TxtAlignMiddleCenter)
            ' The address starts 3 units right of its border because it is left-aligned; the
            ' amount box at 134 is 3 units narrower for the same reason on its right side.
            Me.DrawString(cde.Facture.AdresseSeuleFormatted, fontLine, Brushes.Black, New RectangleF(487, yPosCell + 1, 195, _HLigne - 1), TxtAlignMiddleLeft)
            Me.DrawString(cde.Facture.CodePostal, fontLine, Brushes.Black, New RectangleF(679, yPosCell + 1, _HEntetePage, _HLigne - 1), TxtAlignMiddleCenter)
            Me.DrawString(cde.Facture.Commune, fontLine, Brushes.Black, New RectangleF(729, yPosCell + 1, 170, _HLigne - 1), TxtAlignMiddleCenter)
            Me.DrawString(cde.TotalTtc.ToCurrencyString(2), fontHeader, Brushes.Black, New RectangleF(899, yPosCell + 1, 77, _HLigne - 1), TxtAlignMiddleRight)
            Me.DrawString(cde.LibelleNombreCarnets, fontLine, Brushes.Black, New RectangleF(982, yPosCell + 1, _HEntetePage, _HLigne - 1), TxtAlignMiddleCenter)
            If _Lot.Annee < 2020 Then
              Me.DrawString(cde.LibelleAvecBouclesR97OC, fontLine, Brushes.Black, New RectangleF(1032, yPosCell + 1, 60, _HLigne - 1), TxtAlignMiddleCenter)
            Else
              Me.DrawString(cde.LibelleNombreFeuillets, fontLine, Brushes.Black, New RectangleF(1032, yPosCell + 1, 60, _HLigne - 1), TxtAlignMiddleCenter)
            End If

            n += 1
          End While

        End Using
      End If

      Me.PrintBasDePage(e)

      ' After the loop n is one past the last row drawn. With 25 orders on page 1, 25 > 0 + 25 is
      ' false, so the page-count test decides: page 1 is not page 2 of 2, and printing goes on.
      If _Commandes.Count > indexDebut + n Then
        e.HasMorePages = True
      Else
        If Me.CurrentPageNumber = TotalPages Then
          ' The recap box starts 54 units, two row heights, below the top of the last row drawn.
          Me.PrintRecap(e, yPosCell + 54.0!)
        Else
          e.HasMorePages = True
        End If
      End If
    End Sub

    Protected Overrides Sub OnDocumentEndPrint(e As PrintEventArgs)
    End Sub


    ''' <summary>
    ''' Draws four texts in the same 0 to 50 band with different alignments: the title top-center,
    ''' the category top-left, the creation date top-right, and the external reference bottom-left
    ''' within a 47-high box.
    ''' </summary>
    Private Sub PrinEntete(ByRef e As EtatPrintPageEventArgs, lot As Objets.LotCde)
      Dim w As Single = e.MarginBounds.Width

      Using fontTitre As New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.Point), fontSousTitre As New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point), fontSousSousTitre As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
        ' An id of -1 gets the current-orders title and no creation date; any other id shows the
        ' lot number and date.
        If lot.IdLotCommande = -1 Then
          Me.DrawString("Commandes en cours - Campagne {0}".ToFormatInvariant(lot.Annee.Notation4Chiffres), fontTitre, Brushes.Black, New RectangleF(0, 0, w, _HEntetePage), TxtAlignTopCenter)
        Else
          Me.DrawString("Lot de commandes n° {0} - Campagne {1}".ToFormatInvariant(lot.LibelleNumeroLot, lot.Annee.Notation4Chiffres), fontTitre, Brushes.Black, New RectangleF(0, 0, w, _HEntetePage), TxtAlignTopCenter)
        End If

        If String.IsNullOrEmpty(lot.ReferenceExterne) = False Then
          Me.DrawString("({0})".ToFormatInvariant(lot.ReferenceExterne), fontSousTitre, Brushes.Black, New RectangleF(0, 0, w, 47), TxtAlignBottomLeft)
        End If
        Me.DrawString(lot.CategorieLot.LibelleCategorie, fontSousSousTitre, Brushes.Black, New RectangleF(0, 0, w, _HEntetePage), TxtAlignTopLeft)

        If lot.IdLotCommande <> -1 Then
          Me.DrawString("Constitué le {0}".ToFormatInvariant(lot.DateCreation.ToShortDateString), fontSousSousTitre, Brushes.Black, New RectangleF(0, 0, w, _HEntetePage), TxtAlignTopRight)
        End If
      End Using

    End Sub

    ''' <summary>
    ''' Draws a 140-wide, 54-high box against the right margin. The gray top 27 units hold the title
    ''' row (0 to 13.5) and the label row (13.5 to 27), and the values fill 27 to 54. A split at
    ''' width minus 80 gives 60 units to the count and 80 to the sum.
    ''' </summary>
    Private Sub PrintRecap(ByRef e As EtatPrintPageEventArgs, yPos As Single)
      Me.FillRectangle(Brushes.LightGray, New RectangleF(e.MarginBounds.Width - 140, yPos, 140, _HLigne))
      Me.DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos, e.MarginBounds.Width, yPos)
      Me.DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos + 13.5!, e.MarginBounds.Width, yPos + 13.5!)
      Me.DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos + _HLigne, e.MarginBounds.Width, yPos + _HLigne)
      Me.DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos + 54.0!, e.MarginBounds.Width, yPos + 54.0!)
      Me.DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos, e.MarginBounds.Width - 140, yPos + 54.0!)
      Me.DrawLine(Pens.Black, e.MarginBounds.Width - 80, yPos + 13.5!, e.MarginBounds.Width - 80, yPos + 54.0!)
      Me.DrawLine(Pens.Black, e.MarginBounds.Width, yPos, e.MarginBounds.Width, yPos + 54.0!)

      Using fontHeader As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point), fontLine As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
        Me.DrawString("TOTAL", fontHeader, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos, 140, 13.5!), TxtAlignMiddleCenter)
        Me.DrawString("Nb Com.", fontHeader, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + 13.5!, 60, 13.5!), TxtAlignMiddleCenter)
        ' The count comes from the lot itself, not from the sorted copy, while the sum is the
        ' total built up across all printed pages.
        Me.DrawString(_Lot.NombreCommandes.ToNumberInvariantString, fontLine, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + _HLigne, 60, _HLigne), TxtAlignMiddleCenter)

        Me.DrawString("Somme", fontHeader, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + 13.5!, 80, 13.5!), TxtAlignMiddleCenter)
        Me.DrawString(_TotalTTC.ToCurrencyString(2), fontLine, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + _HLigne, 80, _HLigne), TxtAlignMiddleRight)
      End Using
    End Sub

  End Class

End Namespace
