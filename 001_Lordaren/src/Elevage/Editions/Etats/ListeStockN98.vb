' Prints a verification sheet of a herd's available N98 tags: two tables of 28 rows per page, with
' blank cells to mark a tag as destroyed, lost or missing a birth declaration. CheckDataIsValid
' rebuilds _ListeBoucles from the herd's stock, sorted by allocation date and then by animal. Both
' the page count and every page read that list, so CheckDataIsValid must run first. Each page
' draws the header block, then the tag tables, then the return instruction. _NbTraite, reset at
' document start, is the cursor the tables advance, so the next page resumes at the next tag.
Imports GallaTor.Objets.Editions
Imports System.Drawing.Printing
Imports System.Drawing
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Extensions

Namespace Elevage.Editions.Etats
    Public NotInheritable Class ListeStockN98
        Inherits BaseEtat

#Region "Propriétés"
        Private _Cheptel As Objets.Belterex.Cheptel
        ''' <summary>
        ''' The setter is Friend so that an instance created with the parameterless Friend
        ''' constructor can receive its herd afterwards.
        ''' </summary>
        Public Property Cheptel() As Objets.Belterex.Cheptel
            Get
                Return _Cheptel
            End Get
            Friend Set(value As Objets.Belterex.Cheptel)
                _Cheptel = value
            End Set
        End Property
#End Region

#Region "Variables internes"
        Const _HEntetePage As Single = 50
        Const _HTableauInfo As Single = 120
        Const _HInfoBouc2ans As Single = 30
        Const _HLigne As Single = 27
        ''' <summary>
        ''' This list is filled only in CheckDataIsValid. It stays Nothing until that runs.
        ''' </summary>
        Private _ListeBoucles As BoucleNaissBovinCollection
        Private _NbTraite As Integer

        Const _IMaxLigneParPage As Integer = 28
        Const _IMaxColonneParPage As Integer = 2

#End Region

#Region "Constructeurs"
        ''' <summary>
        ''' This constructor gives no printer and no herd, so Cheptel must be set before
        ''' CheckDataIsValid is called.
        ''' </summary>
        Friend Sub New()
            MyBase.New("Stock de boucles N98 disponibles", False, _HEntetePage, New Margins(40, 40, 40, 40), "", 1)
        End Sub
        Public Sub New(ByVal chept As Objets.Belterex.Cheptel, ByVal imprimante As String)
            MyBase.New("Stock de boucles N98 disponibles", False, _HEntetePage, New Margins(40, 40, 40, 40), imprimante, 1)

            _Cheptel = chept
        End Sub
#End Region


#Region "Propriétés partagées"
        ''' <summary>
        ''' This exposes the 27 row height that PrintBoucles uses for the header band and every
        ''' table row.
        ''' </summary>
        Public Shared ReadOnly Property HLigne1() As Single
            Get
                Return _HLigne
            End Get
        End Property
#End Region

#Region "Méthodes protegées"
        Protected Overrides Function CheckDataIsValid() As Boolean
            ' A missing herd, a missing stock or an empty stock prompts the user and cancels. This
            ' is why PrintEntete and PrintBasPage can read _Cheptel without checks.
            If _Cheptel Is Nothing OrElse _Cheptel.StockN98Disponible Is Nothing OrElse _Cheptel.StockN98Disponible.Count = 0 Then
                PromptInfoNoElement()
                Return False
            End If

            'RAZ de la liste avant toute chose (on reprend entièrement le stock)
            _ListeBoucles = BoucleNaissBovinCollection.NewInstance(From bouc In _Cheptel.StockN98Disponible Order By bouc.DateAttribution, bouc.Bovin)

            Return True
        End Function
        Protected Overrides Function InternalCalculNombrePages(ByVal e As EtatPrintPageEventArgs) As Integer
            ' 56 tags fit on a page. Example: 120 tags give (120 + 55) \ 56 = 3 pages.
            Return (_ListeBoucles.Count + _IMaxLigneParPage * _IMaxColonneParPage - 1) \ (_IMaxLigneParPage * _IMaxColonneParPage * 1)
        End Function

        Protected Overrides Sub OnDocumentBeginPrint(ByVal e As PrintEventArgs)
            'RAZ 
            _NbTraite = 0
        End Sub
        Protected Overrides Sub OnDocumentQueryPageSettings(ByVal e As QueryPageSettingsEventArgs)
            'Rien
        End Sub
        Protected Overrides Sub OnDocumentPrintPage(ByVal e As EtatPrintPageEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The order matters only for PrintBoucles, which advances _NbTraite. The header and
            ' footer read the list count, not the cursor.
            PrintEntete(e)
            PrintBoucles()
            PrintBasPage(e)

            ' Requests another page only while tags remain after this page's 56 rows.
            If _ListeBoucles.Count > _NbTraite Then e.HasMorePages = True
        End Sub
        Protected Overrides Sub OnDocumentEndPrint(ByVal e As PrintEventArgs)
            'Rien
        End Sub
#End Region


#Region "Méthodes privées"
        Private Sub PrintEntete(ByVal e As EtatPrintPageEventArgs)
            Using fRegular As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point), fBold As New Font("Arial", 10, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Point)
                Using fTitre As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline, GraphicsUnit.Point)
                    DrawString("STOCK DE BOUCLES DISPONIBLES - Vérification", fTitre, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, _HEntetePage), TxtAlignTopCenter)

                    ' The info box is split at mid-width: labels and values go on the left, the
                    ' herd address on the right.
                    Dim xmid As Single = e.MarginBounds.Width / 2

                    'Tableau
                    DrawCurvedRectangle(Pens.Black, New RectangleF(0, _HEntetePage, e.MarginBounds.Width, _HTableauInfo), 20)
                    ' The literal 120 matches _HTableauInfo, so changing the box height means
                    ' changing both.
                    DrawLine(Pens.Black, xmid, _HEntetePage, xmid, _HEntetePage + 120)

                    'Infos
                    Dim y As Single = _HEntetePage + 10
                    ' Each label is measured so its value starts just after it. The label sits at
                    ' x 10 and the value at width + 15, leaving a 5-unit gap.
                    Dim s As SizeF = MeasureString("Cheptel :", fBold)
                    DrawString("Cheptel :", fBold, Brushes.Black, New RectangleF(10, y, xmid, 20), TxtAlignMiddleLeft)
                    DrawString(_Cheptel.FormattedNumeroTiers, fRegular, Brushes.Black, New RectangleF(s.Width + 15, y, xmid - s.Width - 15, 20), TxtAlignMiddleLeft)
                    y += 20
                    s = MeasureString("Boucles disponibles :", fBold)
                    DrawString("Boucles disponibles :", fBold, Brushes.Black, New RectangleF(10, y, xmid, 20), TxtAlignMiddleLeft)
                    DrawString(_ListeBoucles.Count.ToNumberInvariantString(), fRegular, Brushes.Black, New RectangleF(s.Width + 15, y, xmid - s.Width - 15, 20), TxtAlignMiddleLeft)
                    y += 20
                    s = MeasureString("Dont boucles livrées depuis plus de 2 ans :", fBold)
                    DrawString("Dont boucles livrées depuis plus de 2 ans :", fBold, Brushes.Black, New RectangleF(10, y, xmid, 20), TxtAlignMiddleLeft)
                    DrawString(_ListeBoucles.NombreBouclesPlus2Ans.ToNumberInvariantString(), fRegular, Brushes.Black, New RectangleF(s.Width + 15, y, xmid - s.Width - 15, 20), TxtAlignMiddleLeft)
                    y += 20
                    s = MeasureString("Date d’extraction :", fBold)
                    DrawString("Date d’extraction :", fBold, Brushes.Black, New RectangleF(10, y, xmid, 20), TxtAlignMiddleLeft)
                    ' The extraction date is the shared BoucleBovin.DateChargementFichier, so it
                    ' is the same for every herd.
                    DrawString(BoucleBovin.DateChargementFichier.ToShortDateString(), fRegular, Brushes.Black, New RectangleF(s.Width + 15, y, xmid - s.Width - 15, 20), TxtAlignMiddleLeft)
                    y += 20
                    DrawString("Page {0} sur {1}".ToFormatInvariant(CurrentPageNumber, TotalPages), fRegular, Brushes.Black, New RectangleF(10, y, xmid, 20), TxtAlignMiddleLeft)

                    'Adresse
                    DrawString(_Cheptel.AdresseCompleteFormatted, fRegular, Brushes.Black, New RectangleF(xmid + 10, 60, e.MarginBounds.Width - xmid - 10, 100), TxtAlignMiddleLeft)

                    'Avertissement
                    y = 170
                    If _Cheptel.NombreBovinsPresents > 0 Then
                        s = MeasureString("Attention :", fBold)
                        DrawString("Attention :", fBold, Brushes.Black, New RectangleF(0, y, e.MarginBounds.Width, _HInfoBouc2ans), TxtAlignMiddleLeft)
                        DrawString("Les boucles livrées depuis plus de 2 ans sont à utiliser en priorité.", fRegular, Brushes.Black, New RectangleF(s.Width + 5, y, e.MarginBounds.Width - s.Width - 5, _HInfoBouc2ans), TxtAlignMiddleLeft)
                    End If
                End Using
            End Using
        End Sub
        Private Sub PrintBasPage(ByVal e As EtatPrintPageEventArgs)
            ' The return instruction fills the footer band at the bottom of the margin area.
            Dim yBas As Single = e.MarginBounds.Height - HauteurPiedPage
            Using f As New Font("Arial", 18, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline, GraphicsUnit.Point)
                ' Herds whose number maps to department 68 get a different return address text.
                ' Every other department gets the generic one.
                If _Cheptel.NumeroCheptel.ToDepartement = GallaTor.Objets.References.Departement.Departement68 Then
                    DrawString("DOCUMENT A RETOURNER AU G.D.S 68" & Environment.NewLine _
                               & "SI UNE DES CASES EST COCHEE", _
                               f, Brushes.Black, New RectangleF(0, yBas, e.MarginBounds.Width, HauteurPiedPage), TxtAlignMiddleCenter)
                Else
                    DrawString("DOCUMENT A RETOURNER A L'ETABLISSEMENT DE" & Environment.NewLine _
                               & "L'ELEVAGE SI UNE DES CASES EST COCHEE", _
                               f, Brushes.Black, New RectangleF(0, yBas, e.MarginBounds.Width, HauteurPiedPage), TxtAlignMiddleCenter)
                End If
            End Using
        End Sub
        ''' <summary>
        ''' Draws two identical tables side by side, each consuming up to 28 tags from the cursor.
        ''' The same grid is drawn even when tags run out.
        ''' </summary>
        Private Sub PrintBoucles()
            Dim y As Single, xNonTraite As Single, yNonTraite As Single

            Using fNum As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point), fObs As New Font("Arial", 8, FontStyle.Italic, GraphicsUnit.Point), fHeader As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
                For icol As Integer = 0 To 1
                    ' Despite its name, y is the horizontal offset: 0 for the left table and 390
                    ' for the right. Each table is 360 wide, leaving a 30-unit gap.
                    y = 390 * icol
                    'Titres des colonnes
                    FillRectangle(Brushes.LightSlateGray, New RectangleF(y, 210, 360, HLigne1))
                    DrawLine(Pens.Black, y, 210, y + 360, 210)
                    DrawString("Boucle", fHeader, Brushes.Black, New RectangleF(y + 0, 210, 100, HLigne1), TxtAlignMiddleCenter)
                    DrawString("Date de livraison", fHeader, Brushes.Black, New RectangleF(y + 100, 210, 100, HLigne1), TxtAlignMiddleCenter)
                    ' Column bounds are 0–100 for the tag, 100–200 for the date, 200–250 and
                    ' 250–300 for Détruite and Perdue (width 50 from _HEntetePage), and 300–360
                    ' for the missed declaration.
                    DrawString("Détruite", fHeader, Brushes.Black, New RectangleF(y + 200, 210, _HEntetePage, HLigne1), TxtAlignMiddleCenter)
                    DrawString("Perdue", fHeader, Brushes.Black, New RectangleF(y + 250, 210, _HEntetePage, HLigne1), TxtAlignMiddleCenter)
                    DrawString("Oubli decl. nais.", fHeader, Brushes.Black, New RectangleF(y + 300, 210, 60, HLigne1), TxtAlignMiddleCenter)
                    ' All 28 rows are always ruled, so a last page with few tags still shows a
                    ' full blank grid.
                    For ili As Integer = 0 To 27
                        ' yNonTraite is the row's top: 210 + 27 + 27 × ili. That gives 237 for the
                        ' first row and 966 for the last.
                        yNonTraite = 210 + HLigne1 + ili * HLigne1
                        'Lignes horizontales
                        DrawLine(Pens.Black, y, yNonTraite, y + 360, yNonTraite)

                        'Valeurs
                        If _NbTraite <= _ListeBoucles.Count - 1 Then
                            With _ListeBoucles(_NbTraite)
                                'On affiche le n° de boucle si besoin
                                DrawString(.Bovin.ToString, fNum, Brushes.Black, New RectangleF(y + 0, yNonTraite, 100, HLigne1), TxtAlignMiddleCenter)
                                'On affiche la date d'attribution si besoin
                                If .DateAttribution < #4/1/2003# Then
                                    DrawString("Avant avril 2003", fNum, Brushes.Black, New RectangleF(y + 100, yNonTraite, 100, HLigne1), TxtAlignMiddleCenter)
                                Else
                                    DrawString(.DateAttribution.ToShortDateString, fNum, Brushes.Black, New RectangleF(y + 100, yNonTraite, 100, HLigne1), TxtAlignMiddleCenter)
                                End If
                                _NbTraite += 1
                            End With
                        End If
                    Next

                    'Dernière ligne
                    DrawLine(Pens.Black, y + 0, yNonTraite + HLigne1, y + 360, yNonTraite + HLigne1)

                    'Lignes verticales
                    DrawLine(Pens.Black, y + 0, 210, y + 0, yNonTraite + HLigne1)
                    DrawLine(Pens.Black, y + 100, 210, y + 100, yNonTraite + HLigne1)
                    DrawLine(Pens.Black, y + 200, 210, y + 200, yNonTraite + HLigne1)
                    DrawLine(Pens.Black, y + 250, 210, y + 250, yNonTraite + HLigne1)
                    DrawLine(Pens.Black, y + 300, 210, y + 300, yNonTraite + HLigne1)
                    DrawLine(Pens.Black, y + 360, 210, y + 360, yNonTraite + HLigne1)
                Next

                'Cadre doc à retourner
                xNonTraite = 330
                DrawLine(Pens.Black, xNonTraite, yNonTraite + HLigne1 + 3, xNonTraite, yNonTraite + HLigne1 + 13)
                DrawLine(Pens.Black, xNonTraite + 360 + _HInfoBouc2ans, yNonTraite + HLigne1 + 3, xNonTraite + 360 + _HInfoBouc2ans, yNonTraite + HLigne1 + 13)
                ' The note is centered over the 390-wide bracket. Example: a text width of 300
                ' gives a box x of 330 + 45 - 5 = 370 and a width of 310.
                Dim s As SizeF = MeasureString("Joindre un document de notification si cette case est cochée", fObs)
                Dim rectCache As New RectangleF(xNonTraite + (390 - s.Width) / 2 - 5, yNonTraite + HLigne1 + 3, s.Width + 10, HLigne1)
                DrawLine(Pens.Black, xNonTraite, yNonTraite + HLigne1 + 13, xNonTraite + 360 + _HInfoBouc2ans, yNonTraite + HLigne1 + 13)
                ' The white fill masks the bracket's horizontal line behind the note, so the text
                ' appears set into the line.
                FillRectangle(Brushes.White, rectCache)
                DrawString("Joindre un document de notification si cette case est cochée", fObs, Brushes.Black, rectCache, TxtAlignMiddleCenter)
            End Using
        End Sub
#End Region

    End Class
End Namespace
