' Builds a printed price list of article tariffs grouped by category, and flags each tariff whose
' data disagrees with a linked Bellemex or Muse product. CheckDataIsValid loads the tariffs for
' the chosen date and organisation and keeps those in the requested category. It stores the first
' mismatch message, if any, in each tariff's Tag and groups the tariffs by category code in
' _DicElements. InternalCalculNombrePages walks those groups, counts pages and fills the _Elements
' queue with headings, rows and page-break markers. OnDocumentPrintPage drains that queue one page
' at a time, so the page count step must run before printing.
Option Explicit On
Option Infer Off
Imports System.Drawing
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets

Namespace Editions.Etats
''' <summary>
''' Présente une liste de tarifs par ordre des catégories et des codes références.
''' </summary>
Public NotInheritable Class ListeTarifs
    Inherits BaseComptabiliteEtat

#Region " Eléments privés "
    ''' <summary>
    ''' Report parameters: they supply the price date and the organisation whose tariffs, accounting
    ''' options and categories are used throughout.
    ''' </summary>
    Private ReadOnly _ParamTarif As Lordaren.Facturation.Objets.ParamListeTarifs
    ''' <summary>
    ''' Category to keep; when IsAllCategorieArticle is true, every category is listed.
    ''' </summary>
    Private ReadOnly _CatFilter As Lordaren.Facturation.Objets.CategorieArticle
    ''' <summary>
    ''' Kept tariffs grouped by CodeCategorie. CheckDataIsValid fills it in ascending category
    ''' order, and the page count step reads it.
    ''' </summary>
    Private ReadOnly _DicElements As New Dictionary(Of String, TarifArticleCollection)
    ''' <summary>
    ''' Print sequence built by InternalCalculNombrePages: CategorieArticle headings, TarifArticle
    ''' rows, and a Boolean True placed before the first element of each new page.
    ''' OnDocumentPrintPage dequeues it, so each element is printed once.
    ''' </summary>
    Private ReadOnly _Elements As New Queue
    ''' <summary>
    ''' True just after a heading is printed, so the next tariff row skips its top separator line.
    ''' </summary>
    Private _LastWasCategorie As Boolean
    ''' <summary>
    ''' Copy of UsesBellemex from the accounting options at the price date. It stays False when no
    ''' tariff passes the category filter, and it decides whether rows print the identifier lines.
    ''' </summary>
    Private _ComptaUtiliseBellemex As Boolean
    ''' <summary>
    ''' Vertical space of a category heading; PrintCategorie advances yPos by this and pagination
    ''' subtracts the same amount.
    ''' </summary>
    Private Const _HLigneCat As Single = 33
    ''' <summary>
    ''' Vertical space of one tariff row (three 20-unit bands plus a gap), shared by
    ''' PrintTarifArticle and pagination; also used as the x offset of the heading label.
    ''' </summary>
    Private Const _HLigneArt As Single = 65
#End Region

#Region " Constructeurs "
    ''' <summary>
    ''' Both the parameters and the category filter are required; a null for either throws
    ''' ArgumentNullException.
    ''' </summary>
    Public Sub New(ByVal param As Lordaren.Facturation.Objets.ParamListeTarifs, _
                   ByVal imprimante As String, _
                    ByVal nbCopies As Integer, ByVal cat As Lordaren.Facturation.Objets.CategorieArticle)
        MyBase.New("Liste des tarifs", False, 20, New System.Drawing.Printing.Margins(40, 40, 40, 40), imprimante, nbCopies)

        ' Vérification des paramètres
        If (param Is Nothing) Then
            Throw New ArgumentNullException("param")
        End If
        If (cat Is Nothing) Then
            Throw New ArgumentNullException("cat")
        End If

        ' Initialisation des propriétés
        Me._ParamTarif = param
        Me._CatFilter = cat
    End Sub
#End Region

#Region " Gestion des données "

    ''' <summary>
    ''' Returns False, after informing the user, when no tariff exists for the date and
    ''' organisation. Otherwise it fills _DicElements and returns True, even if the filter kept
    ''' nothing. Each kept tariff gets in Tag either the message of its first failed check or an
    ''' empty string. A tariff with a mismatch is still listed, and its message is printed in red.
    ''' </summary>
    Protected Overrides Function CheckDataIsValid() As Boolean
        Dim liste As TarifArticleCollection = _
            TarifArticleCollection.Load(Me._ParamTarif.Date, Me._ParamTarif.Organisme, GallaTor.Objets.Core.TriState.UseDefault)
        If (liste Is Nothing) OrElse (liste.Count = 0) Then
            Me.PromptInfoNoElement()
            Return (False)
        Else
            ' Sorting by CodeCategorie adds the dictionary keys in category order; tariffs keep
            ' their loaded order inside each group until printing sorts them by CodeReference.
            For Each tarif As TarifArticle In TarifArticleCollection.NewInstance(liste.OrderBy(Function(ByVal t1 As TarifArticle) t1.CodeCategorie))
                ' Filtre de la catégorie
                If (Me._CatFilter.IsAllCategorieArticle) OrElse _
                    (tarif.CodeCategorie = Me._CatFilter.IdCategorie) Then
                    ' The options are read at the price date for each kept tariff; the flag goes
                    ' into a field because PrintTarifArticle needs it later.
                    Dim compta As Lordaren.InterServices.Objets.Comptabilite = Me._ParamTarif.Organisme.Comptabilite
                    Dim optCompta As Lordaren.InterServices.Objets.OptionsComptabilite = compta.GetOptions(Me._ParamTarif.Date)
                    Me._ComptaUtiliseBellemex = optCompta.UsesBellemex

                    ' Vérification des produits dans BELLEMEX (si lié)
                    If (Me._ComptaUtiliseBellemex) Then
                        ' Checks run in a fixed order, and each GoTo jumps past the Tag reset to
                        ' SUITE_VERIF, so only the first mismatch is kept.
                        If (String.IsNullOrEmpty(tarif.IdentifiantTechnique)) Then
                            tarif.Tag = "Produit non rattaché dans BELLEMEX"
                            GoTo SUITE_VERIF
                        End If
                        Dim produit As Lordaren.Bellemex.Objets.Produit = _
                            Lordaren.Bellemex.Objets.Produit.LoadIdentifiantTechnique(tarif.IdentifiantTechnique)
                        If (produit Is Nothing) Then
                            tarif.Tag = "Erreur de chargement du produit '{0}' depuis BELLEMEX".ToFormatInvariant(tarif.IdentifiantTechnique)
                            GoTo SUITE_VERIF
                        End If
                        Dim tarifProduit As Lordaren.Bellemex.Objets.TarifProduit = _
                            Lordaren.Bellemex.Objets.TarifProduit.Load(Me._ParamTarif.Date, produit)
                        If (tarifProduit Is Nothing) Then
                            tarif.Tag = "Tarification inconnue dans BELLEMEX"
                            GoTo SUITE_VERIF

                        ElseIf (tarif.MontantUnitHT.Arrondi(2) <> tarifProduit.PrixUnitaireHT.Arrondi(2)) Then
                            tarif.Tag = "Prix unitaire HT différent sur BELLEMEX ({0:C2})".ToFormat(tarifProduit.PrixUnitaireHT)
                            GoTo SUITE_VERIF

                        ElseIf (tarif.NumeroCompteAnalytique <> produit.CompteAnalytique) Then
                            ' An empty analytic account on the product gets its own message
                            ' instead of the generic difference.
                            If (String.IsNullOrEmpty(produit.CompteAnalytique)) Then
                                tarif.Tag = "Section analytique inexistante sur BELLEMEX"
                                GoTo SUITE_VERIF
                            Else
                                tarif.Tag = "Section analytique '{0}' différente sur BELLEMEX".ToFormatInvariant(produit.CompteAnalytique)
                                GoTo SUITE_VERIF
                            End If
                        End If
                    End If

                    ' Vérification des produits dans MUSE (si lié)
                    If (optCompta.EstComptabiliteMuse And compta.EstComptabiliteCAQuarelia) Then
                        Dim produit As Lordaren.ComptaMuse.Objets.ProduitMuse = _
                            Lordaren.ComptaMuse.Objets.ProduitMuse.Load(Me._ParamTarif.Organisme.Comptabilite, tarif.IdentifiantTechnique)
                        If (produit Is Nothing) Then
                            tarif.Tag = "Erreur de chargement du produit '{0}' depuis MUSE".ToFormatInvariant(tarif.IdentifiantTechnique)
                            GoTo SUITE_VERIF

                        ElseIf (tarif.Remisable) And (produit.Remisable <> "O") Then
                            tarif.Tag = "Indicateur produit remisable '{0}' différent dans MUSE".ToFormatInvariant(produit.Remisable)
                            GoTo SUITE_VERIF

                        ElseIf (tarif.NumeroCompteBudgetaire <> produit.CompteExterne) Then
                            tarif.Tag = "Compte budgétaire '{0}' différent dans MUSE".ToFormatInvariant(produit.CompteExterne)
                            GoTo SUITE_VERIF

                        ElseIf (produit.SectionAnalytique = "#ERROR-MULTIPLE#") Then
                            tarif.Tag = "Présence de {0} sections analytiques différentes dans MUSE".ToFormatInvariant(produit.SectionsAnalytiques.Count)
                            GoTo SUITE_VERIF

                        ElseIf (tarif.NumeroCompteAnalytique <> produit.SectionAnalytique) Then
                            If (String.IsNullOrEmpty(produit.SectionAnalytique)) Then
                                tarif.Tag = "Section analytique inexistante dans MUSE"
                                GoTo SUITE_VERIF
                            Else
                                tarif.Tag = "Section analytique '{0}' différente dans MUSE".ToFormatInvariant(produit.SectionAnalytique)
                                GoTo SUITE_VERIF
                            End If
                        Else
                            ' The price at the date is checked only once the remise flag, budget
                            ' account and analytic section all match.
                            Dim tarifMuse As Lordaren.ComptaMuse.Objets.TarifProduitMuse = produit.GetTarif(Me._ParamTarif.Date)
                            If (tarifMuse Is Nothing) Then
                                tarif.Tag = "Tarification inconnue dans MUSE"
                                GoTo SUITE_VERIF

                            ElseIf (tarif.MontantUnitHT.Arrondi(2) <> tarifMuse.MontantHT.Arrondi(2)) Then
                                tarif.Tag = "Prix unitaire HT différent dans MUSE ({0:C2})".ToFormat(tarifMuse.MontantHT)
                                GoTo SUITE_VERIF
                            End If
                        End If
                    End If

                    ' Reached only when every applicable check passed; an empty Tag makes the row
                    ' show its offer of service.
                    tarif.Tag = String.Empty
SUITE_VERIF:
                    ' Ajout de l'élément
                    If (Me._DicElements.ContainsKey(tarif.CodeCategorie) = False) Then
                        Dim col As TarifArticleCollection = TarifArticleCollection.NewInstance()
                        col.Add(tarif)
                        Me._DicElements.Add(tarif.CodeCategorie, col)
                    Else
                        Me._DicElements.Item(tarif.CodeCategorie).Add(tarif)
                    End If
                End If
            Next

            Return (True)
        End If
    End Function

    ''' <summary>
    ''' Simulates the page layout with the same heights the print methods use. It counts pages and
    ''' queues every element in print order, with a True marker where a page break falls. The usable
    ''' height excludes the cover header, the 30 units added after it in OnDocumentPrintPage, and
    ''' the footer.
    ''' </summary>
    Protected Overrides Function InternalCalculNombrePages(ByVal e As GallaTor.Objets.Editions.EtatPrintPageEventArgs) As Integer
        If (e Is Nothing) Then
            Throw New ArgumentNullException("e")
        End If
        Dim nbPages As Integer = 1

        Dim totalHauteur As Single = _
            e.MarginBounds.Height - _
            BaseComptabiliteEtat.HauteurEntetePageGarde - 30 - _
            Me.HauteurPiedPage
        Dim hauteur As Single = totalHauteur
        ' Categories are visited in the order CheckDataIsValid added them; the heading object
        ' comes from GetCategorieArticle so its id and label can be printed.
        For Each paire As KeyValuePair(Of String, TarifArticleCollection) In Me._DicElements
            Dim cat As CategorieArticle = _
                CategorieArticle.GetCategorieArticle(Me._ParamTarif.Organisme, paire.Key)

            ' Catégorie
            hauteur -= _HLigneCat
            ' A heading moves to a new page unless one tariff row still fits under it. With 90
            ' units left, 90 − 33 = 57 and 57 − 65 < 0, so the page breaks and the new page starts
            ' at totalHauteur − 33.
            If (hauteur - _HLigneArt) < 0 Then
                hauteur = totalHauteur - _HLigneCat
                nbPages += 1

                ' Gestion d'une nouvelle page sur une catégorie
                Me._Elements.Enqueue(True)
            End If
            ' An empty Tag marks an original heading; PrintCategorie prints Tag text only on
            ' continuation copies.
            cat.Tag = String.Empty
            Me._Elements.Enqueue(cat)

            ' Rows inside a category print in CodeReference order.
            For Each tarif As Lordaren.Facturation.Objets.TarifArticle In paire.Value.OrderBy(Function(ByVal t2 As TarifArticle) t2.CodeReference)
                hauteur -= _HLigneArt
                If (hauteur < 0) Then
                    ' The new page holds a repeated heading plus this row. With totalHauteur =
                    ' 500, the heading leaves 467 and seven rows bring it to 12. The eighth row
                    ' gives −53, so the page breaks and hauteur becomes 500 − 33 − 65 = 402.
                    hauteur = totalHauteur - _HLigneCat - _HLigneArt
                    Me._Elements.Enqueue(True)
                    nbPages += 1

                    ' A copy is queued so the original heading keeps its empty Tag, while the
                    ' repeat reads "Suite de la page" with the previous page number.
                    Dim catCopy As CategorieArticle = cat.Copy()
                    catCopy.Tag = "Suite de la page {0}".ToFormatInvariant(nbPages - 1)
                    Me._Elements.Enqueue(catCopy)
                End If
                Me._Elements.Enqueue(tarif)
            Next
        Next

        ' At least 1, even when no category was kept.
        Return (nbPages)
    End Function

    ''' <summary>
    ''' Nothing is done at print start.
    ''' </summary>
    Protected Overrides Sub OnDocumentBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
    End Sub

    ''' <summary>
    ''' Page settings are left unchanged.
    ''' </summary>
    Protected Overrides Sub OnDocumentQueryPageSettings(ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
    End Sub

    ''' <summary>
    ''' Prints one page: the cover header, then queued elements until a True marker asks for another
    ''' page or the queue empties and ends the document. Every page ends with the footer and the
    ''' legend of the N and (*) markers.
    ''' </summary>
    Protected Overrides Sub OnDocumentPrintPage(ByVal e As GallaTor.Objets.Editions.EtatPrintPageEventArgs)
        If (e Is Nothing) Then
            Throw New ArgumentNullException("e")
        End If

        ' Entête
        Dim yPos As Single = Me.PrintEntetePageGarde( _
            0, "Liste des tarifs au {0}.".ToFormatInvariant(Me._ParamTarif.Date.ToShortDateString), True, Nothing, Me._ParamTarif.Organisme, e)
        ' Matches the 30 units subtracted in InternalCalculNombrePages.
        yPos += 30

        While (Me._Elements.Count > 0)
            Dim el As Object = Me._Elements.Dequeue
            ' The marker is consumed here, so the next page starts with the element queued after
            ' it: a heading or its continuation copy.
            If (TypeOf el Is Boolean) Then
                e.HasMorePages = True
                GoTo IMPRIMER_BAS_DE_PAGE

            ElseIf (TypeOf el Is CategorieArticle) Then
                yPos = Me.PrintCategorie(yPos, CType(el, CategorieArticle), e)
            ElseIf (TypeOf el Is TarifArticle) Then
                yPos = Me.PrintTarifArticle(yPos, CType(el, TarifArticle), e)
            Else
                ' Only the three element kinds queued by InternalCalculNombrePages are expected.
                Throw New InvalidOperationException("Le type d'un élément de la collection d'objets à imprimer de cette édition n'est pas géré.")
            End If
        End While
        ' Reached only when the queue is empty, which makes this the last page.
        e.HasMorePages = False

IMPRIMER_BAS_DE_PAGE:
        Me.PrintBasDePage(e)
        ' Legend box 215 wide, centred horizontally at the bottom of the margins and
        ' HauteurPiedPage high; its four cells take 15 + 85 + 15 + 100 = 215 units.
        Me.DrawCurvedRectangle(Pens.Black, New RectangleF((e.MarginBounds.Width - 215) / 2, e.MarginBounds.Height - Me.HauteurPiedPage, 215, Me.HauteurPiedPage), 5)
        Using fontNouveau As New Font("Arial", 6, FontStyle.Italic, GraphicsUnit.Point), _
            fontTexte As New Font("Arial", 8, FontStyle.Italic, GraphicsUnit.Point)
            Me.DrawString("N", fontNouveau, Brushes.Black, New RectangleF((e.MarginBounds.Width - 215) / 2, e.MarginBounds.Height - Me.HauteurPiedPage, 15, Me.HauteurPiedPage), Me.TxtAlignTopRight)
            Me.DrawString("= Nouveau tarif", fontTexte, Brushes.Black, New RectangleF((e.MarginBounds.Width - 215) / 2 + 15, e.MarginBounds.Height - Me.HauteurPiedPage, 85, Me.HauteurPiedPage), Me.TxtAlignMiddleLeft)
            Me.DrawString("(*)", fontNouveau, Brushes.Black, New RectangleF((e.MarginBounds.Width - 215) / 2 + 100, e.MarginBounds.Height - Me.HauteurPiedPage, 15, Me.HauteurPiedPage), Me.TxtAlignTopRight)
            Me.DrawString("= Montant modifié", fontTexte, Brushes.Black, New RectangleF((e.MarginBounds.Width - 215) / 2 + 115, e.MarginBounds.Height - Me.HauteurPiedPage, 100, Me.HauteurPiedPage), Me.TxtAlignMiddleLeft)
        End Using
    End Sub

    ''' <summary>
    ''' Nothing is done at print end.
    ''' </summary>
    Protected Overrides Sub OnDocumentEndPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
    End Sub

#End Region

#Region " Impression "
    ''' <summary>
    ''' Imprime une catégorie d'article.
    ''' </summary>
    Private Function PrintCategorie( _
                    ByVal yPos As Single, _
                    ByVal cat As Lordaren.Facturation.Objets.CategorieArticle, _
                    ByVal e As GallaTor.Objets.Editions.EtatPrintPageEventArgs) As Single
        ' Ignore volontairement la marge de reliure
        Dim totalWidth As Single = e.MarginBounds.Width

        ' - Cadre global des données d'en-tête
        Dim imgRect As New RectangleF(0, yPos, 60, 30)
        ' Rounded 60 × 30 frame around the category id, drawn as corner arcs and edges; the bottom
        ' edge runs to the full margin width to underline the heading.
        Me.DrawArc(Pens.Black, New RectangleF(imgRect.X, imgRect.Y, 12, 12), 180, 90)
        Me.DrawArc(Pens.Black, New RectangleF(imgRect.X + imgRect.Width - 12, imgRect.Y, 12, 12), 270, 90)
        Me.DrawArc(Pens.Black, New RectangleF(imgRect.X + imgRect.Width, imgRect.Y + imgRect.Height - 12, 12, 12), 90, 90)
        Me.DrawArc(Pens.Black, New RectangleF(imgRect.X, imgRect.Y + imgRect.Height - 12, 12, 12), 90, 90)
        Me.DrawLine(Pens.Black, imgRect.X + 6, imgRect.Y, imgRect.X + imgRect.Width - 6, imgRect.Y)
        Me.DrawLine(Pens.Black, imgRect.X + imgRect.Width, imgRect.Y + 6, imgRect.X + imgRect.Width, imgRect.Y + imgRect.Height - 6)
        Me.DrawLine(Pens.Black, imgRect.X + 6, imgRect.Y + imgRect.Height, totalWidth, imgRect.Y + imgRect.Height)
        Me.DrawLine(Pens.Black, imgRect.X, imgRect.Y + 6, imgRect.X, imgRect.Y + imgRect.Height - 6)

        ' Id catégorie
        Using fontCategorie As New Font("Arial", 10, FontStyle.Italic, GraphicsUnit.Point), _
            fontIntitule As New Font("Arial", 14, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point), _
            fontLibCat As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)
            ' The id is centred in the same 60 × 30 box as the frame.
            Me.DrawString( _
                cat.IdCategorie, fontLibCat, Brushes.Black, _
                New RectangleF(0, yPos, 60, 30), _
                Me.TxtAlignMiddleCenter)

            ' The label and the optional Tag share one band starting at x = 65: the label is
            ' left-aligned and the continuation text right-aligned.
            Me.DrawString( _
                cat.LibelleCategorie, fontIntitule, Brushes.Black, _
                New RectangleF(_HLigneArt, yPos, e.MarginBounds.Width - 65, 30), _
                Me.TxtAlignMiddleLeft)

            If (String.IsNullOrEmpty(cat.Tag.ToString) = False) Then
                Me.DrawString( _
                    cat.Tag.ToString(), fontCategorie, Brushes.Black, _
                    New RectangleF(_HLigneArt, yPos, e.MarginBounds.Width - 65, 30), _
                    Me.TxtAlignMiddleRight)
            End If
        End Using

        ' The next row uses this flag to omit its separator; the return advances by _HLigneCat, as
        ' pagination assumed.
        Me._LastWasCategorie = True
        Return (yPos + _HLigneCat)
    End Function

    ''' <summary>
    ''' Imprime un article de catégorie.
    ''' </summary>
    Private Function PrintTarifArticle( _
                    ByVal yPos As Single, _
                    ByVal tar As Lordaren.Facturation.Objets.TarifArticle, _
                    ByVal e As GallaTor.Objets.Editions.EtatPrintPageEventArgs) As Single
        ' Ignore volontairement la marge de reliure
        Dim totalWidth As Single = e.MarginBounds.Width

        ' Draws one row in three 20-unit bands. The first holds the code, label and price. The
        ' second holds the remise flag, budget account, analytic section and VAT rate. The third
        ' holds the billing rhythm with either the offer of service or the red Tag message.
        Using fontIdTech As New Font("Arial", 8, FontStyle.Italic, GraphicsUnit.Point), _
            fontNormal As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point), _
            fontBold As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point), _
            fontMontant As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point), _
            fontTarJur As New Font("Arial", 6, FontStyle.Bold, GraphicsUnit.Point), _
            fontNew As New Font("Arial", 6, FontStyle.Italic, GraphicsUnit.Point)

            ' Filet rectangulaire
            If (Me._LastWasCategorie = False) Then
                ' Separator 3 units above the row, drawn only between two rows.
                Me.DrawLine(Pens.Black, 0, yPos - 3, totalWidth, yPos - 3)
            End If

            Dim xInc As Integer = 1
            ' Calcul de la hauteur
            Dim tag As String
            ' A null Tag is treated as empty, so the offer of service is printed.
            If (tar.Tag Is Nothing) Then
                tag = String.Empty
            Else
                tag = tar.Tag.ToString()
            End If
            ' Without BELLEMEX the identifier lines are not printed, so the code box spans 3 × 20 =
            ' 60 units. xInc also scales the "N" offset.
            If (Me._ComptaUtiliseBellemex = False) Then
                xInc = 3
            End If

            ' Catégorie + reference
            Me.DrawString(tar.CodeCatRefComplet, fontBold, Brushes.Black, _
                New RectangleF(20, yPos, 130, 20 * xInc), _
                Me.TxtAlignMiddleLeft)
            ' The N marker is placed 3 units right of the measured code text and raised by 3 ×
            ' xInc.
            If (tar.EstPremierDansCategorie) Then
                ' N
                Dim sizeCodeCat As SizeF = Me.MeasureString(tar.CodeCatRefComplet, fontBold)
                Me.DrawString( _
                    "N", fontNew, Brushes.Black, _
                    New RectangleF(23 + sizeCodeCat.Width, yPos - (3 * xInc), 130, 20 * xInc), _
                    Me.TxtAlignMiddleLeft)
            End If

            ' The identifier and external code lines fill the second and third bands under the
            ' code.
            If (Me._ComptaUtiliseBellemex) Then
                ' Id Tech
                Me.DrawString(tar.IdentifiantTechnique, fontIdTech, Brushes.Blue, _
                    New RectangleF(20, yPos + 20, 130, 20), _
                    Me.TxtAlignMiddleLeft)

                Me.DrawString(tar.Reference.CodeExterne, fontNew, Brushes.Green, _
                    New RectangleF(20, yPos + 40, 130, 20), _
                    Me.TxtAlignMiddleLeft)
            End If

            ' Libellé et montant unitaire HT
            Me.DrawString("Libellé :", fontNormal, Brushes.Black, _
                New RectangleF(150, yPos, 50, 20), _
                Me.TxtAlignMiddleLeft)

            Me.DrawString(tar.Libelle, fontBold, Brushes.Black, _
                New RectangleF(200, yPos, e.MarginBounds.Width - 200 - 220, 20), _
                Me.TxtAlignMiddleLeft)

            Me.DrawString("Montant unitaire HT :", fontNormal, Brushes.Black, _
                New RectangleF(totalWidth - 220, yPos, 120, 20), _
                Me.TxtAlignMiddleRight)
            ' Amounts use three decimals for organisation "ALSVO" and two for any other.
            If (Me._ParamTarif.Organisme.IdOrganisme = "ALSVO") Then
                Me.DrawString(tar.MontantUnitHT.ToCurrencyString(3), fontMontant, Brushes.Black, _
                    New RectangleF(totalWidth - 100, yPos, 88, 20), _
                    Me.TxtAlignMiddleRight)
            Else
                Me.DrawString(tar.MontantUnitHT.ToCurrencyString(2), fontMontant, Brushes.Black, _
                    New RectangleF(totalWidth - 100, yPos, 88, 20), _
                    Me.TxtAlignMiddleRight)
            End If
            ' (*) is printed only on rows that do not already carry the N marker.
            If (tar.EstNouveauMontant) AndAlso (tar.EstPremierDansCategorie = False) Then
                Me.DrawString("(*)", fontNew, Brushes.Black, _
                    New RectangleF(totalWidth - 12, yPos - (3), 12, 20), _
                    Me.TxtAlignMiddleLeft)
            End If

            ' Remisabilité et compte budgétaire
            Me.DrawString("Remisable :", fontNormal, Brushes.Black, _
                New RectangleF(150, yPos + 20, 70, 20), _
                Me.TxtAlignMiddleLeft)
            If (tar.Remisable) Then
                Me.DrawString("OUI", fontBold, Brushes.Black, _
                    New RectangleF(220, yPos + 20, 30, 20), _
                    Me.TxtAlignMiddleLeft)
            Else
                Me.DrawString("NON", fontBold, Brushes.Black, _
                    New RectangleF(220, yPos + 20, 30, 20), _
                    Me.TxtAlignMiddleLeft)
            End If

            Me.DrawString("Compte budgétaire :", fontNormal, Brushes.Black, _
                New RectangleF(250, yPos + 20, 120, 20), _
                Me.TxtAlignMiddleRight)
            Me.DrawString(tar.NumeroCompteBudgetaire, fontBold, Brushes.Black, _
                New RectangleF(370, yPos + 20, 50, 20), _
                Me.TxtAlignMiddleLeft)

            ' Section analytique
            Me.DrawString("Section analytique :", fontNormal, Brushes.Black, _
                New RectangleF(420, yPos + 20, 110, 20), _
                Me.TxtAlignMiddleRight)
            Me.DrawString(tar.NumeroCompteAnalytique, fontBold, Brushes.Black, _
                New RectangleF(530, yPos + 20, totalWidth - 530 - 90, 20), _
                Me.TxtAlignMiddleLeft)

            ' Taux de TVA
            Me.DrawString("Tva :", fontNormal, Brushes.Black, _
                New RectangleF(totalWidth - 90, yPos + 20, 40, 20), _
                Me.TxtAlignMiddleRight)
            Me.DrawString(tar.TauxTva.ToPourcentString(2), fontBold, Brushes.Black, _
                New RectangleF(totalWidth - 50, yPos + 20, 50, 20), _
                Me.TxtAlignMiddleLeft)

            ' Rythme de facturation et offre de service
            Me.DrawString("Rythme de fact. :", fontNormal, Brushes.Black, _
                New RectangleF(150, yPos + 40, 100, 20), _
                Me.TxtAlignMiddleLeft)
            Me.DrawString(tar.RythmeFacturationLibelle, fontBold, Brushes.Black, _
                New RectangleF(250, yPos + 40, 100, 20), _
                Me.TxtAlignMiddleLeft)

            ' The mismatch message replaces the offer-of-service field in the third band.
            If (String.IsNullOrEmpty(tag)) Then
                ' Offre de service
                Me.DrawString("Offre de service :", fontNormal, Brushes.Black, _
                    New RectangleF(350, yPos + 40, 100, 20), _
                    Me.TxtAlignMiddleLeft)
                Me.DrawString(tar.Reference.OffreServiceIntitule, fontTarJur, Brushes.Black, _
                    New RectangleF(450, yPos + 40, totalWidth - 450, 20), _
                    Me.TxtAlignMiddleLeft)
            Else
                Me.DrawString(tag, fontNormal, Brushes.Red, _
                    New RectangleF(350, yPos + 40, totalWidth - 350, 20), _
                    Me.TxtAlignMiddleLeft)
            End If
        End Using

        ' The next row draws its separator; the return advances by _HLigneArt, the height
        ' pagination used.
        Me._LastWasCategorie = False
        Return (yPos + _HLigneArt)
    End Function
#End Region

End Class
End Namespace
