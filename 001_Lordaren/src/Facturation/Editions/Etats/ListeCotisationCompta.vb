' Prints a paged list of contribution invoices for one organisation: a heading band on every page,
' a grid of up to 24 invoices per page, and a summary of paid, unpaid and total counts and amounts
' after the last row. The constructor checks that the invoices' account states hold exactly one
' organisation, the one tied to the contribution type, and keeps that state for the summary. The
' base class drives printing. InternalCalculNombrePages sets the page total, and
' OnDocumentPrintPage then runs once per page, using CurrentPageNumber to choose which invoices to
' draw. It sets HasMorePages until it reaches the page equal to TotalPages, where PrintRecap draws
' the summary.
Imports System.Drawing
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets

Namespace Facturation.Editions.Etats
    ''' <summary>
    ''' The grid rows come from the invoice collection in its own order, while the summary figures
    ''' come from the account state, so the summary is not a sum of the printed rows.
    ''' </summary>
    Public Class ListeCotisationCompta
        Inherits BaseEtat

#Region "Declarations des variables"
        ' Gestion de la collection des factures elevage
        Private ReadOnly _Factures As FactureCollection

        ' Attention : en lecture seule
        Private ReadOnly _Etat As EtatCompteEleveur
        ''' <summary>
        ''' Supplies the organisation's long label, the type label for the heading, and the
        ''' organisation code used to pick _Etat.
        ''' </summary>
        Private ReadOnly _TypCot As TypeCotisation

        ' Suivi de version des listes
        Private ReadOnly _OldVersion As VersionListeCompta
        ''' <summary>
        ''' When _OldVersion is Nothing the heading reads as an initial version. Otherwise both
        ''' versions are read, so _NewVersion must then be set.
        ''' </summary>
        Private ReadOnly _NewVersion As VersionListeCompta

        ''' <summary>
        ''' Sets the grid's page capacity and is also used for the page count and for each page's
        ''' first invoice index.
        ''' </summary>
        Private Const _MaxLigneParPage As Integer = 24

        ''' <summary>
        ''' Besides the heading height, this value is the x position 50 of the second column and the
        ''' width of the order, postcode and title columns. Changing it moves those columns as well.
        ''' </summary>
        Private Const _HEntetePage As Single = 50.0F ' Hauteur de l'entête de la page.
        ''' <summary>
        ''' The hard-coded 77 in the header border equals 50 + 27, and the summary's offsets 54, 81
        ''' and 108 are multiples of 27. They do not follow this constant if it changes.
        ''' </summary>
        Private Const _HLigne As Single = 27.0F ' Hauteur d'une ligne.
#End Region

#Region "Constructeur"
        Public Sub New(ByVal typCotis As TypeCotisation, ByVal factures As FactureCollection,
                       ByVal imprimante As String, ByVal oldVersion As VersionListeCompta, ByVal newVersion As VersionListeCompta)
            ' VB requires the base constructor call to come first, so it runs before the argument
            ' checks below can throw.
            MyBase.New("Liste cotisation", True, 20, New Printing.Margins(40, 40, 40, 40), imprimante, 1)
            If typCotis Is Nothing Then Throw New ArgumentNullException(NameOf(typCotis))
            If factures Is Nothing Then Throw New ArgumentNullException(NameOf(factures))

            ' Renseigner les propriétés globales
            _Factures = factures
            _TypCot = typCotis

            ' Vérifier la cohérence : un seul organisme en mode directe
            Dim etatsCompte = factures.EtatCompte
            ' A single entry is required, and its key must be the type's organisation code. Two
            ' organisations, or one other organisation, throws here.
            If etatsCompte.Count <> 1 OrElse Not etatsCompte.ContainsKey(_TypCot.CodeOrganisme) Then
                Throw New InvalidOperationException("Les factures de cette liste sont issues de plusieurs organismes ou l'organisme relatif à ces factures n'est pas présent dans le bilan final, ce qui n'est pas normal.")
            End If

            ' This lookup cannot miss, because the key was checked just above.
            _Etat = etatsCompte(_TypCot.CodeOrganisme)

            ' Suivi des versions
            _OldVersion = oldVersion
            ' The version arguments are stored without any null check.
            _NewVersion = newVersion
        End Sub
#End Region

#Region "Methodes"
        ''' <summary>
        ''' Vérifier que la collection des factures elevage est initialisée et qu'elle contient au moins un élément.
        ''' </summary>
        ''' <returns>Vrai si la collection des factures elevage est initialisées et contient au moins un élément, faux sinon.</returns>
        Protected Overrides Function CheckDataIsValid() As Boolean
            'controle des données
            If _Factures Is Nothing OrElse _Factures.Count = 0 Then
                ' An empty collection shows a message to the user and reports the data as not
                ' printable.
                PromptInfoNoElement()
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Calculer le nombre de pages du document à imprimer.
        ''' </summary>
        ''' <param name="e">Argument de type EtatPrintPageEventArgs.</param>
        ''' <returns>Le nombre de pages du document à imprimer ou une exception s'il est impossible de calculer ce nombre de pages.</returns>
        Protected Overrides Function InternalCalculNombrePages(ByVal e As EtatPrintPageEventArgs) As Integer
            ' Reste is the number of rows on the last, partly filled page. For 22 invoices, Reste
            ' is 22 and Pages starts at 0 + 1 = 1.
            Dim Reste = _Factures.Count Mod _MaxLigneParPage
            'calcul du nombre de pages
            Dim Pages = CInt(Fix(_Factures.Count / _MaxLigneParPage)) + 1
            ' When fewer than 5 free rows remain, one more page is added for the summary. With 22
            ' invoices, 24 − 22 = 2 < 5, so Pages becomes 2. With 19 invoices, 5 rows remain and
            ' one page is kept, and the summary then ends at 725, the same bottom as a full page.
            If _MaxLigneParPage - Reste < 5 Then
                Pages += 1
            End If
            ' This total is what the print routine compares with CurrentPageNumber to decide where
            ' the summary goes.
            Return Pages
        End Function

        ''' <summary>
        ''' Code à exécuter lors du démarrage de l'impression.
        ''' </summary>
        ''' <param name="e">Paramètre de la fonction BeginPrint de la classe PrintDocument.</param>
        Protected Overrides Sub OnDocumentBeginPrint(ByVal e As Printing.PrintEventArgs)
        End Sub

        ''' <summary>
        ''' Traiter un événement de la classe PrintDocument avant l'impression de la page en cours d'un document : il contient les
        ''' informations de mise en page pour la page en cours.
        ''' </summary>
        ''' <param name="e">Paramètre de la fonction QueryPageSettings de la classe PrintDocument.</param>
        Protected Overrides Sub OnDocumentQueryPageSettings(ByVal e As Printing.QueryPageSettingsEventArgs)
        End Sub

        ''' <summary>
        ''' Imprimer une page de document.
        ''' </summary>
        ''' <param name="e">Argument de type EtatPrintPageEventArgs.</param>
        Protected Overrides Sub OnDocumentPrintPage(ByVal e As EtatPrintPageEventArgs)
            ' Checked before any drawing, because every later step reads the margin bounds from e.
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            'initialisation
            Dim IPremiereLigneAtraiter = (CurrentPageNumber - 1) * _MaxLigneParPage
            ' YPos stays 0 when the page draws no rows, as on a page added only for the summary.
            ' The summary then starts at 54.
            Dim YPos As Single = 0.0F
            ' CodeOrdre is the 1-based row within the page. After the loop it is one past the last
            ' row drawn, and the page break test uses that value.
            Dim CodeOrdre = 1

            'PremierePage
            Using TitleFont = New Font("Arial", 10.0F, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Point)
                Using TitleFontTypCot = New Font("Arial", 18.0F, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline, GraphicsUnit.Point)
                    Using TitleFontVersion = New Font("Arial", 12.0F, FontStyle.Bold, GraphicsUnit.Point)
                        Using TitleFontAvenant = New Font("Arial", 10.0F, FontStyle.Italic, GraphicsUnit.Point)
                            ' The heading is drawn on every page. The organisation goes top left
                            ' and the type label is centred in the 50-high band.
                            DrawString(_TypCot.Organisme.LibelleLong, TitleFont, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, _HEntetePage), TxtAlignTopLeft)
                            DrawString(_TypCot.Libelle, TitleFontTypCot, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, _HEntetePage), TxtAlignMiddleCenter)

                            Dim Commentaire1, Commentaire2 As String
                            ' A missing old version means a first edition with no second line.
                            ' Otherwise the new number is printed, followed by the replaced
                            ' version's number, date and time.
                            If _OldVersion Is Nothing Then
                                Commentaire1 = "Version initiale"
                                Commentaire2 = String.Empty
                            Else
                                Commentaire1 = "Version n°" & _NewVersion.NumeroVersion.ToNumberString
                                Commentaire2 = "Annule et remplace la version n°" & _OldVersion.NumeroVersion.ToNumberString & Environment.NewLine &
                                               "du " & _OldVersion.DateEditionVersion.ToShortDateString & " " & _OldVersion.DateEditionVersion.ToLongTimeString
                            End If
                            ' Version lines are right aligned: the number on y 0–15 and the
                            ' replacement note on y 15–50.
                            DrawString(Commentaire1, TitleFontVersion, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, 15), TxtAlignMiddleRight)
                            DrawString(Commentaire2, TitleFontAvenant, Brushes.Black, New RectangleF(0, 15, e.MarginBounds.Width, 35), TxtAlignMiddleRight)
                        End Using
                    End Using
                End Using
            End Using

            'debut de la liste
            If _Factures.Count >= IPremiereLigneAtraiter + CodeOrdre Then
                'entetes
                FillRectangle(Brushes.LightGray, New RectangleF(0, _HEntetePage, e.MarginBounds.Width, _HLigne))

                'bordure entete
                DrawLine(Pens.Black, 0, _HEntetePage, e.MarginBounds.Width, _HEntetePage)                'ligne haut
                ' 77 is the bottom of the header row, that is 50 + 27.
                DrawLine(Pens.Black, 0, 77, e.MarginBounds.Width, 77)                                    'ligne bas
                DrawLine(Pens.Black, 0, _HEntetePage, 0, 77)                                          'Ligne gauche
                ' This column boundary is at x 50 only because it reuses _HEntetePage.
                DrawLine(Pens.Black, _HEntetePage, _HEntetePage, _HEntetePage, 77)                           'Sep 1
                DrawLine(Pens.Black, 130, _HEntetePage, 130, 77)                                          'Sep
                DrawLine(Pens.Black, 319, _HEntetePage, 319, 77)                                          'Sep 3
                DrawLine(Pens.Black, 518, _HEntetePage, 518, 77)                                          'Sep 3
                DrawLine(Pens.Black, 568, _HEntetePage, 568, 77)                                          'Sep 3
                DrawLine(Pens.Black, 757, _HEntetePage, 757, 77)                                          'Sep 3
                DrawLine(Pens.Black, 817, _HEntetePage, 817, 77)                                          'Sep 3
                DrawLine(Pens.Black, 937, _HEntetePage, 937, 77)                                          'Sep 3
                DrawLine(Pens.Black, 1037, _HEntetePage, 1037, 77)                                          'Sep 3
                ' The right border follows the page's margin width, while the inner boundaries are
                ' fixed x positions up to 1037.
                DrawLine(Pens.Black, e.MarginBounds.Width, _HEntetePage, e.MarginBounds.Width, 77)       'ligne droite

                ' The bold font is used for headers, order numbers and status; the regular font
                ' for the other cells.
                Using BoldFont = New Font("Arial", 8.0F, FontStyle.Bold, GraphicsUnit.Point),
                            RegularFont = New Font("Arial", 8.0F, FontStyle.Regular, GraphicsUnit.Point)
                    ' Each header cell's rectangle matches the boundaries drawn above. Keep the x
                    ' positions and widths in step with the DrawLine calls if a column changes.
                    DrawString("N° Ordre", BoldFont, Brushes.Black, New RectangleF(0, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)
                    DrawString("N° Cheptel", BoldFont, Brushes.Black, New RectangleF(_HEntetePage, _HEntetePage, 80, _HLigne), TxtAlignMiddleCenter)
                    DrawString("Nom", BoldFont, Brushes.Black, New RectangleF(130.0F, _HEntetePage, 189, _HLigne), TxtAlignMiddleCenter)
                    DrawString("Adresse", BoldFont, Brushes.Black, New RectangleF(319.0F, _HEntetePage, 199, _HLigne), TxtAlignMiddleCenter)
                    DrawString("Code Postal", BoldFont, Brushes.Black, New RectangleF(518.0F, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)
                    DrawString("Commune", BoldFont, Brushes.Black, New RectangleF(568.0F, _HEntetePage, 189, _HLigne), TxtAlignMiddleCenter)
                    DrawString("Total", BoldFont, Brushes.Black, New RectangleF(757.0F, _HEntetePage, 60, _HLigne), TxtAlignMiddleCenter)
                    DrawString("Statut", BoldFont, Brushes.Black, New RectangleF(817.0F, _HEntetePage, 120, _HLigne), TxtAlignMiddleCenter)
                    DrawString("Paye par", BoldFont, Brushes.Black, New RectangleF(937.0F, _HEntetePage, 100, _HLigne), TxtAlignMiddleCenter)
                    DrawString("N° Titre", BoldFont, Brushes.Black, New RectangleF(1037.0F, _HEntetePage, _HEntetePage, _HLigne), TxtAlignMiddleCenter)

                    'données
                    Dim elem As Facture
                    ' This holds the current invoice's payment-mode label and is reassigned on
                    ' every row.
                    Dim libModRegl = String.Empty

                    'Impression des données
                    Do Until CodeOrdre > _MaxLigneParPage Or _Factures.Count < IPremiereLigneAtraiter + CodeOrdre
                        ' This maps the page row to the collection index. On page 2, row 1 reads
                        ' item (2 − 1) × 24 + 1 − 1 = 24.
                        elem = _Factures.Item(IPremiereLigneAtraiter + CodeOrdre - 1)
                        ' The loop stops after 24 rows or once the next index passes the
                        ' collection's end.
                        libModRegl = elem.LibelleModePaiement

                        'calcul position Y
                        YPos = _HEntetePage + CodeOrdre * _HLigne

                        'bordure avant la zone d'entetes
                        DrawLine(Pens.Black, 0, YPos, 0, YPos + _HLigne)                                          'Ligne gauche
                        DrawLine(Pens.Black, _HEntetePage, YPos, _HEntetePage, YPos + _HLigne)
                        DrawLine(Pens.Black, 130, YPos, 130, YPos + _HLigne)
                        DrawLine(Pens.Black, 319, YPos, 319, YPos + _HLigne)
                        DrawLine(Pens.Black, 518, YPos, 518, YPos + _HLigne)
                        DrawLine(Pens.Black, 568, YPos, 568, YPos + _HLigne)
                        DrawLine(Pens.Black, 757, YPos, 757, YPos + _HLigne)
                        DrawLine(Pens.Black, 817, YPos, 817, YPos + _HLigne)
                        DrawLine(Pens.Black, 937, YPos, 937, YPos + _HLigne)
                        DrawLine(Pens.Black, 1037, YPos, 1037, YPos + _HLigne)
                        DrawLine(Pens.Black, e.MarginBounds.Width, YPos, e.MarginBounds.Width, YPos + _HLigne)       'ligne droite

                        ' Each row draws its own bottom line, so the grid closes under the last
                        ' row of every page.
                        DrawLine(Pens.Black, 0, YPos + _HLigne, e.MarginBounds.Width, YPos + _HLigne)                    'ligne bas

                        ' Cell text uses YPos + 1 with a height of 26, so it stays inside the
                        ' 27-high row borders.
                        DrawString(elem.NumeroOrdre.ToNumberFixedString(4), BoldFont, Brushes.Black, New RectangleF(0, YPos + 1, _HEntetePage, 26), TxtAlignMiddleCenter)
                        DrawString(elem.Tiers.FormattedNumeroTiers, RegularFont, Brushes.Black, New RectangleF(_HEntetePage, YPos + 1, 80, 26), TxtAlignMiddleCenter)
                        DrawString(elem.Destinataire1.Trim, RegularFont, Brushes.Black, New RectangleF(130.0F, YPos + 1, 189, 26), TxtAlignMiddleCenter)
                        DrawString(elem.AdresseSeuleFormatted, RegularFont, Brushes.Black, New RectangleF(319.0F, YPos + 1, 199, 26), TxtAlignMiddleCenter)
                        DrawString(elem.CodePostal, RegularFont, Brushes.Black, New RectangleF(518.0F, YPos + 1, _HEntetePage, 26), TxtAlignMiddleCenter)
                        DrawString(elem.Commune, RegularFont, Brushes.Black, New RectangleF(568.0F, YPos + 1, 189, 26), TxtAlignMiddleCenter)
                        ' The net amount including tax is right aligned so that decimals line up
                        ' down the column.
                        DrawString(elem.Net.Ttc.ToCurrencyString(2), RegularFont, Brushes.Black, New RectangleF(757.0F, YPos + 1, 60, 26), TxtAlignMiddleRight)
                        DrawString(elem.LibelleStatutCourt, BoldFont, Brushes.Black, New RectangleF(817.0F, YPos + 1, 120, 26), TxtAlignMiddleCenter)
                        DrawString(libModRegl, RegularFont, Brushes.Black, New RectangleF(937.0F, YPos + 1, 100, 26), TxtAlignMiddleCenter)

                        ' #12:00:00 AM# is VB's default Date value, Date.MinValue. The title
                        ' number is printed only once a title date has been set.
                        If elem.DateTitre <> #12:00:00 AM# Then
                            DrawString(elem.NumeroTitre.ToNumberFixedString(7), RegularFont, Brushes.Black, New RectangleF(1037.0F, YPos + 1, _HEntetePage, 26), TxtAlignMiddleCenter)
                        End If

                        'incrémentation
                        CodeOrdre += 1
                    Loop
                End Using
            End If

            'pieds de page et entetes de colonnes
            PrintBasDePage(e)

            'calcul du saut de page
            If _Factures.Count > IPremiereLigneAtraiter + CodeOrdre Then
                ' For 30 invoices, page 1 ends with CodeOrdre at 25. Since 30 > 0 + 25, another
                ' page follows.
                e.HasMorePages = True
            Else
                'nombre de pages
                If CurrentPageNumber = TotalPages Then
                    ' Imprimer le récap
                    PrintRecap(e, YPos + 54)
                Else
                    ' For 22 invoices, page 1 draws all 22 rows, but TotalPages is 2. That page 2
                    ' draws no rows because 22 < 24 + 1, then prints the summary at y 54.
                    e.HasMorePages = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Code à exécuter lorsque l'impression est terminée.
        ''' </summary>
        ''' <param name="e">Paramètre de la fonction EndPrint de la classe PrintDocument.</param>
        Protected Overrides Sub OnDocumentEndPrint(ByVal e As Printing.PrintEventArgs)
        End Sub

        ''' <summary>
        ''' Draws a grid that ends 108 below yPos. A "TOTAL" title sits over "Nb Cot." and "Somme"
        ''' subheaders at yPos to yPos + 27. The rows "Payé", "Impayé" and "Total" are 27 apart,
        ''' with a grey label column from width − 240 to width − 140.
        ''' </summary>
        Private Sub PrintRecap(ByRef e As EtatPrintPageEventArgs, ByVal yPos As Single)
            Using TotalFont = New Font("Arial", 8.0F, FontStyle.Bold, GraphicsUnit.Point),
                  PayeFont = New Font("Arial", 8.0F, FontStyle.Regular, GraphicsUnit.Point)
                ' Remplir l'en-tête
                FillRectangle(Brushes.LightGray, New RectangleF(e.MarginBounds.Width - 140, yPos, 140, _HLigne))
                ' The grey fill is 81 high, covering the three label rows from yPos + 27 to yPos +
                ' 108.
                FillRectangle(Brushes.LightGray, New RectangleF(e.MarginBounds.Width - 240, yPos + _HLigne, 100, 81))
                DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos, e.MarginBounds.Width, yPos)                  ' Ligne de titre supérieure
                ' The title cell is split at half a row height, 13.5, into the title and the
                ' subheader line.
                DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos + 13.5F, e.MarginBounds.Width, yPos + 13.5F)          ' Ligne de titre inférieure
                DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + _HLigne, e.MarginBounds.Width, yPos + _HLigne)          ' 1ère ligne horizontale verticale droite
                DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + 54, e.MarginBounds.Width, yPos + 54)            ' 1ère ligne horizontale verticale droite
                DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + 81, e.MarginBounds.Width, yPos + 81)            ' 1ère ligne horizontale verticale droite
                DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + 108, e.MarginBounds.Width, yPos + 108)            ' 1ère ligne horizontale verticale droite
                DrawLine(Pens.Black, e.MarginBounds.Width - 240, yPos + _HLigne, e.MarginBounds.Width - 240, yPos + 108)       ' Ligne verticale droite
                DrawLine(Pens.Black, e.MarginBounds.Width - 140, yPos, e.MarginBounds.Width - 140, yPos + 108)       ' Ligne verticale droite
                ' This divider at width − 80 separates counts, from −140 to −80, from amounts,
                ' from −80 to the right edge. It starts below the title, so "TOTAL" spans both.
                DrawLine(Pens.Black, e.MarginBounds.Width - 80, yPos + 13.5F, e.MarginBounds.Width - 80, yPos + 108)    ' Ligne verticale droite
                DrawLine(Pens.Black, e.MarginBounds.Width, yPos, e.MarginBounds.Width, yPos + 108)       ' Ligne verticale droite
                DrawString("TOTAL", TotalFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos, 140, 13.5F), TxtAlignMiddleCenter)
                DrawString("Payé", TotalFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 240, yPos + _HLigne, 100, _HLigne), TxtAlignMiddleCenter)
                DrawString("Impayé", TotalFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 240, yPos + 54, 100, _HLigne), TxtAlignMiddleCenter)
                DrawString("Total", TotalFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 240, yPos + 81, 100, _HLigne), TxtAlignMiddleCenter)

                DrawString("Nb Cot.", TotalFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + 13.5F, 60, 13.5F), TxtAlignMiddleCenter)
                DrawString(_Etat.NombreFacturePaye.ToNumberString, PayeFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + _HLigne, 60, _HLigne), TxtAlignMiddleCenter)
                ' The "Impayé" row adds invoices still pending to the unpaid ones, so paid plus
                ' this row covers both groups.
                DrawString((_Etat.NombreFactureImpaye + _Etat.NombreFactureAttente).ToNumberString, PayeFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + 54, 60, _HLigne), TxtAlignMiddleCenter)
                DrawString(_Etat.NombreFactureTotal.ToNumberString, TotalFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 140, yPos + 81, 60, _HLigne), TxtAlignMiddleCenter)

                DrawString("Somme", TotalFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + 13.5F, 80, 13.5F), TxtAlignMiddleCenter)
                DrawString(_Etat.SommePaye.ToCurrencyString(2), PayeFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + _HLigne, 80, _HLigne), TxtAlignMiddleRight)
                ' The amounts follow the same grouping: unpaid plus pending.
                DrawString((_Etat.SommeImpaye + _Etat.SommeAttente).ToCurrencyString(2), PayeFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + 54, 80, _HLigne), TxtAlignMiddleRight)
                ' The total row prints the state's own totals rather than the sum of the two rows
                ' above.
                DrawString(_Etat.SommeTotal.ToCurrencyString(2), TotalFont, Brushes.Black, New RectangleF(e.MarginBounds.Width - 80, yPos + 81, 80, _HLigne), TxtAlignMiddleRight)
            End Using
        End Sub
#End Region

    End Class
End Namespace
