' Prints a billing request: first one or more cover pages, then detail pages with one framed block
' per invoice. CheckDataIsValid runs before the rest and builds the working state: the invoices
' sorted by transmission mode, the accounting imputations, and the tariff lines, each tied to the
' request. InternalCalculNombrePages then estimates the page count with the same height rules the
' drawing code uses. Printing itself is driven by two offsets. They are reset in
' OnDocumentBeginPrint and carried from one page event to the next: cover pages are printed until
' every tariff line is drawn, then detail pages until every invoice is drawn. Each detail block's
' height in lines comes from CalculateNbLignesForFacture and must match the vertical steps
' PrintFacture takes.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports GallaTor.Constantes
Imports GallaTor.EntityExtensions
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Bellemex.Objets

Namespace Editions.Etats
	Public NotInheritable Class ListeDemandeFacturation
		Inherits BaseComptabiliteEtat


		' Variables
		Private ReadOnly _DemFact As DemandeFacturation
		''' <summary>
		''' Invoices in print order, rebuilt by each CheckDataIsValid call; the detail pages read
		''' them by index through _FactureOffset.
		''' </summary>
		Private _Factures As FactureCollection
		''' <summary>
		''' Accounting imputations shown in the table under the general characteristics; only the
		''' first cover page draws it, and the page count includes its height only once.
		''' </summary>
		Private _Imputations As BilanImputationComptaDictionary
		''' <summary>
		''' Tariff lines copied into a list so cover pages can resume by index through
		''' _TarifsOffset.
		''' </summary>
		Private _Tarifications As List(Of TarifArticleForStats)
		''' <summary>
		''' Transmission mode that chooses the invoice sort order: "P" by total including tax, "M"
		''' and "O" by Bellemex code; any other value makes CheckDataIsValid throw.
		''' </summary>
		Private ReadOnly _ModeTransmission As String

		' Variables d'état
		Private _FactureOffset As Integer
		''' <summary>
		''' Index of the next tariff line to print. While it is below the tariff count, each page
		''' event prints a cover page.
		''' </summary>
		Private _TarifsOffset As Integer
		''' <summary>
		''' When set, the page count and HasMorePages stop after the cover pages.
		''' </summary>
		Private ReadOnly _OnlyPageDeGarde As Boolean
		' ReSharper disable InconsistentNaming
		Private Const _HEntetePage As Single = 50.0F
		''' <summary>
		''' Base row height: every invoice block height is a whole number of these rows.
		''' </summary>
		Private Const _HLigne As Single = 30.0F
		''' <summary>
		''' Fixed height of the general characteristics block without the imputation table; its rows
		''' are placed at offsets up to +160 plus one row, which adds up to 190.
		''' </summary>
		Private Const _HCaractGeneralSansTableau As Single = 190.0F
		' ReSharper restore InconsistentNaming
		' Fin Variables


		' Constructeurs
		Public Sub New(demFact As DemandeFacturation, imprimante As String, nbCopies As Integer, bOnlyPageGarde As Boolean)
			' Both constructors pass the same title, margins of 40 on each side, printer and copy
			' count; they differ only in the transmission mode.
			MyBase.New("Demande de facturation", False, 20, New Margins(40, 40, 40, 40), imprimante, nbCopies)

			_DemFact = demFact
			' Without an explicit mode the paper order applies: ascending total including tax,
			' then tiers number.
			_ModeTransmission = "P"
			_OnlyPageDeGarde = bOnlyPageGarde
		End Sub
		''' <summary>
		''' The mode given here is only checked in CheckDataIsValid, so an unsupported value fails
		''' at print preparation rather than at construction.
		''' </summary>
		Public Sub New(demFact As DemandeFacturation, imprimante As String, nbCopies As Integer, modeTransmission As String, bOnlyPageGarde As Boolean)
			MyBase.New("Demande de facturation", False, 20, New Margins(40, 40, 40, 40), imprimante, nbCopies)

			_DemFact = demFact
			_ModeTransmission = modeTransmission
			_OnlyPageDeGarde = bOnlyPageGarde
		End Sub
		' Fin Constructeurs


		Protected Overrides Function CheckDataIsValid() As Boolean
			' A missing request or one without invoices tells the user there is nothing to print
			' and stops before any state is built.
			If _DemFact Is Nothing OrElse _DemFact.Factures.Count = 0 Then
				PromptInfoNoElement()
				Return False
			End If

			' A fresh collection on each check, so running the check again does not add the
			' invoices twice.
			_Factures = FactureCollection.NewInstance

			Select Case _ModeTransmission
				Case "M", "O" ' Monetiques OU Bellemex
					' Electronic and Bellemex transmissions are ordered by the client's Bellemex
					' code.
					_Factures.Fill(True, False, _DemFact.Factures.OrderBy(Function(f) f.Tiers.CodeBellemex))
				Case "P" ' Papier
					' Paper invoices are sorted by total including tax in ascending order; ties
					' are ordered by tiers number.
					_Factures.Fill(True, False, _DemFact.Factures.Select(Function(fact) fact).OrderBy(Function(fact) fact.Net.Ttc).ThenBy(Function(fact) fact.NumeroTiers))
				Case Else
					Throw New NotSupportedException("Le mode de transmission '{0}' n'est pas pris en charge.".ToFormatInvariant(_ModeTransmission))
			End Select

			_Imputations = _DemFact.ImputationsComptables
			' The tariff values are copied into a list so they keep a stable index order while
			' printing resumes across pages.
			_Tarifications = New List(Of TarifArticleForStats)(_DemFact.Tarifications.Values)
			For Each tarifStat As TarifArticleForStats In _Tarifications
				' Each tariff line is initialised against this request before the page count or
				' the cover pages use it.
				tarifStat.InitializePieceComptable(_DemFact)
			Next

			Return True
		End Function
		Protected Overrides Function InternalCalculNombrePages(e As EtatPrintPageEventArgs) As Integer
			If e Is Nothing Then
				Throw New ArgumentNullException(NameOf(e))
			End If

			' The counters start at one: there is at least one cover page and one detail page,
			' even when the lists would fit in less.
			Dim nbPagesGarde As Integer = 1
			Dim nbPagesDetail As Integer = 1

			' Fixed height of the first cover page without its tariff lines. It mirrors the blocks
			' drawn by PrintPageDeGarde, so keep the two in step when the cover layout changes. After
			' the gap of 20, the tariff title (30) and the frame's inner 10, less the 10 of separator
			' that a page's first tariff does not have, take 30. The old-tariff warning adds 60 below
			' the header of every cover page.
			Dim hAvertissement As Single = HauteurAvertissementAnciensTarifs(_Tarifications)
			Dim hauteurRestantePageGarde As Single = HauteurEntetePageGarde + hAvertissement + _HLigne + _HEntetePage + _HCaractGeneralSansTableau + GetHauteurTableauImputationComptables(_Imputations) + 10.0F + 20.0F + _HLigne + HauteurPiedPage
			' Tariff lines that fit on the first cover page once the fixed blocks are removed. For
			' example, with a usable height of 1000, fixed blocks of 700 and a tariff height of
			' 40, floor(300 / 40) = 7.
			Dim nbLignesTarifMaxPageGarde As Integer = CInt(Math.Floor((e.MarginBounds.Height - hauteurRestantePageGarde) / GetHauteurTarification(TarificationPrintMode.Facturation)))
			' Later cover pages carry only the header, the warning, one row, the tariff title and
			' the footer, so more tariff lines fit on them than on the first page.
			Dim nbLignesTarifMaxPages As Integer = CInt(Math.Floor((e.MarginBounds.Height - HauteurEntetePageGarde - hAvertissement - _HLigne - 30.0F - HauteurPiedPage) / GetHauteurTarification(TarificationPrintMode.Facturation)))

			' Calcul du nombre de pages pour les tarifs n'ayant pas été imprimés sur la page de garde
			If _Tarifications.Count <= nbLignesTarifMaxPageGarde Then
				nbPagesGarde = 1
			Else
				Dim nbTarifsRestants As Integer = _Tarifications.Count - nbLignesTarifMaxPageGarde
				' Rounds the remaining lines up to whole pages. For example, 20 tariffs with 7 on
				' the first page and 15 per later page leave 13, and 13 Mod 15 <> 0 gives 0 + 1
				' extra page, so 2 cover pages.
				If nbTarifsRestants Mod nbLignesTarifMaxPages = 0 Then
					nbPagesGarde += nbTarifsRestants \ nbLignesTarifMaxPages
				Else
					nbPagesGarde += nbTarifsRestants \ nbLignesTarifMaxPages + 1
				End If
			End If

			Dim yRestant, yMaxFacture As Single
			' Height available for invoices on a detail page; PrintPageDetail starts from the same
			' value, so the count and the real page breaks agree.
			yMaxFacture = e.MarginBounds.Height - _HEntetePage - HauteurPiedPage
			yRestant = yMaxFacture
			For Each fact As Facture In _Factures
				' The totals are computed here, before any detail page reads the invoice's amounts
				' and VAT groups.
				fact.RecalculTotaux() ' Pour eviter de recalculer sans arrêt dans CalculateFactureHeight

				Dim hFact As Single = CalculateNbLignesForFacture(fact) * _HLigne

				' Simulates PrintPageDetail's breaks. With 950 available and invoices of 600 and
				' 450: 350 is left after the first, the second no longer fits, so a new page
				' starts with 950 - 450 = 500 left and the detail count becomes 2.
				If hFact <= yRestant Then
					yRestant -= hFact
				Else
					' The invoice that does not fit opens the new page, so its own height is taken
					' from the fresh page.
					yRestant = yMaxFacture - hFact
					nbPagesDetail += 1
				End If
			Next

			' Detail pages are counted but left out when only the cover pages are requested.
			Return If(_OnlyPageDeGarde, nbPagesGarde, nbPagesGarde + nbPagesDetail)
		End Function
		Protected Overrides Sub OnDocumentBeginPrint(e As Printing.PrintEventArgs)
			' Reset at the start of every print run so a reprint or preview begins again from the
			' first tariff line and the first invoice.
			_FactureOffset = 0
			_TarifsOffset = 0
		End Sub
		Protected Overrides Sub OnDocumentQueryPageSettings(e As Printing.QueryPageSettingsEventArgs)
		End Sub
		Protected Overrides Sub OnDocumentPrintPage(e As EtatPrintPageEventArgs)
			If e Is Nothing Then
				Throw New NullReferenceException(NameOf(e))
			End If

			' When the tariff list is empty, no cover page is drawn and the first page is already
			' a detail page.
			If _TarifsOffset < _Tarifications.Count Then
				PrintPageDeGarde(e)
			Else
				PrintPageDetail(e)
			End If
		End Sub
		Protected Overrides Sub OnDocumentEndPrint(e As Printing.PrintEventArgs)
		End Sub
		''' <summary>
		''' Returns an invoice block's height in base rows, mirroring PrintFacture: 3 for the
		''' header, one per article plus the table header, 1 for the two 15-unit gaps, and the VAT
		''' area. For example, 4 articles and one VAT group give 3 + 5 + 1 + 3 = 12 rows, or 360
		''' units. A Nothing invoice counts as 0.
		''' </summary>
		Private Shared Function CalculateNbLignesForFacture(fact As Facture) As Integer
			Dim hFact As Integer = 0

			If fact IsNot Nothing Then
				If fact.GroupesTva Is Nothing Then
					' The VAT groups are needed for the count below, so the totals are computed
					' when they have not been built yet.
					fact.RecalculTotaux()
				End If

				hFact += 3
				hFact += fact.NombreArticles + 1
				hFact += 1
				' Up to two VAT groups take 3 rows because the totals box beside them is always 90
				' tall; beyond that, one header row plus one row per group.
				hFact += If(fact.GroupesTva.Count <= 2, 3, 1 + fact.GroupesTva.Count)
			End If


			Return hFact
		End Function

		' Méthodes PageDeGarde
		Private Sub PrintPageDeGarde(e As EtatPrintPageEventArgs)
			Dim yPos As Single = 0.0F

			Dim pageWidth As Single = e.MarginBounds.Width

			' Each supported invoice type only changes the subtitle of the cover header; the
			' returned y is where the page content starts.
			Select Case _DemFact.TypeFacture
				Case "F"
					yPos = PrintEntetePageGarde(0.0F, "Demande de facturation n° {0}".ToFormatInvariant(_DemFact.LibelleNumeroDemandeComplet), "- Edition de titres -", _DemFact.Annee, _Tarifications, _DemFact.Organisme, e)
				Case "P"
					yPos = PrintEntetePageGarde(0.0F, "Demande de facturation n° {0}".ToFormatInvariant(_DemFact.LibelleNumeroDemandeComplet), "- Prélèvement automatique -", _DemFact.Annee, _Tarifications, _DemFact.Organisme, e)
				Case "O"
					yPos = PrintEntetePageGarde(0.0F, "Demande de facturation n° {0}".ToFormatInvariant(_DemFact.LibelleNumeroDemandeComplet), "- Commande BELLEMEX -", _DemFact.Annee, _Tarifications, _DemFact.Organisme, e)
				Case Else
					Throw New NotSupportedException("Le type de facture '{0}' n'est pas pris en charge.".ToFormatInvariant(_DemFact.TypeFacture))
			End Select

			Using fontWarning As Font = New Font("Arial", 28, FontStyle.Bold, GraphicsUnit.Point)
				If _DemFact.TypeDemandeFacturation = ModeDemandeFacturation.Partielle Then
					' A partial request is marked as a test sample on every cover page, drawn at a
					' fixed position over the header area.
					DrawString("!!! ECHANTILLON DE TEST !!!", fontWarning, Brushes.Black, New RectangleF(0, 150.0F, pageWidth, _HEntetePage), TxtAlignMiddleCenter)
				End If
			End Using

			yPos += _HLigne

			' Only the first cover page, with nothing printed yet, carries the general
			' characteristics and the imputation table; this matches the page count, which
			' reserves their height on the first page only.
			If _TarifsOffset = 0 Then
				yPos = PrintPageDeGarde_CaractGenerale(yPos, e)
				yPos += 20.0F
			End If

			' PrintTarifications returns the index of the first tariff line it could not fit,
			' which becomes the next page's starting point.
			_TarifsOffset = PrintTarifications(TarificationPrintMode.Facturation, yPos, _TarifsOffset, _Tarifications, _DemFact.Annee, e)

			PrintBasDePage(e)

			' With cover-only printing, the document stops once every tariff line is printed.
			' Otherwise, the next page is either another cover page or the first detail page.
			e.HasMorePages = Not _OnlyPageDeGarde OrElse _TarifsOffset < _Tarifications.Count
		End Sub
		''' <summary>
		''' Draws the general characteristics block at fixed offsets below yPos, then the imputation
		''' table, inside one frame, and returns the y under the frame.
		''' </summary>
		Private Function PrintPageDeGarde_CaractGenerale(yPos As Single, e As EtatPrintPageEventArgs) As Single
			Dim pageWidth As Single = CSng(e.MarginBounds.Width)

			' The starting y is kept so the frame can be drawn around everything once its height
			' is known.
			Dim yStartRect As Single = yPos

			Using fontNormal As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point),
				fontNormalBold As Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
				Using fontImportant As Font = New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Point)
					Using fontTitle2 As Font = New Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Point)
						Using fontLibelleObjet As Font = New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Point)
							Using fontHeader As Font = New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Point)
								yPos += 20.0F

								DrawString("Caractéristiques générales :", fontHeader, Brushes.Black, New RectangleF(0, yPos, pageWidth, _HLigne), TxtAlignMiddleLeft)

								DrawString("Dt. valid. :", fontNormalBold, Brushes.Black, New RectangleF(pageWidth - 220.0F, yPos, 100.0F, _HLigne), TxtAlignMiddleLeft)
								Dim dateValid As Date
								' The printed validation date is capped at the last day of the
								' financial year. A request validated after year end shows that
								' last day instead.
								If _DemFact.DateValidation > _DemFact.Annee.DernierJour Then
									dateValid = _DemFact.Annee.DernierJour
									DrawString(dateValid.ToShortDateString(), fontNormal, Brushes.Black, New RectangleF(pageWidth - 120.0F, yPos, 120.0F, _HLigne), TxtAlignMiddleLeft)
								Else
									dateValid = _DemFact.DateValidation
									DrawString(dateValid.ToShortDateString(), fontNormal, Brushes.Black, New RectangleF(pageWidth - 120.0F, yPos, 120.0F, _HLigne), TxtAlignMiddleLeft)
								End If

								yPos += _HLigne
								DrawString("Objet de la pièce type :", fontNormalBold, Brushes.Black, New RectangleF(10.0F, yPos + 10, 200.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString(_DemFact.LibelleObjet, fontLibelleObjet, Brushes.Black, New RectangleF(210.0F, yPos + 10, pageWidth - 210.0F, _HLigne), TxtAlignMiddleLeft)

								DrawString("Présentation de la pièce type :", fontNormalBold, Brushes.Black, New RectangleF(10.0F, yPos + 40, 260.0F, _HLigne), TxtAlignMiddleLeft)
								If _DemFact.HasCvo Then
									DrawString("Avec mentions spéciales CVO et ATM", fontTitle2, Brushes.OrangeRed, New RectangleF(270.0F, yPos + 40, pageWidth - 270.0F, _HLigne), TxtAlignMiddleLeft)
								Else
									DrawString("Sans mentions particulières", fontLibelleObjet, Brushes.Black, New RectangleF(270.0F, yPos + 40, pageWidth - 270.0F, _HLigne), TxtAlignMiddleLeft)
								End If

								DrawString("Type de facturation :", fontNormalBold, Brushes.Black, New RectangleF(10.0F, yPos + 70, _HCaractGeneralSansTableau, _HLigne), TxtAlignMiddleLeft)
								' Types "F" and "P" also draw the settings row at +130 through
								' PrintReglagesMuse; "O" shows the same label but leaves that row
								' empty.
								Select Case _DemFact.TypeFacture
									Case "F"
										DrawString("Edition de titres", fontNormal, Brushes.Black, New RectangleF(200.0F, yPos + 70, 230.0F, _HLigne), TxtAlignMiddleLeft)
										PrintReglagesMuse(yPos)
									Case "P"
										DrawString("Prélèvement automatique", fontNormal, Brushes.Black, New RectangleF(200.0F, yPos + 70, 230.0F, _HLigne), TxtAlignMiddleLeft)
										DrawString("Date d'échange :", fontNormalBold, Brushes.Black, New RectangleF(430, yPos + 70, 170.0F, _HLigne), TxtAlignMiddleLeft)
										' Direct debit requests add the exchange and settlement
										' dates in the right column of the +70 and +100 rows.
										dateValid = _DemFact.DateEcheance
										DrawString(dateValid.ToShortDateString(), fontImportant, Brushes.Black, New RectangleF(600.0F, yPos + 70, pageWidth - 600.0F, _HLigne), TxtAlignMiddleLeft)
										DrawString("Date de règlement :", fontNormalBold, Brushes.Black, New RectangleF(430, yPos + 100, 170.0F, _HLigne), TxtAlignMiddleLeft)
										dateValid = _DemFact.DateReglement
										DrawString(dateValid.ToShortDateString(), fontImportant, Brushes.Black, New RectangleF(600.0F, yPos + 100, pageWidth - 600.0F, _HLigne), TxtAlignMiddleLeft)

										PrintReglagesMuse(yPos)
									Case "O"
										DrawString("Edition de titres", fontNormal, Brushes.Black, New RectangleF(200.0F, yPos + 70, 230.0F, _HLigne), TxtAlignMiddleLeft)
									Case Else
										Throw New NotSupportedException("Le type de facture '{0}' n'est pas pris en charge.".ToFormatInvariant(_DemFact.TypeFacture))
								End Select
								DrawString("Nb. factures :", fontNormalBold, Brushes.Black, New RectangleF(10.0F, yPos + 100, 120.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString(_DemFact.NombreFactures.ToNumberString, fontNormal, Brushes.Black, New RectangleF(130.0F, yPos + 100, 60.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString("Nb. tiers :", fontNormalBold, Brushes.Black, New RectangleF(_HCaractGeneralSansTableau, yPos + 100, 90.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString(_DemFact.NombreTiers.ToNumberString, fontNormal, Brushes.Black, New RectangleF(280.0F, yPos + 100, 60.0F, _HLigne), TxtAlignMiddleLeft)

								DrawString("Total H.T :", fontNormalBold, Brushes.Black, New RectangleF(10.0F, yPos + 160, 100.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString(_DemFact.TotalHT.ToCurrencyString, fontNormal, Brushes.Black, New RectangleF(110.0F, yPos + 160, 120.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString("Total T.V.A :", fontNormalBold, Brushes.Black, New RectangleF(230.0F, yPos + 160, 110.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString(_DemFact.TotalTva.ToCurrencyString, fontNormal, Brushes.Black, New RectangleF(340.0F, yPos + 160, 120.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString("Total T.T.C :", fontNormalBold, Brushes.Black, New RectangleF(460.0F, yPos + 160, 110.0F, _HLigne), TxtAlignMiddleLeft)
								DrawString(_DemFact.TotalTtc.ToCurrencyString, fontNormal, Brushes.Black, New RectangleF(570.0F, yPos + 160, pageWidth - 570.0F, _HLigne), TxtAlignMiddleLeft)
							End Using
						End Using
					End Using
				End Using
			End Using

			' The block height is a constant, so anything added to it must stay within those 190
			' units, or the page count above will be wrong.
			yPos += _HCaractGeneralSansTableau

			yPos = PrintTableauImputationComptables(yPos, _Imputations, e)

			yPos += 10

			' The frame starts one title row below the block start, leaving the "Caractéristiques
			' générales" heading outside it; its height runs down to the 10-unit margin after the
			' table.
			DrawCurvedRectangle(Pens.Black, New RectangleF(0, yStartRect + _HEntetePage, pageWidth, yPos - yStartRect - _HEntetePage), 20)

			Return yPos
		End Function
		''' <summary>
		''' Draws the +130 row of the general characteristics: whether exceptional pricing applies
		''' and how invoices are grouped, each value as white text on a grey box.
		''' </summary>
		Private Sub PrintReglagesMuse(yPos As Single)
			Using fontTitleSmall As Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point),
				fontImportantBis As Font = New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Point)
				DrawString("Tarification exceptionnelle :", fontTitleSmall, Brushes.Black, New RectangleF(10.0F, yPos + 130, 240.0F, _HLigne), TxtAlignMiddleLeft)
				FillRectangle(Brushes.Gray, 250, yPos + 130, 55, _HLigne)
				DrawRectangle(Pens.Black, 250, yPos + 130, 55, _HLigne)
				' Exceptional pricing shows "NON" only when the request's maximum invoice discount
				' rate is zero.
				If _DemFact.TauxRemiseMaximumFactures = 0 Then
					DrawString("NON", fontImportantBis, Brushes.White, New RectangleF(250, yPos + 130, 55, _HLigne), TxtAlignMiddleCenter)
				Else
					DrawString("OUI", fontImportantBis, Brushes.White, New RectangleF(250, yPos + 130, 55, _HLigne), TxtAlignMiddleCenter)
				End If
				' Grouping mode "CHEP" shows presentation 4 with the operation number break on;
				' every other mode shows 2 and off.
				Select Case _DemFact.ModeRegroupementFactures
					Case "CHEP"
						DrawString("Présentation fact. :", fontTitleSmall, Brushes.Black, New RectangleF(310.0F, yPos + 130, 170.0F, _HLigne), TxtAlignMiddleLeft)
						FillRectangle(Brushes.Gray, 480, yPos + 130, _HLigne, _HLigne)
						DrawRectangle(Pens.Black, 480, yPos + 130, _HLigne, _HLigne)
						DrawString("4", fontImportantBis, Brushes.White, New RectangleF(480, yPos + 130, _HLigne, _HLigne), TxtAlignMiddleCenter)
						DrawString("Rupture n° exploit. :", fontTitleSmall, Brushes.Black, New RectangleF(520.0F, yPos + 130, 170.0F, _HLigne), TxtAlignMiddleLeft)
						FillRectangle(Brushes.Gray, 690, yPos + 130, 55, _HLigne)
						DrawRectangle(Pens.Black, 690, yPos + 130, 55, _HLigne)
						DrawString("OUI", fontImportantBis, Brushes.White, New RectangleF(690, yPos + 130, 55, _HLigne), TxtAlignMiddleCenter)
					Case Else
						DrawString("Présentation fact. :", fontTitleSmall, Brushes.Black, New RectangleF(310, yPos + 130, 170, _HLigne), TxtAlignMiddleLeft)
						FillRectangle(Brushes.Gray, 480, yPos + 130, _HLigne, _HLigne)
						DrawRectangle(Pens.Black, 480, yPos + 130, _HLigne, _HLigne)
						DrawString("2", fontImportantBis, Brushes.White, New RectangleF(480, yPos + 130, _HLigne, _HLigne), TxtAlignMiddleCenter)
						DrawString("Rupture n° exploit. :", fontTitleSmall, Brushes.Black, New RectangleF(520, yPos + 130, 170, _HLigne), TxtAlignMiddleLeft)
						FillRectangle(Brushes.Gray, 690, yPos + 130, 55, _HLigne)
						DrawRectangle(Pens.Black, 690, yPos + 130, 55, _HLigne)
						DrawString("NON", fontImportantBis, Brushes.White, New RectangleF(690, yPos + 130, 55, _HLigne), TxtAlignMiddleCenter)
				End Select

			End Using
		End Sub
		' Fin Méthodes PageDeGarde


		' Méthodes PageDétail
		Private Sub PrintPageDetail(e As EtatPrintPageEventArgs)
			Dim yPos As Single = 0.0F

			PrintEntete(e)

			yPos += _HEntetePage

			Dim hFact As Single

			' Starts from the same available height as the count in InternalCalculNombrePages.
			Dim yRestant As Single = e.MarginBounds.Height - _HEntetePage - HauteurPiedPage

			' Invoices are printed from the saved offset until one no longer fits, except the first
			' of a page, which is always drawn. The offset only advances for invoices actually drawn.
			For i As Integer = _FactureOffset To _Factures.Count - 1
				Dim fact As Facture = _Factures(i)

				hFact = CalculateNbLignesForFacture(fact) * _HLigne

				yRestant -= hFact
				If yRestant < 0 AndAlso i > _FactureOffset Then
					Exit For
				End If

				' The address is loaded for each invoice as it is printed; PrintFacture writes an
				' error message in its place when it gets Nothing.
				Dim ent As EntrepriseBellemex = EntrepriseBellemex.LoadCodeBellemex(fact.Tiers.CodeBellemex)
				PrintFacture(e, fact, ent, yPos)
				yPos += hFact
				_FactureOffset += 1
			Next

			PrintBasDePage(e)

			' HasMorePages is set only while invoices remain; otherwise it is left as it is, and
			' the print run ends.
			If _Factures.Count > _FactureOffset Then
				e.HasMorePages = True
			End If
		End Sub
		Private Sub PrintEntete(ByRef e As EtatPrintPageEventArgs)
			Dim pageWidth As Single = CSng(e.MarginBounds.Width)

			Using fontTitleSmall As Font = New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point),
				fontHeader2 As Font = New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point),
				fontWarning As Font = New Font("Arial", 28, FontStyle.Bold, GraphicsUnit.Point)
				' The header band is 6 units shorter than _HEntetePage, leaving a gap before the
				' first invoice block.
				Dim rect As New RectangleF(0, 0, pageWidth, _HEntetePage - 6)

				FillRectangle(Brushes.LightGray, rect)
				DrawRectangle(Pens.Black, rect.Left, rect.Top, rect.Width, rect.Height)

				' Only complete requests get the numbered title and the subtitle for their type;
				' any other kind gets the test sample banner.
				If _DemFact.TypeDemandeFacturation = ModeDemandeFacturation.Complete Then
					Dim title As String = "Demande de facturation n° {0} - Exercice {1}".ToFormatInvariant(_DemFact.LibelleNumeroDemandeComplet, _DemFact.Annee.Notation4Chiffres)
					DrawString(title, fontHeader2, Brushes.Black, New RectangleF(0, 0, pageWidth, 45), TxtAlignTopCenter)
					Select Case _DemFact.TypeFacture
						Case "F"
							title = "- Edition de titres -"
						Case "P"
							title = "- Prélèvement automatique -"
						Case "O"
							title = "- Edition de titres depuis une commande BELLEMEX -"
						Case Else
							Throw New NotSupportedException("Le type de facture '{0}' n'est pas pris en charge.".ToFormatInvariant(_DemFact.TypeFacture))
					End Select
					DrawString(title, fontTitleSmall, Brushes.Black, New RectangleF(0, 0, pageWidth, 45), TxtAlignBottomCenter)
				Else
					DrawString("!!! ECHANTILLON DE TEST !!!", fontWarning, Brushes.Black, New RectangleF(0, 0, pageWidth, 45), TxtAlignMiddleCenter)
				End If
			End Using
		End Sub
		''' <summary>
		''' Draws one framed invoice block starting at yPos. Its vertical steps (90 for the header,
		''' the article table, the 15-unit gaps and the VAT area) must stay in step with
		''' CalculateNbLignesForFacture, because that count decides the page breaks.
		''' </summary>
		Private Sub PrintFacture(ByRef e As EtatPrintPageEventArgs, fact As Facture, ent As EntrepriseBellemex, yPos As Single)
			' The block's top is kept for the side borders, which can only be drawn once the
			' bottom is known.
			Dim yPosInit As Single = yPos

			Using fontArial10 As Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point),
				fontArial10G As Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point),
				fontArial10GI As Font = New Font("Arial", 10, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point),
				fontArial9GI As Font = New Font("Arial", 9, FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point),
				fontArial13G As Font = New Font("Arial", 13, FontStyle.Bold, GraphicsUnit.Point),
				fontArial6G As Font = New Font("Arial", 7, FontStyle.Bold, GraphicsUnit.Point)

				' The top edge is a double rule one unit thick each, 6 units below the block
				' start; the bottom mirrors it.
				DrawLine(Pens.Black, 0, yPos + 6, e.MarginBounds.Width, yPos + 6)
				DrawLine(Pens.Black, 0, yPos + 7, e.MarginBounds.Width, yPos + 7)

				' The E.D.E number is printed only for cheptel tiers; the Bellemex code is always
				' printed on the second row.
				If fact.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
					DrawString("N° E.D.E : ", fontArial10, Brushes.Black, New RectangleF(10, yPos + 4, 85, _HLigne), TxtAlignMiddleRight)
					DrawString(fact.Tiers.FormattedNumeroTiers, fontArial10G, Brushes.Black, New RectangleF(95, yPos + 4, 125, _HLigne), TxtAlignMiddleLeft)
				End If
				DrawString("N° Bellemex : ", fontArial10, Brushes.Black, New RectangleF(10, yPos + _HLigne, 85, _HLigne), TxtAlignMiddleRight)
				DrawString(fact.Tiers.CodeBellemex, fontArial13G, Brushes.Black, New RectangleF(95, yPos + _HLigne, 125, _HLigne), TxtAlignMiddleLeft)

				If ent IsNot Nothing Then
					DrawString(ent.AdresseCompleteAvecPaysFormatted, fontArial9GI, Brushes.Black, New RectangleF(210, yPos + 12, 320, 80), TxtAlignTopLeft)
				Else
					DrawString("ERREUR !", fontArial10GI, Brushes.Black, New RectangleF(210, yPos + 12, 320, 20), TxtAlignTopCenter)
					DrawString("Impossible de charger l'adresse", fontArial10GI, Brushes.Black, New RectangleF(210, yPos + 20 + 12, 320, 20), TxtAlignTopCenter)
					DrawString("à partir de la Base BELLEMEX", fontArial10GI, Brushes.Black, New RectangleF(210, yPos + 40 + 12, 320, 20), TxtAlignTopCenter)
				End If

				' The order number and value date sit in the right column; the order reference is
				' added below only when the invoice has one.
				DrawString("N° ordre :", fontArial10, Brushes.Black, New RectangleF(530.0F, yPos + 4, 70.0F, _HLigne), TxtAlignMiddleLeft)
				DrawString(fact.LibelleNumeroOrdre, fontArial10G, Brushes.Black, New RectangleF(600.0F, yPos + 4, 40.0F, _HLigne), TxtAlignMiddleCenter)
				DrawString("du", fontArial10, Brushes.Black, New RectangleF(640.0F, yPos + 4, 25.0F, _HLigne), TxtAlignMiddleCenter)
				DrawString(fact.DateValeur.ToShortDateString(), fontArial10G, Brushes.Black, New RectangleF(665.0F, yPos + 4, 100.0F, _HLigne), TxtAlignMiddleLeft)

				If fact.HasCommande Then
					DrawString("N° commande :", fontArial10, Brushes.Black, New RectangleF(530.0F, yPos + _HLigne, 105.0F, _HLigne), TxtAlignMiddleLeft)
					DrawString(fact.LibelleNumCommandeComplet, fontArial10G, Brushes.Black, New RectangleF(635.0F, yPos + _HLigne, 130.0F, _HLigne), TxtAlignMiddleLeft)
				End If

				' The 90-unit header block matches the 3 rows counted in
				' CalculateNbLignesForFacture.
				yPos += 90

				PrintDetailArticlesFacture(fact, yPos)

				' The article table takes one header row plus one row per article, then a 15-unit
				' gap.
				yPos += _HLigne + _HLigne * fact.NombreArticles
				yPos += 15

				' The totals box is drawn on the right and the VAT table on the left, both from
				' the same y.
				PrintTotalFacture(e, fact, yPos)

				PrintTotalTva(fact, yPos)

				If fact.TypeFacture = "P" AndAlso fact.AdhesionPrelevement IsNot Nothing Then
					With fact.AdhesionPrelevement
						' Bank details for direct debit are placed between the VAT table and the
						' totals box; the width ends 195 units before the right edge, just left of
						' the totals box, which starts 190 from it.
						DrawString(("Prélèvement sur le compte {0}" & vbCrLf & "n° {1}" & vbCrLf & "IBAN : {2}" & vbCrLf & "BIC : {3}").ToFormatInvariant(.NomBanque, .RibComplet, .IbanFormatted, .Bic), fontArial6G, Brushes.Black, New RectangleF(275, yPos, e.MarginBounds.Width - 195 - 275, 60), TxtAlignTopLeft)
					End With
				End If

				' The VAT area is at least 90 tall to clear the totals box. For example, 3 groups
				' take 30 + 3 × 30 = 120, while 1 or 2 groups take 90.
				yPos += If(fact.GroupesTva.Count <= 2, 90, _HLigne + _HLigne * fact.GroupesTva.Count)
				yPos += 15

				' Side borders are doubled at 0/1 and at width-1/width, between the inner edges of
				' the top and bottom rules.
				DrawLine(Pens.Black, 1, yPosInit + 6, 1, yPos - 6)
				DrawLine(Pens.Black, e.MarginBounds.Width - 1, yPosInit + 6, e.MarginBounds.Width - 1, yPos - 6)
				DrawLine(Pens.Black, 0, yPosInit + 6, 0, yPos - 6)
				DrawLine(Pens.Black, e.MarginBounds.Width, yPosInit + 6, e.MarginBounds.Width, yPos - 6)

				DrawLine(Pens.Black, 0, yPos - 7, e.MarginBounds.Width, yPos - 7)
				DrawLine(Pens.Black, 0, yPos - 6, e.MarginBounds.Width, yPos - 6)
			End Using
		End Sub
		''' <summary>
		''' Draws the article table at fixed x positions from 10 to 737, whatever the page width.
		''' The columns are: count 10–60, description, optional gross unit price 507–567, unit price
		''' 567–627, total excluding tax 627–707 and VAT code 707–737.
		''' </summary>
		Private Sub PrintDetailArticlesFacture(fact As Facture, yPos As Single)
			' A positive invoice discount adds the gross unit price column, which narrows the
			' description from 507 to 447.
			Dim tauxRemise As Boolean = fact.TauxRemiseFacture > 0

			Dim w As Single = If(tauxRemise, 447, 507)

			Using fontArial10 As Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point),
				fontArial10G As Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point),
				fontTitleSmall As Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point),
				fontImportantBis As Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)

				FillRectangle(Brushes.LightGray, New RectangleF(10, yPos, 727, _HLigne))
				DrawLine(Pens.Black, 10, yPos, 737, yPos)
				DrawLine(Pens.Black, 10, yPos + _HLigne, 737, yPos + _HLigne)
				DrawLine(Pens.Black, 10, yPos, 10, yPos + _HLigne)
				DrawLine(Pens.Black, 60, yPos, 60, yPos + _HLigne)
				If tauxRemise Then
					DrawLine(Pens.Black, 507, yPos, 507, yPos + _HLigne)
				End If
				DrawLine(Pens.Black, 567, yPos, 567, yPos + _HLigne)
				DrawLine(Pens.Black, 627, yPos, 627, yPos + _HLigne)
				DrawLine(Pens.Black, 707, yPos, 707, yPos + _HLigne)
				DrawLine(Pens.Black, 737, yPos, 737, yPos + _HLigne)


				DrawString("Nb.", fontTitleSmall, Brushes.Black, New RectangleF(10, yPos, _HEntetePage, _HLigne), TxtAlignMiddleCenter)
				If tauxRemise Then
					DrawString("Désignation article", fontTitleSmall, Brushes.Black, New RectangleF(60, yPos, w, _HLigne), TxtAlignMiddleCenter)
					DrawString("P.U HT", fontTitleSmall, Brushes.Black, New RectangleF(507, yPos, 60, 15), TxtAlignMiddleCenter)
					DrawString("Brut", fontTitleSmall, Brushes.Black, New RectangleF(507, yPos + 15, 60, 15), TxtAlignMiddleCenter)
					DrawString("P.U Net", fontTitleSmall, Brushes.Black, New RectangleF(567, yPos, 60, 15), TxtAlignMiddleCenter)
					' The header of the net unit price column shows the discount rate as a
					' percentage with two decimals.
					DrawString("({0:P2})".ToFormat(fact.TauxRemiseFacture), fontTitleSmall, Brushes.Black, New RectangleF(567, yPos + 15, 60, 15), TxtAlignMiddleCenter)
				Else
					DrawString("Désignation article", fontTitleSmall, Brushes.Black, New RectangleF(60, yPos, w, _HLigne), TxtAlignMiddleCenter)
					DrawString("P.U HT", fontTitleSmall, Brushes.Black, New RectangleF(567, yPos, 60, _HLigne), TxtAlignMiddleCenter)
				End If
				DrawString("Total HT", fontTitleSmall, Brushes.Black, New RectangleF(627, yPos, 80, _HLigne), TxtAlignMiddleCenter)
				DrawString("TVA", fontTitleSmall, Brushes.Black, New RectangleF(707, yPos, _HLigne, _HLigne), TxtAlignMiddleCenter)

				' Row 0 is the header, so articles start one row below it.
				Dim offset As Integer = 1
				For Each art As Article In fact.Articles
					DrawLine(Pens.Black, 10, yPos + (_HLigne * offset), 10, yPos + (_HLigne * offset) + _HLigne)
					DrawLine(Pens.Black, 10, yPos + (_HLigne * offset), 10, yPos + (_HLigne * offset) + _HLigne)
					DrawLine(Pens.Black, 60, yPos + (_HLigne * offset), 60, yPos + (_HLigne * offset) + _HLigne)
					If tauxRemise Then
						DrawLine(Pens.Black, 507, yPos + (_HLigne * offset), 507, yPos + (_HLigne * offset) + _HLigne)
					End If
					DrawLine(Pens.Black, 567, yPos + (_HLigne * offset), 567, yPos + (_HLigne * offset) + _HLigne)
					DrawLine(Pens.Black, 627, yPos + (_HLigne * offset), 627, yPos + (_HLigne * offset) + _HLigne)
					DrawLine(Pens.Black, 707, yPos + (_HLigne * offset), 707, yPos + (_HLigne * offset) + _HLigne)
					DrawLine(Pens.Black, 737, yPos + (_HLigne * offset), 737, yPos + (_HLigne * offset) + _HLigne)
					DrawLine(Pens.Black, 10, yPos + (_HLigne * offset) + _HLigne, 737, yPos + (_HLigne * offset) + _HLigne)

					DrawString(art.NombreElement.ToNumberString(2), fontImportantBis, Brushes.Black, New RectangleF(10, yPos + (_HLigne * offset), _HEntetePage, _HLigne), TxtAlignMiddleCenter)
					' With observations, the row is split into a 19-unit description line and an
					' 11-unit note under it, staying within one base row.
					If String.IsNullOrEmpty(art.Observations) Then
						DrawString(art.TarifArticleLibelle, fontArial10, Brushes.Black, New RectangleF(63, yPos + (_HLigne * offset), w - 3, _HLigne), TxtAlignMiddleLeft)
					Else
						DrawString(art.TarifArticleLibelle, fontArial10, Brushes.Black, New RectangleF(63, yPos + (_HLigne * offset), w - 3, 19), TxtAlignMiddleLeft)
						DrawString(" (" & art.Observations & ")", fontImportantBis, Brushes.Black, New RectangleF(63, yPos + (_HLigne * offset) + 19, w - 3, 11), TxtAlignMiddleLeft)
					End If
					If tauxRemise Then
						DrawString(art.MontantUnitBrutHT.ToCurrencyString(2), fontImportantBis, Brushes.Black, New RectangleF(507, yPos + (_HLigne * offset), 57, _HLigne), TxtAlignMiddleRight)
						' After a discount, the net unit price is shown with three decimals,
						' because the discounted amount can carry more precision than the gross
						' price.
						DrawString(art.MontantUnitTotalHT.ToCurrencyString(3), fontImportantBis, Brushes.Black, New RectangleF(567, yPos + (_HLigne * offset), 57, _HLigne), TxtAlignMiddleRight)
					Else
						DrawString(art.MontantUnitTotalHT.ToCurrencyString(2), fontImportantBis, Brushes.Black, New RectangleF(567, yPos + (_HLigne * offset), 57, _HLigne), TxtAlignMiddleRight)
					End If
					DrawString(art.Net.HT.ToCurrencyString(2), fontImportantBis, Brushes.Black, New RectangleF(627, yPos + (_HLigne * offset), 77, _HLigne), TxtAlignMiddleRight)
					DrawString(art.TarifArticleCodeTva, fontImportantBis, Brushes.Black, New RectangleF(707, yPos + (_HLigne * offset), _HLigne, _HLigne), TxtAlignMiddleCenter)

					offset += 1 ' Passage à la ligne suivante
				Next
			End Using
		End Sub
		''' <summary>
		''' Draws the totals box against the right margin: a 10-unit inset, a 100-wide value column
		''' and an 80-wide label column. With a width of 767, the columns start at 577 and 657 and
		''' end at 757. The three rows are 30 tall each, 90 in all.
		''' </summary>
		Private Sub PrintTotalFacture(ByRef e As EtatPrintPageEventArgs, fact As Facture, yPos As Single)
			Dim x3 As Single = e.MarginBounds.Width - 10
			Dim x2 As Single = x3 - 100
			Dim x1 As Single = x2 - 80

			Using fontArial10G As Font = New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point),
				fontArial10 As Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point),
				fontTitleSmall As Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)

				' Only the label column is shaded; the values stay on a white background.
				FillRectangle(Brushes.LightGray, New RectangleF(x1, yPos, 80, 90))
				DrawLine(Pens.Black, x1, yPos, x3, yPos)
				DrawLine(Pens.Black, x1, yPos + _HLigne, x3, yPos + _HLigne)
				DrawLine(Pens.Black, x1, yPos + 60, x3, yPos + 60)
				DrawLine(Pens.Black, x1, yPos + 90, x3, yPos + 90)
				DrawLine(Pens.Black, x1, yPos, x1, yPos + 90)
				DrawLine(Pens.Black, x2, yPos, x2, yPos + 90)
				DrawLine(Pens.Black, x3, yPos, x3, yPos + 90)


				DrawString("Total HT", fontTitleSmall, Brushes.Black, New RectangleF(x1, yPos, 80, _HLigne), TxtAlignMiddleCenter)
				DrawString("Total TVA", fontTitleSmall, Brushes.Black, New RectangleF(x1, yPos + _HLigne, 80, _HLigne), TxtAlignMiddleCenter)
				DrawString("Total TTC", fontTitleSmall, Brushes.Black, New RectangleF(x1, yPos + 60, 80, _HLigne), TxtAlignMiddleCenter)

				DrawString(fact.Net.HT.ToCurrencyString(2), fontArial10, Brushes.Black, New RectangleF(x2, yPos, 97, _HLigne), TxtAlignMiddleRight)
				DrawString(fact.Net.Tva.ToCurrencyString(2), fontArial10, Brushes.Black, New RectangleF(x2, yPos + _HLigne, 97, _HLigne), TxtAlignMiddleRight)
				DrawString(fact.Net.Ttc.ToCurrencyString(2), fontArial10G, Brushes.Black, New RectangleF(x2, yPos + 60, 97, _HLigne), TxtAlignMiddleRight)
			End Using
		End Sub
		Private Sub PrintTotalTva(fact As Facture, yPos As Single)
			' The VAT groups are copied out of the dictionary and sorted with GroupeTva's own
			' ordering, so rows do not depend on key order.
			Dim lstTva As New List(Of GroupeTva)
			For Each kvp As KeyValuePair(Of Integer, GroupeTva) In fact.GroupesTva
				lstTva.Add(kvp.Value)
			Next
			lstTva.Sort()
			' On imprime le détail des TVA dans des petits rectangles
			Using fontTitleSmall As Font = New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)

				'Code   |  Base   |  Taux   |  TVA
				'       |   HT    |   TVA   |

				Dim w1 As Single = 80
				' Columns are code (40), base (80), rate (60) and VAT (80); the code column starts
				' at 10 and the next boundary reuses _HEntetePage as its x position, 50.
				Dim w2 As Single = 60
				Dim w3 As Single = 80

				' The total table width is 40 + 80 + 60 + 80 = 260, so the table runs from x 10 to
				' 270.
				Dim wT As Single = (_HEntetePage - 10) + w1 + w2 + w3

				FillRectangle(Brushes.LightGray, New RectangleF(10, yPos, wT, _HLigne))
				DrawLine(Pens.Black, 10, yPos, 10 + wT, yPos)
				DrawLine(Pens.Black, 10, yPos + _HLigne, 10 + wT, yPos + _HLigne)
				DrawLine(Pens.Black, 10, yPos, 10, yPos + _HLigne)
				DrawLine(Pens.Black, _HEntetePage, yPos, _HEntetePage, yPos + _HLigne)
				DrawLine(Pens.Black, _HEntetePage + w1, yPos, _HEntetePage + w1, yPos + _HLigne)
				DrawLine(Pens.Black, _HEntetePage + w1 + w2, yPos, _HEntetePage + w1 + w2, yPos + _HLigne)
				DrawLine(Pens.Black, 10 + wT, yPos, 10 + wT, yPos + _HLigne)


				DrawString("Code", fontTitleSmall, Brushes.Black, New RectangleF(10, yPos, 40, _HLigne), TxtAlignMiddleCenter)
				DrawString("Base HT", fontTitleSmall, Brushes.Black, New RectangleF(_HEntetePage, yPos, 80, _HLigne), TxtAlignMiddleCenter)
				DrawString("Taux TVA", fontTitleSmall, Brushes.Black, New RectangleF(_HEntetePage + w1, yPos, 60, _HLigne), TxtAlignMiddleCenter)
				DrawString("TVA", fontTitleSmall, Brushes.Black, New RectangleF(_HEntetePage + w1 + w2, yPos, 80, _HLigne), TxtAlignMiddleCenter)

				For i As Integer = 0 To lstTva.Count - 1
					Dim item As GroupeTva = lstTva(i)
					' Each group takes one base row under the header; this is the 1 + count rows
					' assumed by CalculateNbLignesForFacture for more than two groups.
					Dim y As Single = yPos + _HLigne + (_HLigne * i)

					DrawLine(Pens.Black, 10, y, 10 + wT, y)
					DrawLine(Pens.Black, 10, y + _HLigne, 10 + wT, y + _HLigne)
					DrawLine(Pens.Black, 10, y, 10, y + _HLigne)
					DrawLine(Pens.Black, _HEntetePage, y, _HEntetePage, y + _HLigne)
					DrawLine(Pens.Black, _HEntetePage + w1, y, _HEntetePage + w1, y + _HLigne)
					DrawLine(Pens.Black, _HEntetePage + w1 + w2, y, _HEntetePage + w1 + w2, y + _HLigne)
					DrawLine(Pens.Black, 10 + wT, y, 10 + wT, y + _HLigne)

					DrawString(item.CodeTva, fontTitleSmall, Brushes.Black, New RectangleF(10, y, 40, _HLigne), TxtAlignMiddleCenter)
					DrawString(item.TotalHT.ToCurrencyString(2), fontTitleSmall, Brushes.Black, New RectangleF(_HEntetePage, y, 77, _HLigne), TxtAlignMiddleRight)
					DrawString(item.TauxTva.ToPourcentString(2), fontTitleSmall, Brushes.Black, New RectangleF(_HEntetePage + w1, y, 60, _HLigne), TxtAlignMiddleCenter)
					DrawString(item.TotalTva.ToCurrencyString(2), fontTitleSmall, Brushes.Black, New RectangleF(_HEntetePage + w1 + w2, y, 77, _HLigne), TxtAlignMiddleRight)
				Next
			End Using
		End Sub
		' Fin Méthodes PageDétail
	End Class
End Namespace
