' Prints a Bordereau and the invoices it groups. First come portrait cover pages, which hold a
' general-information block, an accounting allocation table and the list of tariffs. Then come
' landscape pages, with one table row block for each invoice, its articles and the amount paid.
' CheckDataIsValid must return True first, because it fills the sorted invoices, the allocations
' and the tariffs that pagination and printing read. OnDocumentPrintPage prints cover pages while
' tariffs remain and detail pages after that. _TarifsOffset and _FactureOffset carry progress
' between pages and are reset in OnDocumentBeginPrint. Once the last tariff is printed,
' _IsPrintingDetail makes OnDocumentQueryPageSettings turn the later pages landscape.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Text
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Editions.Etats.BaseComptabiliteEtat

Namespace Editions.Etats
Public NotInheritable Class BordereauEtat
    Inherits BaseComptabiliteEtat

#Region " MEMBERS "

    ' Données à imprimer
    Private ReadOnly _Bordereau As Bordereau
    ''' <summary>
    ''' Accounting options in force on the Bordereau's issue date; they decide the Muse-only rows
    ''' and columns and the GDS-only N° Remise.
    ''' </summary>
    Private ReadOnly _OptionsCompta As OptionsComptabilite

    ''' <summary>
    ''' Sort code that, when not empty, replaces the Bordereau's own ModeTri in CheckDataIsValid.
    ''' </summary>
    Private ReadOnly _TriForce As String
    ''' <summary>
    ''' When True, only the cover pages are printed and the landscape invoice table is skipped.
    ''' </summary>
    Private ReadOnly _OnlyPageDeGarde As Boolean

    ' Gestion pages paysages
    Private _IsPrintingDetail As Boolean
    ''' <summary>
    ''' _IsPrintingDetail (above) turns the following pages landscape once the last tariff is
    ''' printed; _FactureOffset is the index of the next invoice to draw and carries over from one
    ''' PrintPage call to the next.
    ''' </summary>
    Private _FactureOffset As Integer

    ''' <summary>
    ''' Index of the next tariff to print; PrintTarifications returns the updated value, and cover
    ''' pages keep coming while it is below the tariff count.
    ''' </summary>
    Private _TarifsOffset As Integer

    ''' <summary>
    ''' These three are filled by CheckDataIsValid, so it must have returned True before pagination
    ''' or printing uses them.
    ''' </summary>
    Private _Factures As FactureCollection
    Private _Imputations As BilanImputationComptaDictionary
    Private _Tarifications As List(Of TarifArticleForStats)

    ' Caractéristiques page paysage
    Private Const _MaxLigneParPagePaysage As Integer = 25
    ''' <summary>
    ''' Height of the top band of a detail page, also reused as the 50-point offset between the top
    ''' of the general block and its frame.
    ''' </summary>
    Private Const _HEntetePagePaysage As Single = 50.0!
    ''' <summary>
    ''' Height of the general block above the allocation table: 140 points, or 230 with Muse
    ''' accounting, whose three extra 30-point rows add 90.
    ''' </summary>
    Private ReadOnly _HCaractGeneralSansTableau As Single
    ''' <summary>
    ''' Height of one table row; each invoice takes a whole number of these, as given by
    ''' CalculateNbLignesForCotisation.
    ''' </summary>
    Private Const _HLigne As Single = 27.0!

#End Region

#Region " .Ctor "

    ''' <summary>
    ''' The shorter overloads pass an empty sort code, so the Bordereau's own sort applies, and
    ''' print the full document, not only the cover.
    ''' </summary>
    Public Sub New(bordereau As Bordereau, imprimante As String, nbCopies As Int32)
        Me.New(bordereau, imprimante, nbCopies, String.Empty, False)
    End Sub
    Public Sub New(bordereau As Bordereau, imprimante As String, nbCopies As Int32, triForce As String)
        Me.New(bordereau, imprimante, nbCopies, triForce, False)
    End Sub

    Public Sub New(bordereau As Bordereau, imprimante As String, nbCopies As Int32, triForce As String, bOnlyPageGarde As Boolean)
        MyBase.New("Bordereau", False, 20.0!, New Margins(40, 40, 40, 40), imprimante, nbCopies)

        ' Checked before the options lookup below, which reads the Bordereau.
        If bordereau Is Nothing Then Throw New ArgumentNullException("bordereau")

        _Bordereau = bordereau
        ' Options are looked up once, for the issue date, and drive the layout for the whole print
        ' run.
        _OptionsCompta = _Bordereau.Comptabilite.GetOptions(_Bordereau.DateEmission)
        _TriForce = triForce
        _OnlyPageDeGarde = bOnlyPageGarde

        _HCaractGeneralSansTableau = If(_OptionsCompta.EstComptabiliteMuse, 140 + 90, 140)

    End Sub

#End Region

#Region " CheckDataIsValid "

    Protected Overrides Function CheckDataIsValid() As Boolean

        ' An empty Bordereau prompts the user and returns False before any data is loaded.
        If _Bordereau Is Nothing OrElse _Bordereau.Factures.Count = 0 Then
            MyBase.PromptInfoNoElement()
            Return False
        End If

        ' Récupération des données à imprimer
        ' -----------------------------------
        _Factures = FactureCollection.NewInstance()
        ' C'est soit l'option d'impression soit ce qui a été utilisé pour la création du bordereau qui prime
        Dim sTri As String = _Bordereau.ModeTri
        ' A non-empty forced sort wins over the mode recorded at creation; an empty or Nothing
        ' value keeps ModeTri.
        If Not String.IsNullOrEmpty(_TriForce) Then
            sTri = _TriForce
        End If
        ' C sorts by tiers number, O by Bellemex code and V by validation date; any other value,
        ' Nothing included, sorts by order number. The order chosen here is the order of the
        ' detail rows.
        Select Case sTri
            Case "C"
                _Factures.Fill(True, False, From f In _Bordereau.Factures Order By f.NumeroTiers)
            Case "O"
                _Factures.Fill(True, False, From f In _Bordereau.Factures Order By f.CodeBellemex)
            Case "V"
                _Factures.Fill(True, False, From f In _Bordereau.Factures Order By f.DateValidationBordereau)
            Case Else
                _Factures.Fill(True, False, From f In _Bordereau.Factures Order By f.NumeroOrdre)
        End Select

        ' Allocations and tariffs come from the filled collection, so they match the invoices
        ' printed; the tariffs go into a list so _TarifsOffset can index them.
        _Imputations = _Factures.ImputationsComptables
        _Tarifications = New List(Of TarifArticleForStats)(_Factures.Tarifications.Values)
        ' Each tariff is bound to this Bordereau before the cover pages print it.
        For Each statTarif As TarifArticleForStats In _Tarifications
            statTarif.InitializePieceComptable(_Bordereau)
        Next

        Return True

    End Function

#End Region

#Region " Pagination "

    ' V2
    Protected Overrides Function InternalCalculNombrePages(e As EtatPrintPageEventArgs) As Int32
        ' Adds the cover page count to the detail page count, or returns the cover count alone in
        ' cover-only mode. The first cover page holds fewer tariffs because of the general block;
        ' later ones lose only header, warning, gap, tariff title and footer.
        If e Is Nothing Then Throw New ArgumentNullException("e")

        Dim nbPages As Int32 = 1

        ' Mirrors the first cover page layout: header, the 30-point gap, the frame's top offset,
        ' the general block, the allocation table, the 10-point frame margin, a gap and the
        ' footer. Keep it in step with PrintPageDeGarde. The 35 is the tariff title (30) and the
        ' frame's inner 10, less the 5 of separator that a page's first tariff does not have. The
        ' old-tariff warning adds 60 below the header of every cover page.
        Dim hAvertissement As Single = HauteurAvertissementAnciensTarifs(_Tarifications)
        Dim hPremierePage As Single = HauteurEntetePageGarde _
                                    + hAvertissement _
                                    + 30.0! _
                                    + _HEntetePagePaysage _
                                    + _HCaractGeneralSansTableau _
                                    + GetHauteurTableauImputationComptables(_Imputations) _
                                    + 10.0! _
                                    + 20.0! _
                                    + 35.0! _
                                    + Me.HauteurPiedPage
        ' Whole tariff rows that fit under the first page's fixed content; zero or less if that
        ' content already fills the page, in which case every tariff counts as spilling over.
        Dim nbTarifsPremiere As Int32 = CInt(Math.Floor((e.MarginBounds.Height - hPremierePage) / GetHauteurTarification(TarificationPrintMode.Bordereau)))
        Dim nbTarifsParPage As Int32 = CInt(Math.Floor((e.MarginBounds.Height - HauteurEntetePageGarde - hAvertissement - 30.0! - 35.0! - Me.HauteurPiedPage) / GetHauteurTarification(TarificationPrintMode.Bordereau)))
        Dim nbPagesSuppTarifs As Int32
        ' Example: with 10 tariffs, 4 fitting on the first page and 5 per later page, resteTarifs
        ' is 6, 6 Mod 5 is 1, so 1 + 1 + 1 = 3 cover pages; with 9 tariffs it is 1 + 5 \ 5 = 2; if
        ' all fit, 1.
        If _Tarifications.Count <= nbTarifsPremiere Then
            nbPagesSuppTarifs = 1
        Else
            Dim resteTarifs As Int32 = _Tarifications.Count - nbTarifsPremiere
            If resteTarifs Mod nbTarifsParPage = 0 Then
                nbPagesSuppTarifs = 1 + resteTarifs \ nbTarifsParPage
            Else
                nbPagesSuppTarifs = 1 + resteTarifs \ nbTarifsParPage + 1
            End If
        End If

        ' Detail pages are landscape, so the portrait margin width gives their usable height with
        ' the equal 40-point margins, less the top band and the column header row.
        Dim width As Single = e.MarginBounds.Width - _HEntetePagePaysage - _HLigne
        Dim reste As Single = width
        ' Invoices are packed in order; one that does not fit opens a new page that starts with
        ' its height already used. nbPages starts at 1 for the first detail page, even with no
        ' invoices.
        For Each fact As Facture In _Factures
            Dim hFact As Single = CalculateNbLignesForCotisation(fact) * _HLigne
            If hFact <= reste Then
                reste -= hFact
            Else
                reste = width - hFact
                nbPages += 1
            End If
        Next

        ' In cover-only mode the detail pages counted above are dropped.
        Return If(_OnlyPageDeGarde, nbPagesSuppTarifs, nbPagesSuppTarifs + nbPages)
    End Function

    ''' <summary>
    ''' Rows an invoice takes in the detail table: two articles per row, rounded up, never fewer
    ''' than two; Nothing gives 0. Example: 5 articles give 5 \ 2 + 5 Mod 2 = 3 rows; 1 article
    ''' gives 1, raised to 2.
    ''' </summary>
    Private Shared Function CalculateNbLignesForCotisation(fact As Facture) As Int32
        Dim iNbLignes As Int32 = 0

        If fact IsNot Nothing Then
            iNbLignes = fact.Articles.Count \ 2 + (fact.Articles.Count Mod 2)

            ' The floor of two rows leaves room for the 52-point address cell and the two-line
            ' Muse herd cell.
            If iNbLignes < 2 Then
                iNbLignes = 2
            End If
        End If

        Return iNbLignes
    End Function

#End Region

#Region " Printing "

    ''' <summary>
    ''' Runs at the start of each print run, so printing the same object again restarts from the
    ''' first cover page in portrait.
    ''' </summary>
    Protected Overrides Sub OnDocumentBeginPrint(e As PrintEventArgs)
        _IsPrintingDetail = False
        _FactureOffset = 0
        _TarifsOffset = 0
    End Sub

    Protected Overrides Sub OnDocumentQueryPageSettings(e As QueryPageSettingsEventArgs)
        If e Is Nothing Then
            Throw New ArgumentNullException("e")
        Else
            ' Applied before each page: cover pages stay portrait, and every page requested after
            ' the last tariff is printed is landscape.
            e.PageSettings.Landscape = _IsPrintingDetail
        End If
    End Sub

    Protected Overrides Sub OnDocumentPrintPage(e As EtatPrintPageEventArgs)
        If e Is Nothing Then Throw New NullReferenceException("e")

        ' In cover-only mode each call prints a cover page; PrintPageDeGarde always asks for
        ' another page, so HasMorePages is cleared here once the tariffs run out.
        If _OnlyPageDeGarde Then

            Me.PrintPageDeGarde(e)
            ' Vérification de la fin de l'impression
            If _TarifsOffset >= _Tarifications.Count Then
                e.HasMorePages = False
                Return
            End If
            Return
        End If

        ' Impression de la page de garde
        If _TarifsOffset < _Tarifications.Count Then
            ' Cover pages come first, as long as tariffs remain; after that every call prints a
            ' detail page.
            Me.PrintPageDeGarde(e)
            Return
        End If

        Me.PrintPageDetail(e)
    End Sub

    ''' <summary>
    ''' Nothing to release: every font is created and disposed inside the drawing method that uses
    ''' it.
    ''' </summary>
    Protected Overrides Sub OnDocumentEndPrint(e As PrintEventArgs)
    End Sub

#End Region

#Region " Printing page de garde "

    ''' <summary>
    ''' Draws one portrait cover page: common header, optional test banner, the general block on the
    ''' first cover page only, then as many tariffs as fit and the footer.
    ''' </summary>
    Private Sub PrintPageDeGarde(e As EtatPrintPageEventArgs)

        Dim yPos As Single = 0
        Dim width As Single = e.MarginBounds.Width

        ' Impression de l'entête de la page
        Using policeEntete As New Font("Arial", 28, FontStyle.Bold, GraphicsUnit.Point)
            yPos = MyBase.PrintEntetePageGarde(0.0!,
                                               "Bordereau n° {0}".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet),
                                               "- {0} -".ToFormatInvariant(_Bordereau.LibelleTypeCotisation),
                                               _Bordereau.AnneeComptable,
                                               _Tarifications,
                                               _Bordereau.Organisme,
                                               e)

            ' Partial Bordereaux are marked as a test sample; the banner sits at a fixed 150
            ' points from the top, whatever yPos the header returned.
            If _Bordereau.ModeCreationBordereau = ModeBordereau.Partiel Then
                MyBase.DrawString("!!! ECHANTILLON DE TEST !!!", policeEntete, Brushes.Black, New RectangleF(0, 150.0!, width, _HEntetePagePaysage), Me.TxtAlignMiddleCenter)
            End If
        End Using

        ' This 30-point gap matches the 30.0! in InternalCalculNombrePages; change both together.
        yPos += 30.0!

        ' Impression du cartouche de données générales
        If _TarifsOffset = 0 Then
            ' Only the first cover page, while no tariff has been printed, gets the general block
            ' and allocation table; later cover pages go straight to the tariffs.
            yPos = PrintPageDeGarde_CaractGenerale(yPos, e)

            yPos += 20.0!
        End If

        ' Impression du tableau des tarifs
        _TarifsOffset = PrintTarifications(TarificationPrintMode.Bordereau, yPos, _TarifsOffset, _Tarifications, _Bordereau.AnneeComptable, e)

        MyBase.PrintBasDePage(e)

        ' PrintTarifications has returned the index of the first tariff that did not fit, which
        ' the next cover page resumes from; once past the last one the next page is a detail page
        ' and turns landscape.
        If _TarifsOffset >= _Tarifications.Count Then
            ' print page de garde terminé
            _IsPrintingDetail = True
        End If

        ' Always requests another page; OnDocumentPrintPage clears this in cover-only mode, and
        ' otherwise the detail pages end the document.
        e.HasMorePages = True
    End Sub

    ''' <summary>
    ''' Draws the general block from yPos and returns the y just below its rounded frame; the fixed
    ''' row positions here must add up to _HCaractGeneralSansTableau.
    ''' </summary>
    Private Function PrintPageDeGarde_CaractGenerale(yPos As Single, e As EtatPrintPageEventArgs) As Single
        Dim width As Single = e.MarginBounds.Width
        Dim yPosInitial As Single = yPos
        Using policeTitre As New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Point), _
                policePreTitre As New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Point), _
                policeLabelInfo As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point), _
                policeValeur As New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point), _
                polLabBd As New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Point), _
                polValBd As New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Point)

            yPos += 20.0!
            MyBase.DrawString("Caractéristiques générales :", policeTitre, Brushes.Black, New RectangleF(0, yPos, width, 30), MyBase.TxtAlignMiddleLeft)
            ' 1ere ligne : .Type de pièce .Présentation factures
            yPos += 30.0!
            ' Rows start 10 points below the title and are 30 high. Without Muse, four rows run
            ' from yPosInitial + 60 to + 180, ten points above the allocation table at yPosInitial
            ' + 50 + 140.
            Dim ypos1 As Single = yPos + 10
            If _OptionsCompta.EstComptabiliteMuse Then
                ' Objet de la pièce type et spécialité
                MyBase.DrawString("Objet de la pièce type :", policeLabelInfo, Brushes.Black, New RectangleF(10, ypos1, 200, 30), MyBase.TxtAlignMiddleLeft)
                MyBase.DrawString(_Bordereau.LibelleTypeCotisation, policeValeur, Brushes.Black, New RectangleF(210, ypos1, width - 210 - 220, 30), MyBase.TxtAlignMiddleLeft)

                ' Présentation de la pièce type
                ypos1 += 30.0!
                MyBase.DrawString("Présentation de la pièce type :", policeLabelInfo, Brushes.Black, New RectangleF(10, ypos1, 260, 30), MyBase.TxtAlignMiddleLeft)
                If _Bordereau.HasCvo Then
                    MyBase.DrawString("Avec mentions spéciales CVO et ATM", polLabBd, Brushes.OrangeRed, New RectangleF(270, ypos1, width - 270, 30), MyBase.TxtAlignMiddleLeft)
                Else
                    MyBase.DrawString("Sans mentions particulières", polValBd, Brushes.Black, New RectangleF(270, ypos1, width - 270, 30), MyBase.TxtAlignMiddleLeft)
                End If
                ypos1 += 30.0!
            End If

            ' Type de paiement et N° Remise
            MyBase.DrawString("Type de paiement :", policeLabelInfo, Brushes.Black, New RectangleF(10, ypos1, 190, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString(_Bordereau.LibelleTypeBordereau, policeValeur, Brushes.Black, New RectangleF(200, ypos1, 200, 30), MyBase.TxtAlignMiddleLeft)
            ' The N° Remise pair appears only with GDS accounting.
            If _OptionsCompta.EstComptabiliteGDS Then
                MyBase.DrawString("N° Remise :", policeLabelInfo, Brushes.Black, New RectangleF(400, ypos1, 110, 30), MyBase.TxtAlignMiddleLeft)
                MyBase.DrawString(_Bordereau.NumeroRemise, policeValeur, Brushes.Black, New RectangleF(510, ypos1, 140, 30), MyBase.TxtAlignMiddleLeft)
            End If

            ' Dates
            ypos1 += 30.0!
            MyBase.DrawString("Date de constitution :", policeLabelInfo, Brushes.Black, New RectangleF(10, ypos1, 190, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString(_Bordereau.DateEmission.ToShortDateString(), policeValeur, Brushes.Black, New RectangleF(200, ypos1, 200, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString("Date de validation :", policeLabelInfo, Brushes.Black, New RectangleF(400, ypos1, 200, 30), MyBase.TxtAlignMiddleLeft)
            ' Without validation, NON VALIDE in orange red replaces the date.
            If _Bordereau.HasValidation Then
                MyBase.DrawString(_Bordereau.DateValidation.ToShortDateString(), policeValeur, Brushes.Black, New RectangleF(600, ypos1, width - 600, 30), MyBase.TxtAlignMiddleLeft)
            Else
                MyBase.DrawString("NON VALIDE", policeValeur, Brushes.OrangeRed, New RectangleF(600, ypos1, width - 600, 30), MyBase.TxtAlignMiddleLeft)
            End If
            ypos1 += 30.0!
            If _OptionsCompta.EstComptabiliteMuse Then
                ' Tarification exceptionnelle
                MyBase.DrawString("Tarification exceptionnelle :", policeLabelInfo, Brushes.Black, New RectangleF(10, ypos1, 240, 30), MyBase.TxtAlignMiddleLeft)
                ' These three boxes show fixed values (NON, 4, OUI), not data from the Bordereau.
                MyBase.FillRectangle(Brushes.Gray, 250, ypos1, 55, 30)
                MyBase.DrawRectangle(Pens.Black, 250, ypos1, 55, 30)
                MyBase.DrawString("NON", policePreTitre, Brushes.White, New RectangleF(250, ypos1, 55, 30), MyBase.TxtAlignMiddleCenter)

                ' Présentation de la facture
                MyBase.DrawString("Présentation fact. :", policeLabelInfo, Brushes.Black, New RectangleF(310, ypos1, 170, 30), MyBase.TxtAlignMiddleLeft)
                MyBase.FillRectangle(Brushes.Gray, 480, ypos1, 30, 30)
                MyBase.DrawRectangle(Pens.Black, 480, ypos1, 30, 30)
                MyBase.DrawString("4", policePreTitre, Brushes.White, New RectangleF(480, ypos1, 30, 30), MyBase.TxtAlignMiddleCenter)

                ' Rupture par n° d'exploitation
                MyBase.DrawString("Rupture n° exploit. :", policeLabelInfo, Brushes.Black, New RectangleF(520, ypos1, 170, 30), MyBase.TxtAlignMiddleLeft)
                MyBase.FillRectangle(Brushes.Gray, 690, ypos1, 55, 30)
                MyBase.DrawRectangle(Pens.Black, 690, ypos1, 55, 30)
                MyBase.DrawString("OUI", policePreTitre, Brushes.White, New RectangleF(690, ypos1, 55, 30), MyBase.TxtAlignMiddleCenter)
                ypos1 += 30.0!
            End If

            ' Nb. Factures et Somme payée
            MyBase.DrawString("Nb. cotisations :", policeLabelInfo, Brushes.Black, New RectangleF(10, ypos1, 150, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString(_Bordereau.Factures.Count.ToNumberString(), policeValeur, Brushes.Black, New RectangleF(160, ypos1, 70, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString("Somme totale payée :", policeLabelInfo, Brushes.Black, New RectangleF(230, ypos1, 200, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString(_Bordereau.MontantTotal.ToCurrencyString(2), policeValeur, Brushes.Black, New RectangleF(430, ypos1, 120, 30), MyBase.TxtAlignMiddleLeft)

            ' Ligne pour :
            ' .Total HT
            ' .Total TVA
            ' .Total TTC
            ypos1 += 30.0!
            MyBase.DrawString("Total H.T :", policeLabelInfo, Brushes.Black, New RectangleF(10, ypos1, 100, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString(_Bordereau.TotalHT.ToCurrencyString(2), policeValeur, Brushes.Black, New RectangleF(110, ypos1, 120, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString("Total T.V.A :", policeLabelInfo, Brushes.Black, New RectangleF(230, ypos1, 110, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString(_Bordereau.TotalTva.ToCurrencyString(2), policeValeur, Brushes.Black, New RectangleF(340, ypos1, 120, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString("Total T.T.C :", policeLabelInfo, Brushes.Black, New RectangleF(460, ypos1, 110, 30), MyBase.TxtAlignMiddleLeft)
            MyBase.DrawString(_Bordereau.TotalTtc.ToCurrencyString(2), policeValeur, Brushes.Black, New RectangleF(570, ypos1, width - 570, 30), MyBase.TxtAlignMiddleLeft)
        End Using
        ' yPos jumps by the fixed block height rather than following ypos1, so the constant must
        ' match the rows drawn above.
        yPos += _HCaractGeneralSansTableau

        ' Impression du tableau des imputations
        yPos = PrintTableauImputationComptables(yPos, _Imputations, e)

        ' Bordure extérieure pour les informations du page de garde
        yPos += 10.0!
        ' The frame starts _HEntetePagePaysage (20 gap plus 30 title) below yPosInitial, just
        ' under the title. It encloses the rows, the allocation table and the 10-point margin,
        ' with corners of radius 20.
        MyBase.DrawCurvedRectangle(Pens.Black, New RectangleF(0, yPosInitial + _HEntetePagePaysage, width, yPos - yPosInitial - _HEntetePagePaysage), 20)

        Return yPos
    End Function
#End Region

#Region " Printing page detail "
    ''' <summary>
    ''' Draws one landscape page of the invoice table, starting at _FactureOffset and moving it past
    ''' each invoice drawn.
    ''' </summary>
    Private Sub PrintPageDetail(e As EtatPrintPageEventArgs)
        Dim yPos As Single = 0.0!
        Dim width As Single = e.MarginBounds.Width

        ' Impression de l'entête de la page
        Using policeTitreBordereau As New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point), _
                policeSousTitreBordereau As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point), _
                policeInfoBordereau As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)

            ' Title and subtitle share the same 45-point box, one aligned to its top, the other to
            ' its bottom.
            MyBase.DrawString("Bordereau n° {0}".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet), policeTitreBordereau, Brushes.Black, New RectangleF(0, 0, width, 45), MyBase.TxtAlignTopCenter)
            MyBase.DrawString("- {0} -".ToFormatInvariant(_Bordereau.LibelleTypeCotisation), policeSousTitreBordereau, Brushes.Black, New RectangleF(0, 0, width, 45), MyBase.TxtAlignBottomCenter)

            ' Infos complémentaires
            Dim sb As New StringBuilder()
            sb.Append("Mode de paiement : ").Append(Me._Bordereau.LibelleTypeBordereau).AppendLine()
            sb.Append("Date de constitution : ").Append(Me._Bordereau.DateEmission.ToShortDateString()).AppendLine()
            ' Payment type and issue date are stacked in the top-right corner of the 50-point
            ' band.
            MyBase.DrawString(sb.ToString(), policeInfoBordereau, Brushes.Black, New RectangleF(0, 0, e.MarginBounds.Width, _HEntetePagePaysage), MyBase.TxtAlignTopRight)
        End Using

        yPos += _HEntetePagePaysage

        ' Impression de la ligne d'entête du tableau des factures
        ' =======================================================
        PrintFacture(e, Nothing, yPos)
        ' The header row is drawn at _HEntetePagePaysage whatever yPos holds; invoices start one
        ' row below it.
        yPos += _HLigne

        ' Impression des factures
        Dim nbLigneTotaleImpr As Int32 = 1
        ' nbLigneTotaleImpr starts at 1 for the header row. With 2-row invoices, 12 fit (1 + 24 =
        ' 25); the 13th would make 27, so it waits for the next page.
        For i As Int32 = _FactureOffset To _Factures.Count - 1
            Dim fact As Facture = _Factures(i)
            Dim nbLignesObligato As Int32 = CalculateNbLignesForCotisation(fact)
            ' An invoice is never split across pages. Unless it is the first on the page, the page
            ' stops before the one that would pass the limit, and _FactureOffset keeps it for the next page.
            If i > _FactureOffset AndAlso nbLigneTotaleImpr + nbLignesObligato > _MaxLigneParPagePaysage Then
                Exit For
            End If

            PrintFacture(e, fact, yPos)

            yPos += _HLigne * nbLignesObligato
            nbLigneTotaleImpr += nbLignesObligato
            _FactureOffset += 1
        Next

        MyBase.PrintBasDePage(e)

        ' HasMorePages is only raised here; once all invoices are printed it is left untouched.
        If _Factures.Count > _FactureOffset Then
            e.HasMorePages = True
        End If
    End Sub

    ''' <summary>
    ''' With fact Nothing, draws the column header row; otherwise draws one invoice over its rows
    ''' from yPos. Columns: 0–32 number, 32–112 herd, 112–332 breeder, 332–1022 articles, 1022 to
    ''' the margin width the amount paid.
    ''' </summary>
    Private Sub PrintFacture(ByRef e As EtatPrintPageEventArgs, fact As Facture, yPos As Single)
        Using policeEntete As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point), _
                policeValeur As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
            If fact Is Nothing Then
                ' Dessin de l'entête du tableau
                MyBase.FillRectangle(Brushes.LightGray, New RectangleF(0, _HEntetePagePaysage, e.MarginBounds.Width, _HLigne))
                MyBase.DrawLine(Pens.Black, 0, _HEntetePagePaysage, e.MarginBounds.Width, _HEntetePagePaysage)
                MyBase.DrawLine(Pens.Black, 0, _HEntetePagePaysage + _HLigne, e.MarginBounds.Width, _HEntetePagePaysage + _HLigne)

                MyBase.DrawLine(Pens.Black, 0, _HEntetePagePaysage, 0, _HEntetePagePaysage + _HLigne)
                MyBase.DrawLine(Pens.Black, 32, _HEntetePagePaysage, 32, _HEntetePagePaysage + _HLigne)
                MyBase.DrawLine(Pens.Black, 112, _HEntetePagePaysage, 112, _HEntetePagePaysage + _HLigne)
                MyBase.DrawLine(Pens.Black, 332, _HEntetePagePaysage, 332, _HEntetePagePaysage + _HLigne)
                MyBase.DrawLine(Pens.Black, 1022, _HEntetePagePaysage, 1022, _HEntetePagePaysage + _HLigne)
                MyBase.DrawLine(Pens.Black, e.MarginBounds.Width, _HEntetePagePaysage, e.MarginBounds.Width, _HEntetePagePaysage + _HLigne)

                ' The literal 50 and 27 here equal _HEntetePagePaysage and _HLigne.
                MyBase.DrawString("N°", policeEntete, Brushes.Black, New RectangleF(0, 50, 32, 27), MyBase.TxtAlignMiddleCenter)
                If _OptionsCompta.EstComptabiliteMuse Then
                    MyBase.DrawString("N° Cheptel" & Environment.NewLine & "N° Bellemex", policeEntete, Brushes.Black, New RectangleF(32, _HEntetePagePaysage, 80, _HLigne), MyBase.TxtAlignMiddleCenter)
                Else
                    MyBase.DrawString("N° Cheptel", policeEntete, Brushes.Black, New RectangleF(32, _HEntetePagePaysage, 80, _HLigne), MyBase.TxtAlignMiddleCenter)
                End If
                MyBase.DrawString("Eleveur", policeEntete, Brushes.Black, New RectangleF(112, _HEntetePagePaysage, 220, _HLigne), MyBase.TxtAlignMiddleCenter)
                MyBase.DrawString("Détail de la cotisation", policeEntete, Brushes.Black, New RectangleF(332, _HEntetePagePaysage, 690, _HLigne), MyBase.TxtAlignMiddleCenter)
                MyBase.DrawString("Total T.T.C" & Environment.NewLine & "payé", policeEntete, Brushes.Black, New RectangleF(1022, _HEntetePagePaysage, e.MarginBounds.Width - 1022, _HLigne), MyBase.TxtAlignMiddleCenter)

                Return
            End If

            ' Articles are joined one per line, with no newline after the last.
            Dim sbArticles As New StringBuilder()
            Dim i As Int32 = 0
            For Each oArticle As Article In fact.Articles
                If i > 0 Then
                    sbArticles.AppendLine()
                End If

                ' Articles with a zero VAT rate use the format without VAT; all others show it.
                If oArticle.TarifArticleTauxTva = 0 Then
                    sbArticles.Append(oArticle.DonneChaineArticle(TypeChaineArticle.QuantiteLibellePrixTotauxSansTva))
                Else
                    sbArticles.Append(oArticle.DonneChaineArticle(TypeChaineArticle.QuantiteLibellePrixTotauxAvecTva))
                End If
                i += 1
            Next

            Dim nbLignesObligato As Int32 = CalculateNbLignesForCotisation(fact)
            Dim yPosFact As Single = yPos
            Dim hFact As Single = nbLignesObligato * _HLigne
            ' Borders and the bottom line cover hFact only; no top line is drawn, as the previous
            ' invoice's bottom line or the header's lower line closes it.
            Dim yPosBasFact As Single = yPos + hFact

            MyBase.DrawLine(Pens.Black, 0, yPosFact, 0, yPosBasFact) ' Début
            MyBase.DrawLine(Pens.Black, 32, yPosFact, 32, yPosBasFact)
            MyBase.DrawLine(Pens.Black, 112, yPosFact, 112, yPosBasFact)
            MyBase.DrawLine(Pens.Black, 332, yPosFact, 332, yPosBasFact)
            MyBase.DrawLine(Pens.Black, 1022, yPosFact, 1022, yPosBasFact)
            MyBase.DrawLine(Pens.Black, e.MarginBounds.Width, yPosFact, e.MarginBounds.Width, yPosBasFact) ' Fin

            MyBase.DrawLine(Pens.Black, 0, yPosBasFact, e.MarginBounds.Width, yPosBasFact)

            MyBase.DrawString(fact.NumeroOrdre.ToNumberFixedString(4), policeEntete, Brushes.Black, New RectangleF(0, yPosFact + 1, 32, 26), MyBase.TxtAlignMiddleCenter)
            If _OptionsCompta.EstComptabiliteMuse Then
                ' With Muse accounting the cell spans the whole invoice height so the herd number
                ' and the Bellemex code fit on separate lines.
                MyBase.DrawString(fact.Tiers.FormattedNumeroTiers & Environment.NewLine & Environment.NewLine & fact.Tiers.CodeBellemex, policeValeur, Brushes.Black, New RectangleF(32, yPosFact + 1, 80, hFact - 1), MyBase.TxtAlignMiddleCenter)
            Else
                MyBase.DrawString(fact.Tiers.FormattedNumeroTiers, policeValeur, Brushes.Black, New RectangleF(32, yPosFact + 1, 80, 26), MyBase.TxtAlignMiddleCenter)
            End If
            MyBase.DrawString(fact.AdresseCompleteFormatted, policeValeur, Brushes.Black, New RectangleF(112, yPosFact + 1, 220, 52), MyBase.TxtAlignMiddleCenter)
            ' The articles cell spans the whole invoice height, which
            ' CalculateNbLignesForCotisation sized for two article lines per row.
            MyBase.DrawString(sbArticles.ToString(), policeValeur, Brushes.Black, New RectangleF(332, yPosFact + 1, 690, hFact - 2), MyBase.TxtAlignTopRight)
            ' The total is right-aligned in the first row, with a 2-point inset from the right
            ' edge.
            MyBase.DrawString(fact.TotalPaye.ToCurrencyString(2), policeEntete, Brushes.Black, New RectangleF(1022, yPosFact + 1, e.MarginBounds.Width - 1022 - 2, 25), MyBase.TxtAlignMiddleRight)
        End Using

    End Sub
#End Region

End Class
End Namespace
