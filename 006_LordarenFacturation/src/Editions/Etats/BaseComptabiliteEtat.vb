' Draws the shared parts of accounting print-outs for report classes derived from
' BaseComptabiliteEtat: a cover header chosen by the organisation's accounting code, a table of
' accounting imputations, and a paged box of tariff details. Each Print routine draws through
' inherited drawing helpers at positions measured from the page's margin bounds. Header and table
' routines return the next Y position; tariff printing returns the index of the first tariff still
' to print. Height functions mirror the print routines so a caller can reserve space before
' drawing. Tariff printing resumes from the offset returned by the previous call, so a caller
' repeats it page after page until that offset reaches the tariff count.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Drawing.Printing

Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Objets

Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Editions.Etats

    ''' <summary>
    ''' Abstract base for accounting reports. It holds no state of its own, so every routine works
    ''' only from its arguments, the page's margin bounds and the footer height HauteurPiedPage.
    ''' </summary>
    Public MustInherit Class BaseComptabiliteEtat
        Inherits BaseEtat


#Region "Constructeurs"

        ''' <summary>
        ''' Passes every page setting unchanged to BaseEtat; each derived report chooses the
        ''' document name, orientation, bottom height, margins, printer and copy count.
        ''' </summary>
        Protected Sub New(sNomDocument As String, bInitialeOrientationPaysage As Boolean, hBasPage As Single, oMarges As Margins, sImprimante As String, iNombreCopies As Integer)
            MyBase.New(sNomDocument, bInitialeOrientationPaysage, hBasPage, oMarges, sImprimante, iNombreCopies)
        End Sub

#End Region

#Region "Méthodes"

#Region "En-tête de page"

        Protected Shared ReadOnly Property HauteurEntetePageGarde As Single
            Get
                ' 150 covers the fixed header layout: the service name band under the logo ends at
                ' 135 + 15 = 150. The old-tariff warning below it is added separately by
                ' HauteurAvertissementAnciensTarifs.
                Return 15 * 10
            End Get
        End Property

        ''' <summary>
        ''' Cover header with logos, organisation title and report title, boxed in grey when
        ''' bEncadre is set. Adds a red warning when any tariff is an old one. Returns initPosY +
        ''' HauteurEntetePageGarde, plus 60 when the warning is printed.
        ''' </summary>
        Protected Function PrintEntetePageGarde(initPosY As Single, titre As String, bEncadre As Boolean,
          tarifications As IEnumerable(Of TarifArticleForStats),
          orga As Organisme, e As EtatPrintPageEventArgs) As Single
            If (e Is Nothing) Then Throw New ArgumentNullException(NameOf(e))
            If (orga Is Nothing) Then Throw New ArgumentNullException(NameOf(orga))
            ' Header shapes use fixed coordinates from the top of the drawing area; initPosY only
            ' shifts the returned position.
            Dim posY As Single = initPosY

            Dim largeurImprimable As Single = e.MarginBounds().Width
            Dim xEcartLogoCli As Single = 0
            Dim nbAnciensTarifs As Integer = 0
            If tarifications IsNot Nothing Then
                ' Counted for the warning text. HauteurAvertissementAnciensTarifs applies the same
                ' EstAncienTarif test, so the printed warning and the returned height agree. A
                ' null sequence means no warning.
                nbAnciensTarifs = tarifications.Where(Function(t) t.EstAncienTarif).Count()
            End If

            ' The accounting code picks the left logo and, for CAI, C57, C52 and ALV, a second
            ' logo at the right margin. xEcartLogoCli keeps that right logo's reserved width so
            ' the organisation label does not overlap it. A code not listed throws before any text
            ' is drawn.
            Select Case orga.CodeComptabilite
                Case "CAB"
                    DrawImage(My.Resources.LogoCA67_New, 30, 0, 120, 135)
                    xEcartLogoCli = 0
                Case "GDB"
                    DrawImage(My.Resources.GDS67, 0, 0, 180, 72)
                    xEcartLogoCli = 0
                Case "CRA"
                    DrawImage(My.Resources.LogoCRA_New, 30, 0, 120, 135)
                    xEcartLogoCli = 0
                Case "CAR"
                    DrawImage(My.Resources.LogoCARA, 30, 0, 120, 136)
                    xEcartLogoCli = 0
                Case "CAI"
                    DrawImage(My.Resources.LogoCAIA, 30, 0, 120, 136)
                    ' The right logo is 100 wide and placed 105 from the right edge, leaving a
                    ' 5-unit gap; with a 700-wide printable area it spans x 595 to 695.
                    DrawImage(My.Resources.Logo3CE, CSng(largeurImprimable - 105), 0, 100, 55)
                    xEcartLogoCli = 105
                Case "C57"
                    DrawImage(My.Resources.LogoCA57, 30, 0, 120, 136)
                    DrawImage(My.Resources.Logo3CE, CSng(largeurImprimable - 105), 0, 100, 55)
                    xEcartLogoCli = 105
                Case "C52"
                    DrawImage(My.Resources.LogoCA10_52, 30, 0, 120, 136)
                    DrawImage(My.Resources.Logo3CE, CSng(largeurImprimable - 105), 0, 100, 55)
                    xEcartLogoCli = 105
                Case "ALV"
                    DrawImage(My.Resources.LogoCAIA, 30, 0, 120, 136)
                    ' This logo is 80 wide, placed 85 from the right edge, so 85 is reserved.
                    DrawImage(My.Resources.QuareliaVolaille, CSng(largeurImprimable - 85), 0, 80, 64)
                    xEcartLogoCli = 85
                Case "ATM"
                Case "GDS"
                    DrawImage(My.Resources.LogoGdsQuarelia, 0, 0, 180, 60)
                    xEcartLogoCli = 0
                Case Else
                    Throw New InvalidOperationException("Aucun logo n'est défini pour la comptabilité de type '{0}'.".ToFormatInvariant(orga.CodeComptabilite))
            End Select

            Using fontPetit As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point),
                  fontMoyen As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point),
                  fontGrand As New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Point),
                  fontGrand14 As New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Point)


                ' Service name sits in a 180 × 15 band under the logo column, y 135 to 150.
                DrawString(orga.NomService, fontPetit, Brushes.Black,
                              New RectangleF(0, 135, 180, 15),
                               TxtAlignMiddleCenter)


                ' The label runs from x 180 to the right logo: with width 700 and xEcartLogoCli
                ' 105 it is 415 wide; without a right logo it is 520.
                DrawString(orga.LibelleComptabilite, fontMoyen, Brushes.Black,
                               New RectangleF(180, 0, largeurImprimable - 180 - xEcartLogoCli, 33),
                               TxtAlignMiddleCenter)

                ' Both branches put the title in the same 50-high box at y 66. bEncadre only adds
                ' the grey fill, the black border and white text.
                If bEncadre Then
                    FillRectangle(Brushes.Gray, 180, 66, largeurImprimable - 180, 50)
                    DrawRectangle(Pens.Black, 180, 66, largeurImprimable - 180, 50)

                    DrawString(titre, fontGrand, Brushes.White,
                                      New RectangleF(180, 66, largeurImprimable - 180, 50),
                                       TxtAlignMiddleCenter)
                Else

                    DrawString(titre, fontGrand, Brushes.Black,
                                      New RectangleF(180, 66, largeurImprimable - 180, 50),
                                       TxtAlignMiddleCenter)
                End If

                'Affichage du nombre d'anciens tarifs si il y en a
                If (nbAnciensTarifs > 0) Then
                    ' Drawn at y 150 to 210, just below HauteurEntetePageGarde, which is why the
                    ' returned height grows by 60 when this warning appears.
                    DrawString("Attention, ce lot comporte {0} ancien(s) tarif(s) !".ToFormat(nbAnciensTarifs), fontGrand14, Brushes.Red,
                                      New RectangleF(180, 150, largeurImprimable - 180, 60),
                                       TxtAlignMiddleCenter)
                End If

            End Using

            Return posY + HauteurEntetePageGarde + HauteurAvertissementAnciensTarifs(tarifications)
        End Function

        ''' <summary>
        ''' Cover header for a document with a fiscal year. The piece title and year sit beside the
        ''' logo, above a grey band holding the piece details. Returns initPosY +
        ''' HauteurEntetePageGarde, plus 60 when the warning is printed.
        ''' </summary>
        Protected Function PrintEntetePageGarde(initPosY As Single, titPiece As String, titDetailPiece As String, exercice As Annee,
                                                tarifications As IEnumerable(Of TarifArticleForStats),
          orga As Organisme, e As EtatPrintPageEventArgs) As Single

            If (e Is Nothing) Then Throw New ArgumentNullException(NameOf(e))
            If (orga Is Nothing) Then Throw New ArgumentNullException(NameOf(orga))
            If exercice Is Nothing Then Throw New ArgumentNullException(NameOf(exercice))

            Dim posY As Single = initPosY

            Dim largeurImprimable As Single = e.MarginBounds().Width
            Dim xEcartLogoCli As Single = 0
            Dim nbAnciensTarifs As Integer = 0

            If tarifications IsNot Nothing Then
                nbAnciensTarifs = tarifications.Where(Function(t) t.EstAncienTarif).Count()
            End If

            ' Same logo choice as the other overload, except that CAI, C57 and C52 get no
            ' right-hand logo here, so their label and piece title use the full width from x 180.
            Select Case orga.CodeComptabilite
                Case "CAB"
                    DrawImage(My.Resources.LogoCA67_New, 30, 0, 120, 135)
                    xEcartLogoCli = 0
                Case "GDB"
                    DrawImage(My.Resources.GDS67, 0, 0, 180, 72)
                    xEcartLogoCli = 0
                Case "CRA"
                    DrawImage(My.Resources.LogoCRA_New, 30, 0, 120, 135)
                    xEcartLogoCli = 0
                Case "CAR"
                    DrawImage(My.Resources.LogoCARA, 30, 0, 120, 136)
                    xEcartLogoCli = 0
                Case "CAI"
                    DrawImage(My.Resources.LogoCAIA, 30, 0, 120, 136)
                    xEcartLogoCli = 0
                Case "C57"
                    DrawImage(My.Resources.LogoCA57, 30, 0, 120, 136)
                    xEcartLogoCli = 0
                Case "C52"
                    DrawImage(My.Resources.LogoCA10_52, 30, 0, 120, 136)
                    xEcartLogoCli = 0
                Case "ALV"
                    DrawImage(My.Resources.LogoCAIA, 30, 0, 120, 136)
                    DrawImage(My.Resources.QuareliaVolaille, CSng(largeurImprimable - 85), 0, 80, 64)
                    xEcartLogoCli = 85
                Case "ATM"
                Case "GDS"
                    DrawImage(My.Resources.LogoGdsQuarelia, 0, 0, 180, 60)
                    xEcartLogoCli = 0
                Case Else
                    Throw New InvalidOperationException("Aucun logo n'est défini pour la comptabilité de type '{0}'.".ToFormatInvariant(orga.CodeComptabilite))
            End Select

            Using fontPetit As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point),
                  fontMoyen As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point),
                  fontGrand As New Font("Arial", 18, FontStyle.Bold, GraphicsUnit.Point),
                  fontGrand14 As New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Point)


                DrawString(orga.NomService, fontPetit, Brushes.Black,
                              New RectangleF(0, 135, 180, 15),
                               TxtAlignMiddleCenter)

                'Titre
                DrawString(orga.LibelleComptabilite, fontMoyen, Brushes.Black,
                               New RectangleF(180, 0, largeurImprimable - 180 - xEcartLogoCli, 33),
                               TxtAlignMiddleCenter)


                ' Rows stack beside the logo: organisation label y 0–33, piece title 33–66, fiscal
                ' year 66–100, then the grey detail band 100–150. The first three rows shrink by
                ' xEcartLogoCli; the band runs to the right margin. Fonts are 18-point here,
                ' against 20 in the other overload.
                DrawString(titPiece, fontGrand, Brushes.Black,
                              New RectangleF(180, 33, largeurImprimable - 180 - xEcartLogoCli, 33),
                               TxtAlignMiddleCenter)

                'Exercice
                DrawString("Exercice comptable {0}".ToFormatInvariant(exercice.Notation4Chiffres), fontGrand, Brushes.Black,
                           New RectangleF(180, 66, largeurImprimable - 180 - xEcartLogoCli, 34),
                               TxtAlignMiddleCenter)
                'Type piece + N° + Date
                FillRectangle(Brushes.Gray, 180, 100, largeurImprimable - 180, 50)
                DrawRectangle(Pens.Black, 180, 100, largeurImprimable - 180, 50)

                ' White text on the grey fill; it must be drawn after FillRectangle and
                ' DrawRectangle, or the fill would cover it.
                DrawString(titDetailPiece, fontGrand, Brushes.White,
                                  New RectangleF(180, 100, largeurImprimable - 180, 50),
                               TxtAlignMiddleCenter)

                'Affichage du nombre d'anciens tarifs si il y en a
                If (nbAnciensTarifs > 0) Then
                    ' Same y 150 warning slot as the other overload, directly under the grey band.
                    DrawString("Attention, ce lot comporte {0} ancien(s) tarif(s) !".ToFormat(nbAnciensTarifs), fontGrand14, Brushes.Red,
                                      New RectangleF(180, 150, largeurImprimable - 180, 60),
                                       TxtAlignMiddleCenter)
                End If

            End Using

            Return posY + HauteurEntetePageGarde + HauteurAvertissementAnciensTarifs(tarifications)

        End Function

#End Region

#Region "Tableau récapitulatif des imputations comptables"

        ''' <summary>
        ''' One 30-high row per imputation, plus a header row and the VAT total row: 3 imputations
        ''' give 30 × 5 = 150. This must stay in step with the rows PrintTableauImputationComptables
        ''' draws, since that method returns its height from here.
        ''' </summary>
        Protected Shared Function GetHauteurTableauImputationComptables(imp As BilanImputationComptaDictionary) As Single
            If (imp Is Nothing) Then Throw New ArgumentNullException(NameOf(imp))
            Return 30 * (imp.Count + 2)
        End Function

        Protected Function PrintTableauImputationComptables(initPosY As Single,
                                                            imp As BilanImputationComptaDictionary, e As EtatPrintPageEventArgs) As Single
            If (e Is Nothing) Then Throw New ArgumentNullException(NameOf(e))
            If (imp Is Nothing) Then Throw New ArgumentNullException(NameOf(imp))
            Dim posY As Single = initPosY
            Dim largeurImprimable As Single = e.MarginBounds().Width
            ' nbLignes counts the header, one row per imputation and the VAT row.
            Dim nbLignes As Integer = imp.Count + 2

            ' The second OrderBy is the effective key. LINQ's OrderBy is stable, so imputations
            ' with the same budget account number stay ordered by analytic section.
            Dim imputationsTriees As IEnumerable(Of BilanImputationCompta) = imp.Values.OrderBy(Function(i2) i2.SectionAnalytique).OrderBy(Function(i) i.NumeroCompteBudgetaire)
            ' The VAT row shows the sum over all imputations, whatever their order.
            Dim sommeTvaFacture As Decimal = imp.Values.Sum(Function(iTva) iTva.SommeTva)

            ' Columns are measured from the right. With width 700, xLarg = 680 is the right
            ' border, xHT = 550 starts the 130-wide amount column, and xTva = 310. No line is
            ' drawn at xTva; it only sizes the label cell, which runs from x 250 to xHT - 10.
            Dim xLarg As Single = largeurImprimable - 20
            Dim xHT As Single = xLarg - 130
            Dim xTva As Single = xHT - 240

            Using fonte As New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point),
                  fonteBold As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point),
                  fonteItalic As New Font("Arial", 12, FontStyle.Italic, GraphicsUnit.Point)

                ' The caption sits left of the table, which starts at x 240.
                DrawString("Imputations comptables :", fonteBold, Brushes.Black, New RectangleF(10, posY, 240, 30), TxtAlignMiddleLeft)
                'Tableau 
                FillRectangle(Brushes.LightGray, 240, posY, xTva + 130, 30)
                ' The header fill above, xTva + 130 wide from x 240, ends exactly at xLarg because
                ' 240 + xTva + 130 = xHT + 130. The rules run for i = 0 to nbLignes inclusive,
                ' giving nbLignes + 1 lines: the top, each row boundary and the bottom.
                For i As Integer = 0 To nbLignes
                    DrawLine(Pens.Black, 240, posY + (i * 30), xLarg, posY + i * 30)
                Next

                'Bordures gauche, droite, + séparateurs (Compte compta + Analytique / Montant H.T)
                DrawLine(Pens.Black, 240, posY, 240, posY + (nbLignes * 30))
                ' The only inner separator: it splits account labels from amounts.
                DrawLine(Pens.Black, xHT, posY, xHT, posY + (nbLignes * 30))
                DrawLine(Pens.Black, xLarg, posY, xLarg, posY + (nbLignes * 30))

                'Titre "Compte budgétaire / Analytique"
                DrawString("Compte budgétaire / Imput. analytique ", fonteBold, Brushes.Black, New RectangleF(250, posY, xTva - 20, 30), TxtAlignMiddleCenter)
                'titre "Montant H.T."
                DrawString("Montant H.T", fonteBold, Brushes.Black, New RectangleF(xHT + 10, posY, 110, 30), TxtAlignMiddleCenter)
                'Lignes
                Dim ligne As Integer = 1
                ' Data rows start at ligne 1 because row 0 is the header. After the loop, ligne
                ' equals imp.Count + 1, the last row, which holds the VAT total.
                For Each imputation As BilanImputationCompta In imputationsTriees
                    'Compte budgétaire
                    DrawString(imputation.LibelleComplet, fonte, Brushes.Black, New RectangleF(250, posY + (ligne * 30), xTva - 20, 30), TxtAlignMiddleLeft)

                    'Montant HT
                    DrawString("{0:C2}".ToFormat(imputation.SommeHT), fonte, Brushes.Black, New RectangleF(xHT + 10, posY + (ligne * 30), 110, 30), TxtAlignMiddleRight)


                    ligne += 1
                Next
                ' With an empty dictionary the table has only the header and this VAT row, showing
                ' a zero sum.
                DrawString("T.V.A collectée", fonteItalic, Brushes.Black, New RectangleF(250, posY + (ligne * 30), xTva - 20, 30), TxtAlignMiddleRight)
                DrawString("{0:C2}".ToFormat(sommeTvaFacture), fonteItalic, Brushes.Black, New RectangleF(xHT + 10, posY + (ligne * 30), 110, 30), TxtAlignMiddleRight)


            End Using
            Return posY + GetHauteurTableauImputationComptables(imp)
        End Function

#End Region

#Region "Tarifications"

        ''' <summary>
        ''' Height of the red old-tariff warning that the cover header prints below itself: 60 when
        ''' any tariff is an old one, else 0.
        ''' </summary>
        Protected Shared Function HauteurAvertissementAnciensTarifs(tarifications As IEnumerable(Of TarifArticleForStats)) As Single
            Return If(tarifications IsNot Nothing AndAlso tarifications.Any(Function(t) t.EstAncienTarif), 60.0F, 0.0F)
        End Function

        ''' <summary>
        ''' Block heights match the drawing code, separator included: Facturation 10 + 20 + 20 + 30
        ''' = 80, payments 5 + 25 + 30 = 60. NonDefini or any other value throws.
        ''' </summary>
        Protected Shared Function GetHauteurTarification(mode As TarificationPrintMode) As Single
            Dim hauteur As Single
            If mode = TarificationPrintMode.Facturation Then
                hauteur = 80.0F
            ElseIf mode = TarificationPrintMode.LotPaiements Or mode = TarificationPrintMode.Bordereau Then
                hauteur = 60.0F
            Else
                Throw New InvalidOperationException("Le mode d'impression de la tarification n'est pas reconnu !")
            End If
            Return hauteur
        End Function

        ''' <summary>
        ''' Entry point for the tariff detail box. It draws at most one page and returns the index
        ''' of the first tariff not yet drawn. Both payment modes share one layout and differ only
        ''' in the count label. When tarifOffset is already at or past the tariff count, the title
        ''' and frame are still drawn and tarifOffset comes back unchanged.
        ''' </summary>
        Protected Function PrintTarifications(mode As TarificationPrintMode, yPos As Single, tarifOffset As Integer,
                                              tarifications As IEnumerable(Of TarifArticleForStats), exercice As Annee, e As EtatPrintPageEventArgs) As Integer

            If tarifications Is Nothing Then Throw New NullReferenceException("tarifications")
            If (e Is Nothing) Then Throw New NullReferenceException("e")

            Dim nextOffset As Integer
            If mode = TarificationPrintMode.Facturation Then
                nextOffset = PrintTarifications_Facturation(yPos, tarifOffset, tarifications, exercice, e)
            ElseIf mode = TarificationPrintMode.LotPaiements Then
                nextOffset = PrintTarifications_Paiements(yPos, "Nb. reçu", tarifOffset, tarifications, e)
            ElseIf mode = TarificationPrintMode.Bordereau Then
                nextOffset = PrintTarifications_Paiements(yPos, "Nb. Cotis", tarifOffset, tarifications, e)
            Else
                Throw New InvalidOperationException("Le mode d'impression de la tarification n'est pas reconnu !")
            End If
            Return nextOffset
        End Function

        Private Function PrintTarifications_Facturation(yPos As Single, tarifOffset As Integer,
                                              tarifications As IEnumerable(Of TarifArticleForStats), exercice As Annee, e As EtatPrintPageEventArgs) As Integer

            ' The bottom limit hauteurPage - HauteurPiedPage is shared by the frame and the
            ' page-break test.
            Dim largeurPage As Single = e.MarginBounds().Width
            Dim hauteurPage As Single = e.MarginBounds().Height
            Dim nextOffset As Integer = tarifOffset

            Using fonteTitre As New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point),
                  fonteSmallTitre As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point),
                  fonteSmallNormal As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point),
                  fonteVerySmall As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point),
                  fonteSmallItalicRed As New Font("Arial", 8, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point)

                DrawString("Détail des tarifications utilisées :", fonteTitre, Brushes.Black, New RectangleF(0, yPos, largeurPage, 30), TxtAlignMiddleLeft)

                yPos += 30
                ' The rounded frame reaches down to the footer whatever the number of tariffs, so
                ' it is the same size on every page.
                DrawCurvedRectangle(Pens.Black, New RectangleF(0, yPos, largeurPage, hauteurPage - yPos - HauteurPiedPage), 20)

                yPos += 10

                ' numTarif counts blocks drawn on this page only. It drives the separator, so the
                ' first block of each page has none.
                Dim numTarif As Integer = 1

                ' Tariffs are read by position from tarifOffset, so the sequence must keep the
                ' same order across the page calls that share it.
                For i As Integer = tarifOffset To tarifications.Count - 1

                    Dim t As TarifArticleForStats = tarifications(i)

                    If numTarif > 1 Then
                        DrawLine(Pens.Black, 100, yPos, largeurPage - 100, yPos)
                        yPos += 10
                    End If

                    DrawString("Code : ", fonteSmallTitre, Brushes.Black, New RectangleF(10, yPos, 50, 20), TxtAlignMiddleLeft)
                    ' Fiscal years up to 2013 show CodeCatRefComplet on one line. Later years show
                    ' IdentifiantTechnique and CodeExterne on two lines in a smaller font, with
                    ' the box raised 8 and made 30 high so both lines fit around the block's first
                    ' row.
                    If exercice <= 2013 Then
                        DrawString(t.CodeCatRefComplet, fonteSmallNormal, Brushes.Black, New RectangleF(60, yPos, 160, 20), TxtAlignMiddleLeft)
                    Else
                        DrawString(t.IdentifiantTechnique & Environment.NewLine & t.CodeExterne, fonteVerySmall, Brushes.Black, New RectangleF(60, yPos - 8, 160, 30), TxtAlignMiddleLeft)
                    End If
                    DrawString("Libelle : ", fonteSmallTitre, Brushes.Black, New RectangleF(220, yPos, 60, 20), TxtAlignMiddleLeft)
                    DrawString(t.Libelle, fonteSmallNormal, Brushes.Black, New RectangleF(280, yPos, largeurPage - 280, 20), TxtAlignMiddleLeft)

                    yPos += 20
                    DrawString("P.U : ", fonteSmallTitre, Brushes.Black, New RectangleF(10, yPos, 40, 20), TxtAlignMiddleLeft)
                    DrawString(t.MontantUnitHT.ToCurrencyString(2), fonteSmallNormal, Brushes.Black, New RectangleF(50, yPos, 75, 20), TxtAlignMiddleLeft)
                    DrawString("Tx Remise : ", fonteSmallTitre, Brushes.Black, New RectangleF(125, yPos, 85, 20), TxtAlignMiddleRight)
                    DrawString(t.TauxRemise.ToPourcentString(2), fonteSmallNormal, Brushes.Black, New RectangleF(210, yPos, 65, 20), TxtAlignMiddleLeft)
                    DrawString("P.U Net de remise : ", fonteSmallTitre, Brushes.Black, New RectangleF(275, yPos, 150, 20), TxtAlignMiddleRight)
                    ' The net unit price shows 3 decimals, while the other amounts show 2.
                    DrawString(t.MontantUnitHTNetRemise.ToCurrencyString(3), fonteSmallNormal, Brushes.Black, New RectangleF(425, yPos, 75, 20), TxtAlignMiddleLeft)
                    DrawString("Tx TVA : ", fonteSmallTitre, Brushes.Black, New RectangleF(500, yPos, 65, 20), TxtAlignMiddleRight)
                    DrawString(t.TauxTva.ToPourcentString(2), fonteSmallNormal, Brushes.Black, New RectangleF(565, yPos, 60, 20), TxtAlignMiddleLeft)
                    If t.EstAncienTarif Then
                        ' The 40-high box spans this row and the count row below it, centring the
                        ' marker across both.
                        DrawString("Ancienne tarification", fonteSmallItalicRed, Brushes.Red, New RectangleF(625, yPos, largeurPage - 625, 40), TxtAlignMiddleCenter)
                    End If

                    yPos += 20
                    DrawString("Nb. : ", fonteSmallTitre, Brushes.Black, New RectangleF(10, yPos, 40, 20), TxtAlignMiddleLeft)
                    If t.TypeSpecial = "CVOV" Then
                        ' CVOV counts are shown as Nombre × 1000 with two decimals, so 0.125
                        ' becomes 125; other types show Nombre as is.
                        DrawString((CDec(t.Nombre * 1000)).ToNumberString(2), fonteSmallNormal, Brushes.Black, New RectangleF(50, yPos, 75, 20), TxtAlignMiddleLeft)
                    Else
                        DrawString(t.Nombre.ToNumberString(2), fonteSmallNormal, Brushes.Black, New RectangleF(50, yPos, 75, 20), TxtAlignMiddleLeft)
                    End If
                    DrawString("HT : ", fonteSmallTitre, Brushes.Black, New RectangleF(125, yPos, 40, 20), TxtAlignMiddleRight)
                    DrawString(t.Total.HT.ToCurrencyString(2), fonteSmallNormal, Brushes.Black, New RectangleF(165, yPos, 110, 20), TxtAlignMiddleLeft)
                    DrawString("TVA : ", fonteSmallTitre, Brushes.Black, New RectangleF(275, yPos, 45, 20), TxtAlignMiddleRight)
                    DrawString(t.Total.Tva.ToCurrencyString(2), fonteSmallNormal, Brushes.Black, New RectangleF(320, yPos, 110, 20), TxtAlignMiddleLeft)
                    DrawString("TTC : ", fonteSmallTitre, Brushes.Black, New RectangleF(430, yPos, 45, 20), TxtAlignMiddleRight)
                    DrawString(t.Total.Ttc.ToCurrencyString(2), fonteSmallNormal, Brushes.Black, New RectangleF(475, yPos, largeurPage - 475, 20), TxtAlignMiddleLeft)

                    ' Ends the block 20 + 20 + 30 = 70 below its first row, plus the 10 for the
                    ' separator that precedes every block but the first.
                    yPos += 30

                    nextOffset += 1

                    ' The tariff just drawn is counted before this check, so the returned offset
                    ' starts the next page. The next tariff block, separator included, must
                    ' fit above the footer.
                    If yPos + GetHauteurTarification(TarificationPrintMode.Facturation) > hauteurPage - HauteurPiedPage Then
                        'On dépasse les limites de la page ! On passe à la page suivante. 
                        Exit For
                    End If

                    numTarif += 1

                Next

            End Using

            ' Equals the tariff count when every remaining tariff fit on this page.
            Return nextOffset

        End Function

        ''' <summary>
        ''' Payment and slip layout with two rows per tariff: the count of accounting pieces with
        ''' net unit price, VAT rate and label, then quantity and totals.
        ''' </summary>
        Private Function PrintTarifications_Paiements(yPos As Single, libNbElements As String,
                                                      tarifOffset As Integer,
                                                       tarifications As IEnumerable(Of TarifArticleForStats), e As EtatPrintPageEventArgs) As Integer

            Dim largeurPage As Single = e.MarginBounds().Width
            Dim hauteurPage As Single = e.MarginBounds().Height
            Dim nextOffet As Integer = tarifOffset

            Using fonteTitre As New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point),
                  fonteSmallTitre As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point),
                  fonteSmallNormal As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point),
                  fonteSmallItalicRed As New Font("Arial", 8, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point),
                  FonteVerySmallItalic As New Font("Arial", 8, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point)

                DrawString("Détail des tarifications utilisées :", fonteTitre, Brushes.Black, New RectangleF(0, yPos, largeurPage, 30), TxtAlignMiddleLeft)

                yPos += 30
                DrawCurvedRectangle(Pens.Black, New RectangleF(0, yPos, largeurPage, hauteurPage - yPos - HauteurPiedPage), 20)

                yPos += 10

                Dim numTarif As Integer = 1

                For i As Integer = tarifOffset To tarifications.Count - 1

                    Dim t As TarifArticleForStats = tarifications(i)

                    If numTarif > 1 Then
                        DrawLine(Pens.Black, 100, yPos, largeurPage - 100, yPos)
                        ' The separator gap is 5 here, against 10 in the invoicing layout, which
                        ' is why GetHauteurTarification gives 60 for these modes.
                        yPos += 5
                    End If

                    DrawString(libNbElements & " : ", fonteSmallTitre, Brushes.Black, New RectangleF(10, yPos, 80, 25), TxtAlignMiddleLeft)
                    DrawString(t.NombrePieceComptables.ToNumberString(), fonteSmallNormal, Brushes.Black, New RectangleF(90, yPos, 85, 25), TxtAlignMiddleLeft)

                    DrawString("P.U : ", fonteSmallTitre, Brushes.Black, New RectangleF(175, yPos, 40, 25), TxtAlignMiddleLeft)
                    DrawString(t.MontantUnitHTNetRemise.ToCurrencyString(2), fonteSmallNormal, Brushes.Black, New RectangleF(215, yPos, 85, 25), TxtAlignMiddleLeft)
                    DrawString("Tx TVA : ", fonteSmallTitre, Brushes.Black, New RectangleF(300, yPos, 65, 25), TxtAlignMiddleLeft)
                    DrawString(t.TauxTva.ToPourcentString(2), fonteSmallNormal, Brushes.Black, New RectangleF(365, yPos, 85, 25), TxtAlignMiddleLeft)
                    DrawString("Libelle : ", fonteSmallTitre, Brushes.Black, New RectangleF(450, yPos, 60, 25), TxtAlignMiddleLeft)
                    ' The label comes from t.Tarif, not t.Libelle as in the invoicing layout, and
                    ' uses the 8-point bold italic font.
                    DrawString(t.Tarif.Libelle, FonteVerySmallItalic, Brushes.Black, New RectangleF(510, yPos, largeurPage - 510, 25), TxtAlignMiddleLeft)

                    yPos += 25

                    DrawString("Quantité : ", fonteSmallTitre, Brushes.Black, New RectangleF(10, yPos, 80, 20), TxtAlignMiddleLeft)
                    If (t.TypeSpecial = "CVOV") Then
                        ' The CVOV quantity is Nombre × 1000 with no decimals here, so 0.125
                        ' becomes 125.
                        DrawString((t.Nombre * 1000).ToNumberString(0), fonteSmallNormal, Brushes.Black, New RectangleF(90, yPos, 85, 20), TxtAlignMiddleLeft)
                    Else
                        DrawString((t.Nombre).ToNumberString(2), fonteSmallNormal, Brushes.Black, New RectangleF(90, yPos, 85, 20), TxtAlignMiddleLeft)
                    End If
                    DrawString("HT : ", fonteSmallTitre, Brushes.Black, New RectangleF(175, yPos, 40, 20), TxtAlignMiddleLeft)
                    DrawString(t.Total.HT.ToCurrencyString(2), fonteSmallNormal, Brushes.Black, New RectangleF(215, yPos, 85, 20), TxtAlignMiddleLeft)
                    DrawString("TVA : ", fonteSmallTitre, Brushes.Black, New RectangleF(300, yPos, 65, 20), TxtAlignMiddleLeft)
                    DrawString(t.Total.Tva.ToCurrencyString(2), fonteSmallNormal, Brushes.Black, New RectangleF(365, yPos, 85, 20), TxtAlignMiddleLeft)
                    DrawString("TTC : ", fonteSmallTitre, Brushes.Black, New RectangleF(450, yPos, 45, 20), TxtAlignMiddleLeft)
                    DrawString(t.Total.Ttc.ToCurrencyString(2), fonteSmallNormal, Brushes.Black, New RectangleF(495, yPos, 85, 20), TxtAlignMiddleLeft)

                    If t.EstAncienTarif Then
                        ' The marker sits on the quantity row, right of the totals, from x 580.
                        DrawString("Ancienne tarification", fonteSmallItalicRed, Brushes.Red, New RectangleF(580, yPos, largeurPage - 580, 20), TxtAlignMiddleCenter)
                    End If

                    yPos += 30
                    ' As in the invoicing layout, the offset advances before the break test, so
                    ' the returned index skips the tariff just drawn. The test uses the
                    ' LotPaiements height for Bordereau too; GetHauteurTarification gives both 60.
                    nextOffet += 1

                    ' The next payment block, separator included, must fit above the footer.
                    If yPos + GetHauteurTarification(TarificationPrintMode.LotPaiements) > hauteurPage - HauteurPiedPage Then
                        'On dépasse les limites de la page ! On passe à la page suivante. 
                        Exit For
                    End If

                    numTarif += 1

                Next

            End Using

            Return nextOffet

        End Function

#End Region

#End Region

#Region "Enumérations internes"

        ''' <summary>
        ''' NonDefini = 0 is the enum's default value. GetHauteurTarification and PrintTarifications
        ''' both reject it with InvalidOperationException.
        ''' </summary>
        Protected Enum TarificationPrintMode As Integer
            NonDefini = 0
            Facturation = 1
            LotPaiements = 2
            Bordereau = 3
        End Enum

#End Region

    End Class

End Namespace
