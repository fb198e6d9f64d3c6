' Exports a collection of herd head-counts to an Excel workbook through NetOffice automation, one
' 31-row printable block per herd. ExportXls sorts the herds by number and picks or creates a
' worksheet named after each herd's accountant. It then finds the next free block, writes the
' address header, and passes the block's first row to BuildTableauStandard or
' BuildTableauAvecPension to draw the grid. Each category count is written into the cell that
' GiveCellStandard or GiveCellAvecPension computes from that same row, so builders and locators
' must agree on row offsets; the pension layout sits one row lower. At the end, default sheets are
' removed, sheets are sorted by name, recalculation is restored and the workbook is saved to the
' constructor's path.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.IO
Imports System.Runtime.InteropServices
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Statistiques
Imports NetOffice
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums

Namespace Elevage.Process.Export

	''' <summary>
	''' Holds only the destination path; each ExportXls call starts its own hidden Excel instance.
	''' </summary>
	Public NotInheritable Class EffectifCategorieVersXls

		'===============================================================================

#Region "Constructeur"

		''' <summary>
		''' Destination path; any existing file there is deleted just before the workbook is saved.
		''' </summary>
		Private ReadOnly _XlsFileName As String

		Public Sub New(xlsFileName As String)
			_XlsFileName = xlsFileName
		End Sub

#End Region

		'-------------------------------------------------------------------------------

		Public Sub ExportXls(effectifs As EffectifCollection)
			If effectifs Is Nothing Then
				Throw New ArgumentNullException(NameOf(effectifs))
			End If

			' Counts every herd visited, including those skipped for lacking an extraction date;
			' it feeds the closing message and decides whether anything is saved at all.
			Dim nbEffectifsTraites As Int32
			' Herds exported with an empty animal list; their table frame is still drawn but no
			' counts are written into it.
			Dim nbCheptelsSansBovins As Int32
			' First row of the current herd's block on its sheet; every cell address below is an
			' offset from it.
			Dim Li As Int32
			Dim nomEntete As String
			' Excel runs hidden with alerts off; the Using scope disposes the NetOffice
			' application wrapper after the workbook has been closed at the Fermeture label.
			Using xls As New Application
				xls.Visible = False
				xls.DisplayAlerts = False
				Dim xlsBookTableau As Workbook = Nothing
				Dim xlsSheetTableau As Worksheet = Nothing
				Try
					xlsBookTableau = xls.Workbooks.Add
				Catch ex As COMException
					' When Excel cannot create a workbook, the error is shown and control jumps
					' straight to cleanup; both counters are still zero, so the closing message
					' reports no herd exported.
					UserMessage.MessageCritical("Erreur de chargement !", "Excel n'a pas pu ouvrir un nouveau classeur.")
					GoTo Fermeture
				End Try
				nbEffectifsTraites = 0
				nbCheptelsSansBovins = 0
				Dim sDestFormatted As String
				' Herds are processed in ascending herd number, not grouped by accountant, so the
				' same accountant sheet can be left and re-entered several times; the sheet lookup
				' below handles that.
				For Each e As Effectif In EffectifCollection.NewInstance(effectifs.OrderBy(Function(ef) ef.NumeroCheptel.Numero))
					' A herd with no extraction date is counted as processed but gets no block on
					' any sheet.
					If e.DateExtraction = Date.MinValue Then
						nbEffectifsTraites += 1
						Continue For
					End If
					Dim cheptel As Cheptel = e.Cheptel
					' The sheet name is the grouping key: one worksheet per accountant, plus one
					' shared sheet for herds without one.
					If String.IsNullOrEmpty(e.ComptableFormatted) Then
						nomEntete = "Sans comptable"
					Else
						nomEntete = "Comptable " & e.ComptableFormatted
					End If
					' The lookup only runs when the accountant differs from the previous herd's;
					' an existing sheet with that name is reused, otherwise a new one is added and
					' named.
					If (xlsSheetTableau Is Nothing) OrElse (xlsSheetTableau.Name <> nomEntete) Then
						' Créer une nouvelle feuille de calcul pour y placer le tableau
						xlsSheetTableau = Nothing
						For Each x As Worksheet In xlsBookTableau.Worksheets
							If (x.Name = nomEntete) Then
								xlsSheetTableau = x
								Exit For
							End If
						Next
						If xlsSheetTableau Is Nothing Then
							xlsSheetTableau = DirectCast(xlsBookTableau.Worksheets.Add, Worksheet)
							xlsSheetTableau.Name = nomEntete
						End If
						' Recalculation stays manual while cells are written and is switched back
						' to automatic before saving. Column widths are set again each time a
						' sheet is selected, giving a reused sheet the same values.
						xls.Calculation = XlCalculation.xlCalculationManual
						With xlsSheetTableau
							.Columns("A:A").ColumnWidth = 3.57
							.Columns("B:B").ColumnWidth = 15
							.Columns("C:C").ColumnWidth = 8.43
							.Columns("D:D").ColumnWidth = 4.14
							.Columns("E:E").ColumnWidth = 8.43
							.Columns("F:F").ColumnWidth = 4.14
							.Columns("G:G").ColumnWidth = 8.43
							.Columns("H:H").ColumnWidth = 4.14
							.Columns("I:I").ColumnWidth = 8.43
							.Columns("J:J").ColumnWidth = 4.14
							.Columns("K:K").ColumnWidth = 5.86
						End With
					End If
					Li = 1
					Li = 1
					' Blocks are 31 rows apart, enough for the pension layout whose last line is
					' Li + 30. The scan stops at the first block whose column B start cell is
					' empty; with blocks already at rows 1 and 32, B63 is empty, so Li = 63. It
					' stops once Li passes 65535.
					Do
						If xlsSheetTableau.Range($"B{Li}").Value Is Nothing Then
							Exit Do
						End If
						Li = Li + 31
					Loop Until (Li > 65535)
					' Every block after the first on a sheet starts on a new printed page.
					If Li <> 1 Then
						xlsSheetTableau.HPageBreaks.Add(xlsSheetTableau.Range($"A{Li}"))
					End If
					With xlsSheetTableau
						' Nom adresse etc. du cheptel
						.Range($"B{Li}").Value = "Cheptel : " & cheptel.FormattedNumeroTiers
						.Range($"B{Li + 2}").Value = cheptel.Destinataire1
						.Range($"B{Li + 3}").Value = cheptel.AdresseVoie
						sDestFormatted = cheptel.CodePostalCommune
						' With a special distribution line, the postcode and town move down one
						' row to Li + 5 and the bold range grows to cover it.
						If String.IsNullOrEmpty(cheptel.DistributionSpeciale) Then
							' Pas de distribution spéciale, mettre le cp + commune ici
							.Range($"B{Li + 4}").Value = sDestFormatted
							.Range($"B{Li}:B{Li + 4}").Font.Bold = True
						Else
							' Une distribution spéciale
							.Range($"B{Li + 4}").Value = cheptel.DistributionSpeciale
							.Range($"B{Li + 5}").Value = sDestFormatted
							.Range($"B{Li}:B{Li + 5}").Font.Bold = True
						End If

						' A droite, valeurs, et formatage
						.Range($"H{Li}").Value = "Comptable : "
						.Range($"H{Li + 1}").Value = "N° CFG : "
						.Range($"H{Li + 2}").Value = "Date clôture : "
						.Range($"H{Li + 4}").Value = "Date de calcul : "
						.Range($"H{Li}:H{Li + 4}").Font.Underline = True
						.Range($"H{Li}:H{Li + 4}").HorizontalAlignment = 4

						' The leading apostrophe makes Excel keep these values as text instead of
						' converting them to numbers or dates.
						.Range($"I{Li}").Value = "'" & e.ComptableFormatted
						.Range($"I{Li}:J{Li}").Merge
						.Range($"I{Li + 1}").Value = "'" & e.NumeroCfgFormatted
						.Range($"I{Li + 1}:J{Li + 1}").Merge
						.Range($"I{Li + 2}").Value = "'" & e.DateEffectif.ToShortDateString()
						.Range($"I{Li + 2}:J{Li + 2}").Merge
						.Range($"I{Li + 4}").Value = "'" & e.DateExtraction.ToShortDateString()
						.Range($"I{Li + 4}:J{Li + 4}").Merge

						.Range($"I{Li}:J{Li + 4}").Font.Bold = True
						.Range($"I{Li}:J{Li + 4}").HorizontalAlignment = 2
					End With
					' The builder chosen here must match the cell locator used below, since the
					' pension layout puts every data row one line lower.
					If e.HasPension Then
						BuildTableauAvecPension(xlsSheetTableau, Li, e)
					Else
						BuildTableauStandard(xlsSheetTableau, Li, e)
					End If
					' A herd without animals keeps its blank frame and is reported separately in
					' the closing message.
					If e.Bovins.Count = 0 Then
						nbCheptelsSansBovins += 1
					Else
						' DecompteTout fills the total columns C, E and G; for pension herds the
						' pension-only counts then go into the adjacent D, F and H columns.
						For Each d As EffectifDetailCategorie In e.DecompteTout
							Dim nomCell As String = If(e.HasPension, GiveCellAvecPension(False, d.Categorie.NomCourt, e.CodeModeExtraction, Li), GiveCellStandard(d.Categorie.NomCourt, e.CodeModeExtraction, Li))
							xlsSheetTableau.Range(nomCell).Value = d.NombreBovins
						Next
						If e.HasPension Then
							For Each d As EffectifDetailCategorie In e.DecomptePensionUniquement
								Dim nomCell As String = GiveCellAvecPension(True, d.Categorie.NomCourt, e.CodeModeExtraction, Li)
								xlsSheetTableau.Range(nomCell).Value = d.NombreBovins
							Next
						End If
					End If
					nbEffectifsTraites += 1
				Next
				' Nothing is cleaned up or saved when no herd was visited.
				If nbEffectifsTraites > 0 Then
					For Each xlsBookSheetTableau As Worksheet In xlsBookTableau.Worksheets
						' Deletes sheets whose name begins with Feuil while more than one sheet
						' remains, with alerts muted around each delete so Excel asks for no
						' confirmation.
						If xlsBookSheetTableau.Name.Substring(0, 5) = "Feuil" AndAlso xlsBookTableau.Worksheets.Count > 1 Then
							xls.DisplayAlerts = False
							xlsBookSheetTableau.Delete
							xls.DisplayAlerts = True
						End If
					Next
					' Reorders sheets by name: moving each name, from last to first, in front of
					' sheet 1 leaves them ascending. With sorted names Comptable A and Comptable
					' B, B moves first, then A goes in front of it, giving A, B.
					Dim liste As New List(Of String)
					For Each xlsBookSheetTableau As Worksheet In xlsBookTableau.Worksheets
						liste.Add(xlsBookSheetTableau.Name)
					Next
					liste.Sort()
					Dim k As Int32
					For k = liste.Count - 1 To 0 Step -1
						DirectCast(xlsBookTableau.Worksheets(liste(k)), Worksheet).Move(xlsBookTableau.Worksheets(1))
					Next

					' Automatic calculation is restored and a full recalculation is run, so the
					' SOMME and SI formulas carry computed values in the saved file.
					xls.Calculation = XlCalculation.xlCalculationAutomatic
					xls.CalculateFull()

					' Any previous file is removed first so SaveAs writes a new file at that path.
					If File.Exists(_XlsFileName) Then
						File.Delete(_XlsFileName)
					End If
					xls.DisplayAlerts = False
					' SaveAs is first tried with an explicit file format code; if NetOffice
					' reports a failure, it retries with Excel's default format.
					Try
						xlsBookTableau.SaveAs(_XlsFileName, 56)
					Catch exc As NetOfficeException
						xlsBookTableau.SaveAs(_XlsFileName)
					End Try
				End If

' Cleanup is reached both normally and by the GoTo after a failed workbook creation; the workbook
' is closed without saving because any save has already happened.
Fermeture:
				If xlsSheetTableau IsNot Nothing Then
					xlsSheetTableau = Nothing
				End If
				If xlsBookTableau IsNot Nothing Then
					xlsBookTableau.Close(False)
					xlsBookTableau = Nothing
				End If
			End Using

			' The closing message mentions herds without animals only when there were some.
			If nbCheptelsSansBovins = 0 Then
				UserMessage.MessageInformation("Export vers Excel",
				 $"Fin du traitement d'export en fichier Excel.{Environment.NewLine}{nbEffectifsTraites.ToNumberInvariantString()} cheptel(s) exporté(s) dans le fichier ""{_XlsFileName}"" .")
			Else
				UserMessage.MessageInformation("Export vers Excel",
				 $"Fin du traitement d'export en fichier Excel.{Environment.NewLine}{nbEffectifsTraites.ToNumberInvariantString()} cheptel(s) exporté(s) dans le fichier ""{_XlsFileName}"" dont {nbCheptelsSansBovins.ToNumberInvariantString()} cheptel(s) sans bovins à cette date.")
			End If
		End Sub

		'-------------------------------------------------------------------------------

		Private Shared Sub BuildTableauStandard(xlsSheet As Worksheet, li As Int32, eff As Effectif)
			' Draws the grid without pension columns for the block at row li. Type headers go on
			' li + 7, six male age rows start at li + 8, six female rows plus cows run from li +
			' 14 to li + 20, and totals go on li + 21. ExportXls later writes counts at the rows
			' GiveCellStandard returns, so these offsets must stay in step with it.
			With xlsSheet
				' Entetes vertical
				.Range($"A{li + 8}").Value = "MALE"
				.Range($"A{li + 14}").Value = "FEMELLE"
				.Range($"A{li + 21}").Value = "TOTAL"

				' Entetes horizontal
				.Range($"B{li + 8}").Value = "0 - 3 mois"
				.Range($"B{li + 9}").Value = "3 - 6 mois"
				.Range($"B{li + 10}").Value = "6 - 12 mois"
				.Range($"B{li + 11}").Value = "12 - 18 mois"
				.Range($"B{li + 12}").Value = "18 - 24 mois"
				.Range($"B{li + 13}").Value = "Plus de 24 mois"
				.Range($"B{li + 14}").Value = "0 - 3 mois"
				.Range($"B{li + 15}").Value = "3 - 6 mois"
				.Range($"B{li + 16}").Value = "6 - 12 mois"
				.Range($"B{li + 17}").Value = "12 - 18 mois"
				.Range($"B{li + 18}").Value = "18 - 24 mois"
				.Range($"B{li + 19}").Value = "Plus de 24 mois"
				.Range($"B{li + 20}").Value = "Vache"

				' Entetes type
				.Range($"C{li + 7}").Value = "Type Laitier"
				.Range($"E{li + 7}").Value = "Type Viande"
				.Range($"G{li + 7}").Value = "Type Mixte"
				.Range($"I{li + 7}").Value = "TOTAL"

				.Range($"B{li + 23}").Value = "Données extraites du fichier IPG sous réserve de notification à jour"
				.Range($"B{li + 24}").Value = $"à la date du {eff.DateMajFichierSource.ToShortDateString}"

				' Sommes
				.Range($"C{li + 21}").FormulaLocal = $"=SOMME(C{li + 8}:C{li + 20})"
				.Range($"E{li + 21}").FormulaLocal = $"=SOMME(E{li + 8}:E{li + 20})"
				.Range($"G{li + 21}").FormulaLocal = $"=SOMME(G{li + 8}:G{li + 20})"
				.Range($"I{li + 21}").FormulaLocal = $"=SOMME(I{li + 8}:I{li + 20})"
				.Range($"I{li + 8}").FormulaLocal = $"=SOMME(C{li + 8}:G{li + 13})"
				.Range($"I{li + 14}").FormulaLocal = $"=SOMME(C{li + 14}:G{li + 20})"

				' Mise en forme
				.Range($"A{li + 7}:I{li + 21}").Font.Bold = True
				.Range($"A{li + 7}:I{li + 21}").HorizontalAlignment = 3

				.Range($"A{li + 8}:A{li + 13}").Merge
				.Range($"A{li + 8}:A{li + 13}").Orientation = 90
				.Range($"A{li + 8}:A{li + 13}").VerticalAlignment = 2

				.Range($"A{li + 14}:A{li + 20}").Merge
				.Range($"A{li + 14}:A{li + 20}").Orientation = 90
				.Range($"A{li + 14}:A{li + 20}").VerticalAlignment = 2

				Dim i As Int32
				' Each type pair (C:D, E:F, G:H, I:J) is merged on every row from li + 7 to li +
				' 21, so a count written to C, E or G fills its whole pair.
				For i = 7 To 21
					.Range($"C{li + i}:D{li + i}").Merge
					.Range($"E{li + i}:F{li + i}").Merge
					.Range($"G{li + i}:H{li + i}").Merge
					.Range($"I{li + i}:J{li + i}").Merge
				Next

				' Pas de sous-entete dans le tableau sans pension, c.f. incrémentation i ci-dessus
				' Pour les sommes totales, fusionner sur toute la largeur de la page
				.Range($"I{li + 8}:J{li + 13}").Merge
				.Range($"I{li + 8}:J{li + 13}").VerticalAlignment = 2
				.Range($"I{li + 14}:J{li + 20}").Merge
				.Range($"I{li + 14}:J{li + 20}").VerticalAlignment = 2
				.Range($"A{li + 21}:B{li + 21}").Merge

				' Bordures
				CreateBordure(.Range($"C{li + 7}:H{li + 7}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"I{li + 7}:J{li + 7}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)

				' Bordures autours des titre verticaux
				CreateBordure(.Range($"A{li + 8}:B{li + 13}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"A{li + 14}:B{li + 20}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)

				' Bordures des colonnes de détail
				CreateBordure(.Range($"C{li + 8}:H{li + 13}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"C{li + 14}:H{li + 20}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)

				' Bordures des colonnes de récap
				CreateBordure(.Range($"I{li + 8}:J{li + 13}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"I{li + 14}:J{li + 20}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				' Border final
				CreateBordure(.Range($"A{li + 21}:B{li + 21}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"C{li + 21}:H{li + 21}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"I{li + 21}:J{li + 21}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
			End With
		End Sub

		'-------------------------------------------------------------------------------

		Private Shared Sub BuildTableauAvecPension(xlsSheet As Worksheet, li As Int32, eff As Effectif)
			' Draws the pension layout for the block at row li. Type headers go on li + 7, a
			' Tout/Pens. sub-header on li + 8, male rows on li + 9 to li + 14, female rows and
			' cows on li + 15 to li + 21, totals on li + 22, and notes down to li + 30. Every data
			' row is one below the standard layout, matching GiveCellAvecPension.
			With xlsSheet
				' Entetes vertical
				.Range($"A{li + 9}").Value = "MALE"
				.Range($"A{li + 15}").Value = "FEMELLE"
				.Range($"A{li + 22}").Value = "TOTAL"

				' Entetes horizontal
				.Range($"B{li + 9}").Value = "0 - 3 mois"
				.Range($"B{li + 10}").Value = "3 - 6 mois"
				.Range($"B{li + 11}").Value = "6 - 12 mois"
				.Range($"B{li + 12}").Value = "12 - 18 mois"
				.Range($"B{li + 13}").Value = "18 - 24 mois"
				.Range($"B{li + 14}").Value = "Plus de 24 mois"
				.Range($"B{li + 15}").Value = "0 - 3 mois"
				.Range($"B{li + 16}").Value = "3 - 6 mois"
				.Range($"B{li + 17}").Value = "6 - 12 mois"
				.Range($"B{li + 18}").Value = "12 - 18 mois"
				.Range($"B{li + 19}").Value = "18 - 24 mois"
				.Range($"B{li + 20}").Value = "Plus de 24 mois"
				.Range($"B{li + 21}").Value = "Vache"

				' Entetes type
				.Range($"C{li + 7}").Value = "Type Laitier"
				.Range($"E{li + 7}").Value = "Type Viande"
				.Range($"G{li + 7}").Value = "Type Mixte"
				.Range($"I{li + 7}").Value = "TOTAL"

				.Range($"C{li + 8}").Value = "Tout"
				.Range($"D{li + 8}").Value = "Pens."
				.Range($"E{li + 8}").Value = "Tout"
				.Range($"F{li + 8}").Value = "Pens."
				.Range($"G{li + 8}").Value = "Tout"
				.Range($"H{li + 8}").Value = "Pens."
				.Range($"I{li + 8}").Value = "Tout"
				.Range($"J{li + 8}").Value = "Pens."
				.Range($"K{li + 8}").Value = "En prop."

				.Range($"B{li + 24}").Value = "Pens. : Animaux présents dans le cheptel et dont l'origine d'entrée est une prise en pension"
				.Range($"C{li + 25}").Value = "(A déduire)"
				.Range($"B{li + 27}").Value = "Rappel : Les animaux mis en pension dans un autre cheptel ne figurent pas dans ce tableau"
				.Range($"B{li + 29}").Value = "Données extraites du fichier IPG sous réserve de notification à jour"
				.Range($"B{li + 30}").Value = $"à la date du {eff.DateMajFichierSource.ToShortDateString}"

				' Sommes
				For i As Int32 = 9 To 21
					.Range($"I{li + i}").FormulaLocal = $"=SI((C{li + i}+E{li + i}+G{li + i})<>0;(C{li + i}+E{li + i}+G{li + i});"""")"
					.Range($"J{li + i}").FormulaLocal = $"=SI((D{li + i}+F{li + i}+H{li + i})<>0;(D{li + i}+F{li + i}+H{li + i});"""")"
					.Range($"K{li + i}").FormulaLocal = $"=SI(J{li + i}<>"""";I{li + i}-J{li + i};I{li + i})"
				Next
				' Column totals on li + 22 follow the same rule and stay blank when the column
				' sums to zero.
				.Range($"C{li + 22}").FormulaLocal = $"=SI(SOMME(C{li + 9}:C{li + 21})<>0;SOMME(C{li + 9}:C{li + 21});"""")"
				.Range($"D{li + 22}").FormulaLocal = $"=SI(SOMME(D{li + 9}:D{li + 21})<>0;SOMME(D{li + 9}:D{li + 21});"""")"
				.Range($"E{li + 22}").FormulaLocal = $"=SI(SOMME(E{li + 9}:E{li + 21})<>0;SOMME(E{li + 9}:E{li + 21});"""")"
				.Range($"F{li + 22}").FormulaLocal = $"=SI(SOMME(F{li + 9}:F{li + 21})<>0;SOMME(F{li + 9}:F{li + 21});"""")"
				.Range($"G{li + 22}").FormulaLocal = $"=SI(SOMME(G{li + 9}:G{li + 21})<>0;SOMME(G{li + 9}:G{li + 21});"""")"
				.Range($"H{li + 22}").FormulaLocal = $"=SI(SOMME(H{li + 9}:H{li + 21})<>0;SOMME(H{li + 9}:H{li + 21});"""")"
				.Range($"I{li + 22}").FormulaLocal = $"=SI(SOMME(I{li + 9}:I{li + 21})<>0;SOMME(I{li + 9}:I{li + 21});"""")"
				.Range($"J{li + 22}").FormulaLocal = $"=SI(SOMME(J{li + 9}:J{li + 21})<>0;SOMME(J{li + 9}:J{li + 21});"""")"
				.Range($"K{li + 22}").FormulaLocal = $"=SI(SOMME(K{li + 9}:K{li + 21})<>0;SOMME(K{li + 9}:K{li + 21});"""")"

				' Mise en forme
				.Range($"A{li + 7}:K{li + 22}").Font.Bold = True
				.Range($"A{li + 7}:K{li + 22}").HorizontalAlignment = 3

				' Pension columns and the K column are set apart in small, non-bold italics after
				' the block-wide bold.
				.Range($"D{li + 8}:D{li + 22}").Font.Bold = False
				.Range($"D{li + 8}:D{li + 22}").Font.Italic = True
				.Range($"D{li + 8}:D{li + 22}").Font.Size = 8
				.Range($"F{li + 8}:F{li + 22}").Font.Bold = False
				.Range($"F{li + 8}:F{li + 22}").Font.Italic = True
				.Range($"F{li + 8}:F{li + 22}").Font.Size = 8
				.Range($"H{li + 8}:H{li + 22}").Font.Bold = False
				.Range($"H{li + 8}:H{li + 22}").Font.Italic = True
				.Range($"H{li + 8}:H{li + 22}").Font.Size = 8
				.Range($"J{li + 8}:J{li + 22}").Font.Bold = False
				.Range($"J{li + 8}:J{li + 22}").Font.Italic = True
				.Range($"J{li + 8}:J{li + 22}").Font.Size = 8
				.Range($"K{li + 8}:K{li + 22}").Font.Bold = False
				.Range($"K{li + 8}:K{li + 22}").Font.Italic = True
				.Range($"K{li + 8}:K{li + 22}").Font.Size = 8

				.Range($"A{li + 9}:A{li + 14}").Merge
				.Range($"A{li + 9}:A{li + 14}").Orientation = 90
				.Range($"A{li + 9}:A{li + 14}").VerticalAlignment = 2

				.Range($"A{li + 15}:A{li + 21}").Merge
				.Range($"A{li + 15}:A{li + 21}").Orientation = 90
				.Range($"A{li + 15}:A{li + 21}").VerticalAlignment = 2

				' Only the type header row is merged here; data rows stay split because D, F and H
				' hold their own pension counts.
				.Range($"C{li + 7}:D{li + 7}").Merge
				.Range($"E{li + 7}:F{li + 7}").Merge
				.Range($"G{li + 7}:H{li + 7}").Merge
				.Range($"I{li + 7}:K{li + 7}").Merge

				.Range($"A{li + 22}:B{li + 22}").Merge

				' Bordures
				CreateBordure(.Range($"C{li + 7}:D{li + 8}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"E{li + 7}:F{li + 8}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"G{li + 7}:H{li + 8}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"I{li + 7}:K{li + 8}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)

				' Bordures autours des titre verticaux
				CreateBordure(.Range($"A{li + 9}:B{li + 14}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"A{li + 15}:B{li + 21}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)

				' Bordures des colonnes de détail
				CreateBordure(.Range($"C{li + 9}:D{li + 14}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"E{li + 9}:F{li + 14}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"G{li + 9}:H{li + 14}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"I{li + 9}:K{li + 14}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"C{li + 15}:D{li + 21}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"E{li + 15}:F{li + 21}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"G{li + 15}:H{li + 21}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"I{li + 15}:K{li + 21}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				' Border final
				CreateBordure(.Range($"A{li + 22}:B{li + 22}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"C{li + 22}:D{li + 22}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"E{li + 22}:F{li + 22}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"G{li + 22}:H{li + 22}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
				CreateBordure(.Range($"I{li + 22}:K{li + 22}"), XlBorderWeight.xlThick, XlBorderWeight.xlThin)
			End With
		End Sub

		'-------------------------------------------------------------------------------

		Private Shared Sub CreateBordure(ByRef zone As Range, outerBordWidth As XlBorderWeight, innerBordWidth As XlBorderWeight)
			' Boxes a range: diagonals are cleared, the four edges are drawn at outerBordWidth,
			' and inside lines are drawn at innerBordWidth only where the range has more than one
			' column or row to separate.
			With zone
				.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = XlLineStyle.xlLineStyleNone
				.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = XlLineStyle.xlLineStyleNone

				With .Borders(XlBordersIndex.xlEdgeLeft)
					.LineStyle = XlLineStyle.xlContinuous
					.Weight = outerBordWidth
					.ColorIndex = XlColorIndex.xlColorIndexAutomatic
				End With
				With .Borders(XlBordersIndex.xlEdgeTop)
					.LineStyle = XlLineStyle.xlContinuous
					.Weight = outerBordWidth
					.ColorIndex = XlColorIndex.xlColorIndexAutomatic
				End With
				With .Borders(XlBordersIndex.xlEdgeBottom)
					.LineStyle = XlLineStyle.xlContinuous
					.Weight = outerBordWidth
					.ColorIndex = XlColorIndex.xlColorIndexAutomatic
				End With
				With .Borders(XlBordersIndex.xlEdgeRight)
					.LineStyle = XlLineStyle.xlContinuous
					.Weight = outerBordWidth
					.ColorIndex = XlColorIndex.xlColorIndexAutomatic
				End With

				If zone.Columns.Count > 1 Then
					With .Borders(XlBordersIndex.xlInsideVertical)
						.LineStyle = XlLineStyle.xlContinuous
						.Weight = innerBordWidth
						.ColorIndex = XlColorIndex.xlColorIndexAutomatic
					End With
				End If
				If zone.Rows.Count > 1 Then
					With .Borders(XlBordersIndex.xlInsideHorizontal)
						.LineStyle = XlLineStyle.xlContinuous
						.Weight = innerBordWidth
						.ColorIndex = XlColorIndex.xlColorIndexAutomatic
					End With
				End If
			End With
		End Sub

		'-------------------------------------------------------------------------------

		Private Shared Function GiveCellStandard(sNomCourt As String, sMode As String, Li As Int32) As String
			' Maps a category short name to a cell address in the standard layout. The last two
			' characters choose the type column, and everything before the final three characters
			' chooses the row. For example, MAL_3_6_LA with Li = 32 gives column C and row 32 + 9,
			' so C41. Unrecognised codes throw; any mode other than CFG67 returns an empty string.
			Dim srow_offset As String = String.Empty
			Dim scol_offset As String = String.Empty
			If sMode = "CFG67" Then
				Select Case sNomCourt.Substring(sNomCourt.Length - 2)
					Case "LA"
						scol_offset = "C"
					Case "VA"
						scol_offset = "E"
					Case "MI"
						scol_offset = "G"
					Case Else
						Throw New InvalidOperationException($"La valeur de colonne '{sNomCourt.Substring(sNomCourt.Length - 2)}' n'est pas reconnue")
				End Select
				Select Case sNomCourt.Substring(0, sNomCourt.Length - 3)
					Case "MAL_0_3"
						srow_offset = (Li + 8).ToNumberInvariantString()
					Case "MAL_3_6"
						srow_offset = (Li + 9).ToNumberInvariantString()
					Case "MAL_6_12"
						srow_offset = (Li + 10).ToNumberInvariantString()
					Case "MAL_12_18"
						srow_offset = (Li + 11).ToNumberInvariantString()
					Case "MAL_18_24"
						srow_offset = (Li + 12).ToNumberInvariantString()
					Case "MAL_24"
						srow_offset = (Li + 13).ToNumberInvariantString()
					Case "GEN_0_3"
						srow_offset = (Li + 14).ToNumberInvariantString()
					Case "GEN_3_6"
						srow_offset = (Li + 15).ToNumberInvariantString()
					Case "GEN_6_12"
						srow_offset = (Li + 16).ToNumberInvariantString()
					Case "GEN_12_18"
						srow_offset = (Li + 17).ToNumberInvariantString()
					Case "GEN_18_24"
						srow_offset = (Li + 18).ToNumberInvariantString()
					Case "GEN_24"
						srow_offset = (Li + 19).ToNumberInvariantString()
					Case "VACHE"
						srow_offset = (Li + 20).ToNumberInvariantString()
					Case Else
						Throw New InvalidOperationException($"La valeur de ligne '{sNomCourt.Substring(0, sNomCourt.Length - 3)}' n'est pas reconnue")
				End Select
			End If
			Return scol_offset & srow_offset
		End Function

		'-------------------------------------------------------------------------------

		Private Shared Function GiveCellAvecPension(isPension As Boolean, sNomCourt As String, sMode As String, Li As Int32) As String
			Dim srow_offset As String = String.Empty
			Dim scol_offset As String = String.Empty
			If sMode = "CFG67" Then
				Select Case sNomCourt.Substring(sNomCourt.Length - 2)
					Case "LA"
						scol_offset = If(isPension = False, "C", "D")
					Case "VA"
						scol_offset = If(isPension = False, "E", "F")
					Case "MI"
						scol_offset = If(isPension = False, "G", "H")
					Case Else
						Throw New InvalidOperationException($"La valeur de colonne '{sNomCourt.Substring(sNomCourt.Length - 2)}' n'est pas reconnue")
				End Select
				Select Case sNomCourt.Substring(0, sNomCourt.Length - 3)
					Case "MAL_0_3"
						srow_offset = (Li + 9).ToNumberInvariantString()
					Case "MAL_3_6"
						srow_offset = (Li + 10).ToNumberInvariantString()
					Case "MAL_6_12"
						srow_offset = (Li + 11).ToNumberInvariantString()
					Case "MAL_12_18"
						srow_offset = (Li + 12).ToNumberInvariantString()
					Case "MAL_18_24"
						srow_offset = (Li + 13).ToNumberInvariantString()
					Case "MAL_24"
						srow_offset = (Li + 14).ToNumberInvariantString()
					Case "GEN_0_3"
						srow_offset = (Li + 15).ToNumberInvariantString()
					Case "GEN_3_6"
						srow_offset = (Li + 16).ToNumberInvariantString()
					Case "GEN_6_12"
						srow_offset = (Li + 17).ToNumberInvariantString()
					Case "GEN_12_18"
						srow_offset = (Li + 18).ToNumberInvariantString()
					Case "GEN_18_24"
						srow_offset = (Li + 19).ToNumberInvariantString()
					Case "GEN_24"
						srow_offset = (Li + 20).ToNumberInvariantString()
					Case "VACHE"
						srow_offset = (Li + 21).ToNumberInvariantString()
					Case Else
						Throw New InvalidOperationException($"La valeur de ligne '{sNomCourt.Substring(0, sNomCourt.Length - 3)}' n'est pas reconnue")
				End Select
			End If
			Return scol_offset & srow_offset
		End Function

		'-------------------------------------------------------------------------------

	End Class

End Namespace
