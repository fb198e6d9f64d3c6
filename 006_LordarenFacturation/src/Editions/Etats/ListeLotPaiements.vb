Option Strict On

Imports System.Drawing
Imports Lordaren.Facturation.Editions.Etats.BaseComptabiliteEtat
Imports GallaTor.Objets.Editions
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets

Namespace Editions.Etats
	''' <summary>
	''' Liste de lot de paiements
	''' </summary>
	''' <remarks>
	''' Date de création : 2022-01-27
	''' </remarks>
	Public NotInheritable Class ListeLotPaiements
		Inherits BaseComptabiliteEtat

#Region "Parameters / Datas"

		#Region "Parameters"

		' Printed data
		Private ReadOnly _Lot As LotPaiements

		#End Region

		#Region "Datas"

		' Factures
		Private _Factures As FactureCollection
		' Imputations comptables
		Private _Imputations As BilanImputationComptaDictionary
		' Tarifications
		Private _Tarifications As List(Of TarifArticleForStats)

		' Constantes
		Private Const _HEntetePage As Single = 55
		''' <summary>
		''' One row height is shared by the page count and the detail printing, which keeps the two
		''' in step.
		''' </summary>
		Private Const _HLigne As Single = 27
		''' <summary>
		''' This is the height of the general block without the accounting table, used both when
		''' printing the first cover page and when counting pages.
		''' </summary>
		Private Const _HCaractGeneralSansTableau As Single = 140

		' Factures offset
		Private _FactureOffset As Integer

		' Tarifs offset
		Private _TarifsOffset As Integer

		#End Region

#End Region

#Region "Constructors"

		''' <summary>
		''' Création de la fabrique à partir d'un objet de type Etat
		''' </summary>
		Public Sub New(lot As LotPaiements, imprimante As String, nbCopies As Integer)
			MyBase.New("Liste - Lot de paiements", False, 20, New Drawing.Printing.Margins(40, 40, 40, 40), imprimante, nbCopies)

			Me._Lot = lot
		End Sub

#End Region

#Region "Implémentations abstract de la classe mère"

#Region "Vérification du rapport"

		''' <summary>
		''' Vérification des données
		''' </summary>
		''' <returns>False si aucune donnée valide</returns>
		Protected Overrides Function CheckDataIsValid() As Boolean
			' Contrôle si le lot existant
			If Me._Lot Is Nothing OrElse Me._Lot.Factures.Count = 0 Then
				' A missing batch, or one with no invoices, gives a message and stops the report
				' before any page is counted.
				Me.PromptInfoNoElement()
				Return False
			End If

			' Récupérations des données
			Me._Factures = FactureCollection.NewInstance
			' Invoices are loaded in the batch's own order, so the detail rows and their order
			' numbers follow the batch.
			Me._Factures.Fill(True, False, From fact As Facture In Me._Lot.Factures Order By fact.OrdreLotPaiements)
			Me._Imputations = Me._Factures.ImputationsComptables
			' The pricing rows are copied into a list so that printing can resume from an index
			' across several cover pages.
			Me._Tarifications = New List(Of TarifArticleForStats)(Me._Factures.Tarifications.Values)
			For Each tarif As TarifArticleForStats In Me._Tarifications
				' Each pricing row is linked to this batch before the page count and the printing
				' read it.
				tarif.InitializePieceComptable(Me._Lot)
			Next
			Return True

		End Function

#End Region

#Region "Calcul du nombre de pages"

		''' <summary>
		''' Calcul du nombre de pages de l'état
		''' </summary>
		Protected Overrides Function InternalCalculNombrePages(e As EtatPrintPageEventArgs) As Integer
			If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

			' These spacings mirror the offsets added in PrintPageDeGarde and
			' PrintPageDeGarde_CaractGenerale, so a spacing changed there must be changed here too
			' or the page count will drift from the printed pages. The 35 is the pricing title (30)
			' and the frame's inner 10, less the 5 of separator that a page's first row does not
			' have. The old-tariff warning adds 60 below the header of every cover page.
			Dim hAvertissement As Single = HauteurAvertissementAnciensTarifs(Me._Tarifications)
			Dim hauteurFixePageGarde As Single = HauteurEntetePageGarde + hAvertissement + 30 + 50 + _HCaractGeneralSansTableau +
												 GetHauteurTableauImputationComptables(Me._Imputations) + 10 + 20 + 35 +
												 MyBase.HauteurPiedPage

			' Initialisation des hauteurs
			Dim nombreLigneRestantesPageGarde As Integer = CInt(Math.Floor((e.MarginBounds.Height - hauteurFixePageGarde) /
			                                               GetHauteurTarification(TarificationPrintMode.LotPaiements)))
			' Later cover pages carry only the header and the pricing table, without the general
			' block, so they hold more pricing rows than the first one.
			Dim nombreLignePageNormale As Integer = CInt(Math.Floor((e.MarginBounds.Height - HauteurEntetePageGarde - hAvertissement -
			                                         30 - 35 - MyBase.HauteurPiedPage) /
			                                        GetHauteurTarification(TarificationPrintMode.LotPaiements)))

			' Page(s) de garde
			Dim nombrePagesGarde As Integer
			' Example: if the first cover page holds 10 pricing rows and the other cover pages
			' hold 25, then 60 rows leave 50, which is exactly 2 more pages, so 3 in all; 61 rows
			' leave 51, so one more partial page makes 4.
			If Me._Tarifications.Count <= nombreLigneRestantesPageGarde Then
				nombrePagesGarde = 1
			Else
				' S'il reste de la place sur la 1ère page, on déduit l'espace
				Dim nombreLignePagesGarde As Integer = Me._Tarifications.Count - nombreLigneRestantesPageGarde
				If (nombreLignePagesGarde Mod nombreLignePageNormale) = 0 Then
					nombrePagesGarde = 1 + (nombreLignePagesGarde \ nombreLignePageNormale)
				Else
					nombrePagesGarde = 1 + (nombreLignePagesGarde \ nombreLignePageNormale) + 1
				End If
			End If

			' Stock la hauteur maximum de page
			Dim hmax As Single = e.MarginBounds.Height - _HEntetePage - _HLigne - MyBase.HauteurPiedPage
			' Example: with a margin height of 1000 and a footer of 50, hmax is 1000 - 55 - 27 -
			' 50 = 868, which fits 32 rows of 27 per page. That is the same count PrintPageDetail
			' gets, since it starts at 82 and stops once a row would pass 950.
			Dim h As Single = hmax

			' On calcul le nombre de pages
			Dim nombrePages As Integer = 1
			' This loop repeats the row-fitting rule of PrintPageDetail, so any change to that
			' rule must be made in both places.
			For Each uneFacture As Facture In Me._Factures
				If (h >= _HLigne) Then
					h -= _HLigne
				Else
					' Nouvelle page
					h = hmax - _HLigne
					nombrePages += 1
				End If
			Next
			' The total is the cover pages needed for the pricing rows plus the detail pages
			' needed for the invoices.
			Return nombrePagesGarde + nombrePages

		End Function

#End Region

#Region "Printing"

		''' <summary>
		''' Avant impression
		''' </summary>
		Protected Overrides Sub OnDocumentBeginPrint(e As Drawing.Printing.PrintEventArgs)
			' Initialisation de l'Offset des factures à 0
			Me._FactureOffset = 0
			' The offsets live on the instance and are changed as pages print, so each new print
			' run must start them again at zero.
			Me._TarifsOffset = 0

		End Sub

		''' <summary>
		''' Demande de changement de propriétés des pages
		''' qui seront imprimées
		''' </summary>
		Protected Overrides Sub OnDocumentQueryPageSettings(e As Drawing.Printing.QueryPageSettingsEventArgs)

		End Sub

		''' <summary>
		''' Imprime une page
		''' </summary>
		Protected Overrides Sub OnDocumentPrintPage(e As EtatPrintPageEventArgs)
			If e Is Nothing Then Throw New NullReferenceException(NameOf(e))

			' Vérification de la primage de la page de garde (s'il y en a une pour impression)
			If Me._TarifsOffset < Me._Tarifications.Count Then
				Me.PrintPageDeGarde(e)
				Exit Sub
			End If

			' Impression de la page de détail de chacune des factures
			Me.PrintPageDetail(e)

		End Sub

		''' <summary>
		''' Fin de l'impression
		''' </summary>
		Protected Overrides Sub OnDocumentEndPrint(e As Drawing.Printing.PrintEventArgs)

		End Sub

		#Region "Page de garde"

		''' <summary>
		''' Impression d'une page de garde
		''' </summary>
		Private Sub PrintPageDeGarde(e As EtatPrintPageEventArgs)
			' Impression entête de la page de garde
			Dim yPos As Single = Me.PrintEntetePageGarde(0,
			  "Lot de paiements n° {0}".ToFormatInvariant(Me._Lot.LibelleNumeroLotComplet),
			  Me._Lot.Libelle, Me._Lot.Annee, Me._Tarifications, Me._Lot.Organisme, e)
			' Ajout décalage
			yPos += 30

			' Impression des données générales
			If Me._TarifsOffset = 0 Then
				' The general block goes only on the first cover page, the one printed while no
				' pricing row has been printed yet.
				yPos = Me.PrintPageDeGarde_CaractGenerale(yPos, e)
				' Ajout décalage
				yPos += 20
			End If

			' Impression du tableau des tarifications
			Me._TarifsOffset = PrintTarifications(TarificationPrintMode.LotPaiements,
					  yPos, Me._TarifsOffset,
					  Me._Tarifications, Me._Lot.Annee, e)

			' Impression du bas de page
			Me.PrintBasDePage(e)

			' S'il y a du contenu sur la prochaine page (ou page(s))
			e.HasMorePages = True
		End Sub

		''' <summary>
		''' Impression des caractéristiques générales
		''' </summary>
		Private Function PrintPageDeGarde_CaractGenerale(yPos As Single, e As EtatPrintPageEventArgs) As Single
			' Caluls
			Dim largeurTotale As Single = e.MarginBounds.Width
			' The start position is kept so the rounded frame can be drawn from below the title
			' down to the end of the accounting table.
			Dim y0 As Single = yPos
			' Polices
			Using policeTitreCadre As New Drawing.Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Point)
				Using policeTexte As New Drawing.Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)
					Using policeLibelle As New Drawing.Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)

						' Entête
						yPos += 20
						Me.DrawString("Caractéristiques générales :", policeTitreCadre, Drawing.Brushes.Black,
							  New RectangleF(0, yPos, largeurTotale, 30), TxtAlignMiddleLeft)

						' Ajout décalage
						yPos += 30

						' Libellé
						Me.DrawString("Libellé descriptif :", policeLibelle, Drawing.Brushes.Black,
							  New RectangleF(10, yPos + 10, 170, 30), TxtAlignMiddleLeft)
						Me.DrawString(Me._Lot.Libelle, policeTexte, Drawing.Brushes.Black,
							  New RectangleF(180, yPos + 10, largeurTotale - 190, 30), TxtAlignMiddleLeft)

						' Date de constitution et de validation
						Me.DrawString("Date de constitution :", policeLibelle, Drawing.Brushes.Black,
							  New RectangleF(10, yPos + 40, 190, 30), TxtAlignMiddleLeft)
						' A creation date after the last day of the batch's year is printed as
						' that last day.
						If Me._Lot.DateCreation > Me._Lot.Annee.DernierJour Then
							Me.DrawString(Me._Lot.Annee.DernierJour.ToShortDateString, policeTexte, Drawing.Brushes.Black,
								  New RectangleF(200, yPos + 40, 200, 30), TxtAlignMiddleLeft)
						Else
							Me.DrawString(Me._Lot.DateCreation.ToShortDateString, policeTexte, Drawing.Brushes.Black,
								  New RectangleF(200, yPos + 40, 200, 30), TxtAlignMiddleLeft)

						End If
						Me.DrawString("Date de validation :", policeLibelle, Drawing.Brushes.Black,
							  New RectangleF(400, yPos + 40, 180, 30), TxtAlignMiddleLeft)
						If Me._Lot.HasValidation Then
							' The accounting date is capped at the last day of the year, as the
							' creation date is.
							If Me._Lot.DateCompta > Me._Lot.Annee.DernierJour Then
								Me.DrawString(Me._Lot.Annee.DernierJour.ToShortDateString, policeTexte, Drawing.Brushes.Black,
									  New RectangleF(580, yPos + 40, largeurTotale - 580, 30), TxtAlignMiddleLeft)
							Else
								Me.DrawString(Me._Lot.DateCompta.ToShortDateString, policeTexte, Drawing.Brushes.Black,
									  New RectangleF(580, yPos + 40, largeurTotale - 580, 30), TxtAlignMiddleLeft)
							End If
						Else
							' A batch that has not been validated shows this text instead of a
							' date.
							Me.DrawString("NON VALIDE", policeTexte, Drawing.Brushes.Black,
							  New RectangleF(580, yPos + 40, largeurTotale - 580, 30), TxtAlignMiddleLeft)
						End If

						' Total paiements
						Me.DrawString("Nb. paiements :", policeLibelle, Drawing.Brushes.Black,
							  New RectangleF(10, yPos + 70, 150, 30), TxtAlignMiddleLeft)
						Me.DrawString(Me._Lot.NombrePaiements.ToNumberString, policeTexte, Drawing.Brushes.Black,
							  New RectangleF(160, yPos + 70, 70, 30), TxtAlignMiddleLeft)

						Me.DrawString("Somme totale payée :", policeLibelle, Drawing.Brushes.Black,
							  New RectangleF(230, yPos + 70, 200, 30), TxtAlignMiddleLeft)
						' The total paid is the same value as the T.T.C total printed below.
						Me.DrawString(Me._Lot.TotalTtc.ToCurrencyString, policeTexte, Drawing.Brushes.Black,
							  New RectangleF(430, yPos + 70, 120, 30), TxtAlignMiddleLeft)

						' Montants totaux
						Me.DrawString("Total H.T :", policeLibelle, Drawing.Brushes.Black,
							  New RectangleF(10, yPos + 100, 100, 30), TxtAlignMiddleLeft)
						Me.DrawString(Me._Lot.TotalHT.ToCurrencyString, policeTexte, Drawing.Brushes.Black,
							  New RectangleF(110, yPos + 100, 120, 30), TxtAlignMiddleLeft)

						Me.DrawString("Total T.V.A :", policeLibelle, Drawing.Brushes.Black,
							  New RectangleF(230, yPos + 100, 110, 30), TxtAlignMiddleLeft)
						Me.DrawString(Me._Lot.TotalTva.ToCurrencyString, policeTexte, Drawing.Brushes.Black,
							  New RectangleF(340, yPos + 100, 120, 30), TxtAlignMiddleLeft)

						Me.DrawString("Total T.T.C :", policeLibelle, Drawing.Brushes.Black,
							  New RectangleF(460, yPos + 100, 110, 30), TxtAlignMiddleLeft)
						Me.DrawString(Me._Lot.TotalTtc.ToCurrencyString, policeTexte, Drawing.Brushes.Black,
							  New RectangleF(570, yPos + 100, largeurTotale - 570, 30), TxtAlignMiddleLeft)


					End Using
				End Using
			End Using
			' Ajout valeur
			yPos += _HCaractGeneralSansTableau
			' The table starts below the fixed block of _HCaractGeneralSansTableau. Its printed
			' height must match GetHauteurTableauImputationComptables, which the page count uses.
			yPos = Me.PrintTableauImputationComptables(yPos, Me._Imputations, e)

			' Ajout décalage
			yPos += 10

			' Dessin du cadre de fond
			Me.DrawCurvedRectangle(Drawing.Pens.Black, New RectangleF(0, y0 + 50, largeurTotale,
					   yPos - y0 - 50), 20)


			' Retour
			Return yPos

		End Function

		#End Region

		#Region "Page(s) de détails"

		''' <summary>
		''' Impression de l'entête
		''' </summary>
		Private Sub PrinEnteteDetail(ByRef e As EtatPrintPageEventArgs)
			Dim largeurTotale As Single = e.MarginBounds.Width
			Dim rectEntete As RectangleF

			' Définition du rectangle
			rectEntete = New RectangleF(0, 0, largeurTotale, 40)

			' Remplissage de l'arrière plan
			Me.FillRectangle(Drawing.Brushes.LightGray, rectEntete)

			' dessin du rectangle autour
			Me.DrawRectangle(Drawing.Pens.Black, rectEntete.Left, rectEntete.Top, rectEntete.Width, rectEntete.Height)

			' Impression du texte
			Using policeTitre As New Drawing.Font("Arial", 18, FontStyle.Bold, GraphicsUnit.Point)
				Me.DrawString("Lot de paiements n° {0} - Année {1}".ToFormatInvariant(Me._Lot.LibelleNumeroLotComplet, Me._Lot.Annee.Notation4Chiffres), policeTitre, Drawing.Brushes.Black,
							  New RectangleF(0, 0, largeurTotale, 40), TxtAlignMiddleCenter)
			End Using

		End Sub

		''' <summary>
		''' Impression d'une page de détail
		''' </summary>
		Private Sub PrintPageDetail(e As EtatPrintPageEventArgs)

			' Impression de l'entete
			Me.PrinEnteteDetail(e)

			' Initialisation position
			Dim yPos As Single = _HEntetePage

			' Polices
			Using policeTitreColonne As New Drawing.Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Point)
				Using policeMontant As New Drawing.Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
					Using policeNumOrdre As New Drawing.Font("Arial", 6, FontStyle.Regular, GraphicsUnit.Point)
						Using policeTotaux As New Drawing.Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)

							' Entête tableau
							Me.FillRectangle(Drawing.Brushes.LightGray, New RectangleF(0, _HEntetePage, CSng(e.MarginBounds.Width), _HLigne))
							Me.DrawLine(Drawing.Pens.Black, 0, _HEntetePage, CSng(e.MarginBounds.Width), _HEntetePage)
							' 82 is _HEntetePage + _HLigne, the bottom of the column header row,
							' so it must follow those constants.
							Me.DrawLine(Drawing.Pens.Black, 0, 82, CSng(e.MarginBounds.Width), 82)
							' Dessin des colonnes
							Me.DrawLine(Drawing.Pens.Black, 0, _HEntetePage, 0, 82)
							' These column x positions must match the row separators drawn for
							' each invoice and the text rectangles placed under them.
							Me.DrawLine(Drawing.Pens.Black, 30, _HEntetePage, 30, 82) ' N°
							Me.DrawLine(Drawing.Pens.Black, 130, _HEntetePage, 130, 82) ' N° Com.
							Me.DrawLine(Drawing.Pens.Black, 220, _HEntetePage, 220, 82) ' N° Tiers
							Me.DrawLine(Drawing.Pens.Black, 280, _HEntetePage, 280, 82) ' HT
							Me.DrawLine(Drawing.Pens.Black, 340, _HEntetePage, 340, 82) ' TVA
							Me.DrawLine(Drawing.Pens.Black, 420, _HEntetePage, 420, 82) ' TTC
							Me.DrawLine(Drawing.Pens.Black, 583, _HEntetePage, 583, 82) ' Nom
							Me.DrawLine(Drawing.Pens.Black, e.MarginBounds.Width, _HEntetePage, CSng(e.MarginBounds.Width), 82) ' Commune
							' Titres des colonnes
							Me.DrawString("N°", policeTitreColonne, Drawing.Brushes.Black,
										  New RectangleF(0, _HEntetePage, 30, _HLigne), TxtAlignMiddleCenter)
							Me.DrawString("N° Com.", policeTitreColonne, Drawing.Brushes.Black,
										  New RectangleF(30, _HEntetePage, 100, _HLigne), TxtAlignMiddleCenter)
							Me.DrawString("N° Tiers /" & Environment.NewLine & "N° compta", policeTitreColonne, Drawing.Brushes.Black,
										  New RectangleF(130, _HEntetePage, 90, _HLigne), TxtAlignMiddleCenter)
							Me.DrawString("HT", policeTitreColonne, Drawing.Brushes.Black,
										  New RectangleF(220, _HEntetePage, 60, _HLigne), TxtAlignMiddleCenter)
							Me.DrawString("TVA", policeTitreColonne, Drawing.Brushes.Black,
										  New RectangleF(280, _HEntetePage, 60, _HLigne), TxtAlignMiddleCenter)
							Me.DrawString("TTC", policeTitreColonne, Drawing.Brushes.Black,
										  New RectangleF(340, _HEntetePage, 80, _HLigne), TxtAlignMiddleCenter)
							Me.DrawString("Nom", policeTitreColonne, Drawing.Brushes.Black,
										  New RectangleF(420, _HEntetePage, 163, _HLigne), TxtAlignMiddleCenter)
							Me.DrawString("Commune", policeTitreColonne, Drawing.Brushes.Black,
										  New RectangleF(583, _HEntetePage, 164, _HLigne), TxtAlignMiddleCenter)
							' Incrémentation de la hauteur
							yPos += _HLigne

							' Impression du contenu
							Dim factureCourante As Facture
							' A row is drawn only if it ends above the footer, and the page count
							' uses the same limit.
							While Me._FactureOffset < Me._Factures.Count AndAlso yPos + _HLigne <= e.MarginBounds.Height - Me.HauteurPiedPage
								' Initialisation des données
								factureCourante = Me._Factures(Me._FactureOffset)

								' Cadre
								Me.DrawLine(Drawing.Pens.Black, 0, yPos, 0, yPos + _HLigne)
								Me.DrawLine(Drawing.Pens.Black, 30, yPos, 30, yPos + _HLigne) ' N°
								Me.DrawLine(Drawing.Pens.Black, 130, yPos, 130, yPos + _HLigne) ' N° Com.
								Me.DrawLine(Drawing.Pens.Black, 220, yPos, 220, yPos + _HLigne) ' N° Tiers
								Me.DrawLine(Drawing.Pens.Black, 280, yPos, 280, yPos + _HLigne) ' HT
								Me.DrawLine(Drawing.Pens.Black, 340, yPos, 340, yPos + _HLigne) ' TVA
								Me.DrawLine(Drawing.Pens.Black, 420, yPos, 420, yPos + _HLigne) ' TTC
								Me.DrawLine(Drawing.Pens.Black, 583, yPos, 583, yPos + _HLigne) ' Nom
								Me.DrawLine(Drawing.Pens.Black, e.MarginBounds.Width, yPos, CSng(e.MarginBounds.Width), yPos + _HLigne) ' Commune
								Me.DrawLine(Drawing.Pens.Black, 0, yPos + _HLigne, CSng(e.MarginBounds.Width), yPos + _HLigne)

								' N° ordre
								Me.DrawString(factureCourante.OrdreLotPaiements.ToNumberString, policeNumOrdre, Drawing.Brushes.Black,
											  New RectangleF(0, yPos + 1, 30, 26), TxtAlignMiddleCenter)

								' N° commande
								Me.DrawString(factureCourante.LibelleNumCommandeComplet, policeMontant, Drawing.Brushes.Black,
											  New RectangleF(30, yPos + 1, 100, 26), TxtAlignMiddleCenter)

								' N° Tiers
								If String.IsNullOrEmpty(factureCourante.Tiers.CodeBellemex) Then
									Me.DrawString(factureCourante.Tiers.FormattedNumeroTiers, policeTitreColonne, Drawing.Brushes.Black,
												  New RectangleF(130, yPos + 1, 90, 26), TxtAlignMiddleCenter)
								Else
									' When CodeBellemex is set, the cell shows two lines, the tiers
									' number above the code, in the smaller bold font so both fit
									' in the 26-high cell.
									Me.DrawString(("{0}" & Environment.NewLine & "{1}").ToFormatInvariant(factureCourante.Tiers.FormattedNumeroTiers, factureCourante.Tiers.CodeBellemex), policeTitreColonne, Drawing.Brushes.Black,
												  New RectangleF(130, yPos + 1, 90, 26), TxtAlignMiddleCenter)
								End If

								' HT
								Me.DrawString(factureCourante.Net.HT.ToCurrencyString, policeMontant, Drawing.Brushes.Black,
											  New RectangleF(220, yPos + 1, 57, 26), TxtAlignMiddleRight)

								' TVA
								Me.DrawString(factureCourante.Net.Tva.ToCurrencyString, policeMontant, Drawing.Brushes.Black,
											  New RectangleF(280, yPos + 1, 57, 26), TxtAlignMiddleRight)

								' TTC
								Me.DrawString(factureCourante.Net.Ttc.ToCurrencyString, policeTotaux, Drawing.Brushes.Black,
											  New RectangleF(340, yPos + 1, 77, 26), TxtAlignMiddleRight)

								' Nom
								Me.DrawString(factureCourante.DenominationTiers.Trim, policeMontant, Drawing.Brushes.Black,
											  New RectangleF(423, yPos + 1, 163, 26), TxtAlignMiddleLeft)

								' Commune
								Me.DrawString(factureCourante.Commune, policeMontant, Drawing.Brushes.Black,
											  New RectangleF(586, yPos + 1, 164, 26), TxtAlignMiddleLeft)

								' Incrémentation de la hauteur
								Me._FactureOffset += 1
								' The offset moves forward only after a row is drawn, so the next
								' page resumes at the first invoice not yet printed.
								yPos += _HLigne
							End While
						End Using
					End Using
				End Using
			End Using

			' Impression du bas de page
			Me.PrintBasDePage(e)

			' S'il y a du contenu sur la prochaine page (ou page(s))
			If Me._FactureOffset < Me._Factures.Count Then e.HasMorePages = True

		End Sub

		#End Region

#End Region

#End Region

	End Class

End Namespace
