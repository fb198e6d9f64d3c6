' Exports a collection of invoices to an Excel workbook through NetOffice automation of a hidden
' Excel instance. The constructor only stores the target path and the invoices. CreateFile does
' all the work: it calls ScanArticles to gather the distinct tariff articles, writes two header
' rows, then one row per invoice, adds borders, autofits the columns and saves in the strict Open
' XML format. The header columns and the per-invoice cell positions both come from the same
' article order, so ScanArticles must run before either is written.
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Objets

Namespace Facturation.Process.Export
  Public NotInheritable Class CotisationListeVersXls
    Inherits BaseUIModel

#Region " Variables "

    Private ReadOnly _Factures As FactureCollection
    Private ReadOnly _NomFichier As String

    ''' <summary>
    ''' Keyed by CodeTarifArticle with the TarifArticle as value, in order of first appearance; that
    ''' order fixes the left-to-right order of the four-column tariff blocks.
    ''' </summary>
    Private _DicArticles As Specialized.OrderedDictionary

#End Region

#Region " Constructeurs "

    ''' <summary>
    ''' Nothing is validated or computed here; CreateFile can be called more than once because
    ''' ScanArticles rebuilds the article dictionary each time.
    ''' </summary>
    Public Sub New(ByVal nomFichier As String,
                   ByVal factures As FactureCollection)
      _NomFichier = nomFichier
      _Factures = factures
    End Sub

#End Region

#Region " Méthodes publiques "

    ''' <summary>
    ''' Rows 1 and 2 hold the headers and invoices start at row 3. Columns 1 to 27 are fixed and
    ''' tariff blocks start at column 28. This returns True once the workbook is saved, False
    ''' after the load error messages below.
    ''' </summary>
    Public Function CreateFile() As Boolean
      ' Stays False if either COM step below fails, because both failures jump straight to
      ' Liberation.
      Dim fichierEcrit As Boolean = False
      Using xlsApp As New NetOffice.ExcelApi.Application()
        Dim xlsWorkBook As NetOffice.ExcelApi.Workbook = Nothing
        Dim xlsWorkSheet As NetOffice.ExcelApi.Worksheet = Nothing

        xlsApp.Visible = False
        ' With alerts off, Excel shows no prompts, including the overwrite confirmation that
        ' SaveAs would otherwise raise for an existing file.
        xlsApp.DisplayAlerts = False

        ' Créer une nouvelle feuille de calcul 
        Try
          xlsWorkBook = xlsApp.Workbooks.Add
        Catch ex As System.Runtime.InteropServices.COMException
          UserMessage.MessageCritical("Erreur de chargement !",
                                      "Excel n'a pas pu ouvrir un nouveau classeur.")
          ' The jump happens before the hourglass, status and progress bar are set, so the UI
          ' needs no reset on this path.
          GoTo Liberation
        End Try

        ' Définit la première feuille de calcul 
        Try
          xlsWorkSheet = xlsWorkBook.Worksheets.Item(1)
        Catch ex As System.Runtime.InteropServices.COMException
          UserMessage.MessageCritical("Erreur de chargement !",
                                      "Aucune feuille de calcul ne peut être chargée.")
          GoTo Liberation
        End Try

        Me.CursorSetHourglass()
        Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Import,
                         "Ecriture du fichier Excel ...")

        ' The bar's maximum is Count + 2, and the loop reports values from 2 to Count + 1. With 3
        ' invoices the maximum is 5 and the reported values are 2, 3 and 4.
        Me.ProgressBarInitialize(_Factures.Count + 2)

        ' Donne un nom à la première feuille de calcul 
        xlsWorkSheet.Name = "ListeCotisations"

        ' Must come before the header block, which reads _DicArticles to lay out the tariff
        ' columns.
        ScanArticles()

        Dim rowIndex As Integer = 1
        Dim colIndex As Integer

        ' Créer les en-têtes de colonne 
        xlsWorkSheet.Cells(rowIndex, 1).Value2 = "Cotisation"
        ' Single-level headers span rows 1 and 2 vertically, while the two address groups are
        ' merged across seven columns and carry their sub-headings in row 2.
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 1),
                           xlsWorkSheet.Cells(rowIndex + 1, 1)).Merge()
        xlsWorkSheet.Cells(rowIndex, 2).Value2 = "Campagne"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 2),
                           xlsWorkSheet.Cells(rowIndex + 1, 2)).Merge()
        xlsWorkSheet.Cells(rowIndex, 3).Value2 = "NumOrdre"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 3),
                           xlsWorkSheet.Cells(rowIndex + 1, 3)).Merge()
        xlsWorkSheet.Cells(rowIndex, 4).Value2 = "NumCheptel"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 4),
                           xlsWorkSheet.Cells(rowIndex + 1, 4)).Merge()
        xlsWorkSheet.Cells(rowIndex, 5).Value2 = "Adresse de facturation"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 5),
                           xlsWorkSheet.Cells(rowIndex, 11)).Merge()
        xlsWorkSheet.Cells(rowIndex + 1, 5).Value2 = "Destinataire1"
        xlsWorkSheet.Cells(rowIndex + 1, 6).Value2 = "Destinataire2"
        xlsWorkSheet.Cells(rowIndex + 1, 7).Value2 = "ComplAdresse"
        xlsWorkSheet.Cells(rowIndex + 1, 8).Value2 = "Adresse"
        xlsWorkSheet.Cells(rowIndex + 1, 9).Value2 = "DistSpeciale"
        xlsWorkSheet.Cells(rowIndex + 1, 10).Value2 = "CPostal"
        xlsWorkSheet.Cells(rowIndex + 1, 11).Value2 = "Commune"
        xlsWorkSheet.Cells(rowIndex, 12).Value2 = "Adresse courrier"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 12),
                           xlsWorkSheet.Cells(rowIndex, 18)).Merge()
        xlsWorkSheet.Cells(rowIndex + 1, 12).Value2 = "Destinataire1"
        xlsWorkSheet.Cells(rowIndex + 1, 13).Value2 = "Destinataire2"
        xlsWorkSheet.Cells(rowIndex + 1, 14).Value2 = "ComplAdresse"
        xlsWorkSheet.Cells(rowIndex + 1, 15).Value2 = "Adresse"
        xlsWorkSheet.Cells(rowIndex + 1, 16).Value2 = "DistSpeciale"
        xlsWorkSheet.Cells(rowIndex + 1, 17).Value2 = "CPostal"
        xlsWorkSheet.Cells(rowIndex + 1, 18).Value2 = "Commune"
        xlsWorkSheet.Cells(rowIndex, 19).Value2 = "Annulé"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 19),
                           xlsWorkSheet.Cells(rowIndex + 1, 19)).Merge()
        xlsWorkSheet.Cells(rowIndex, 20).Value2 = "NbBovins"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 20),
                           xlsWorkSheet.Cells(rowIndex + 1, 20)).Merge()
        xlsWorkSheet.Cells(rowIndex, 21).Value2 = "HT"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 21),
                           xlsWorkSheet.Cells(rowIndex + 1, 21)).Merge()
        xlsWorkSheet.Cells(rowIndex, 22).Value2 = "TVA"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 22),
                           xlsWorkSheet.Cells(rowIndex + 1, 22)).Merge()
        xlsWorkSheet.Cells(rowIndex, 23).Value2 = "TTC"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 23),
                           xlsWorkSheet.Cells(rowIndex + 1, 23)).Merge()
        xlsWorkSheet.Cells(rowIndex, 24).Value2 = "Statut"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 24),
                           xlsWorkSheet.Cells(rowIndex + 1, 24)).Merge()
        xlsWorkSheet.Cells(rowIndex, 25).Value2 = "ModePaiement"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 25),
                           xlsWorkSheet.Cells(rowIndex + 1, 25)).Merge()
        xlsWorkSheet.Cells(rowIndex, 26).Value2 = "DatePaiement"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 26),
                           xlsWorkSheet.Cells(rowIndex + 1, 26)).Merge()
        xlsWorkSheet.Cells(rowIndex, 27).Value2 = "N° Remise"
        xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, 27),
                           xlsWorkSheet.Cells(rowIndex + 1, 27)).Merge()

        ' Maps a tariff's IdTarifArticle to its block position, so each invoice row can find its
        ' columns. The lookup at the article loop uses each article's CodeTarifArticle as the key,
        ' so the two values must match, or the indexer throws KeyNotFoundException.
        Dim cptArticle As New Generic.Dictionary(Of Integer, Integer)
        ' Each tariff takes four columns. With two tariffs, the blocks are 28 to 31 and 32 to 35,
        ' colStart ends at 36, and colIndex becomes 35.
        Dim colStart As Integer = 28

        For i = 0 To (_DicArticles.Count - 1)
          Dim tarifArticle As TarifArticle = DirectCast(_DicArticles(i), TarifArticle)
          cptArticle.Add(tarifArticle.IdTarifArticle, i)
          xlsWorkSheet.Cells(rowIndex, colStart).Value2 = tarifArticle.Libelle
          xlsWorkSheet.Range(xlsWorkSheet.Cells(rowIndex, colStart),
                             xlsWorkSheet.Cells(rowIndex, colStart + 3)).Merge()
          xlsWorkSheet.Cells(rowIndex + 1, colStart).Value2 = "Nb."
          xlsWorkSheet.Cells(rowIndex + 1, colStart + 1).Value2 = "HT"
          xlsWorkSheet.Cells(rowIndex + 1, colStart + 2).Value2 = "TVA"
          xlsWorkSheet.Cells(rowIndex + 1, colStart + 3).Value2 = "TTC"
          colStart += 4
        Next

        ' Last used column, used for the border range. With no articles, it is 27.
        colIndex = colStart - 1

        ' Points at the second header row; the loop increments before writing, so the first
        ' invoice lands on row 3.
        rowIndex += 1

        For Each o As Facture In _Factures
          Dim cotisation As Cotisation = o.ComplementCotisation
          Dim typeCotisation As TypeCotisation = Nothing

          ' This guard protects this assignment. The writes below that need a ComplementCotisation
          ' or a TypeCotisation leave their cells empty when it is missing.
          If cotisation IsNot Nothing Then
            typeCotisation = cotisation.TypeCotisation
          End If

          ' The progress is reported before the increment, so the value is the row just finished
          ' (2 for the first invoice).
          Me.ProgressBarSetValue(rowIndex)
          rowIndex += 1

          If typeCotisation IsNot Nothing Then
            xlsWorkSheet.Cells(rowIndex, 1).Value2 = typeCotisation.Libelle
            ' The leading apostrophe makes Excel store the value as text, keeping leading zeros
            ' and preventing conversion to a number; the same applies to the order number and the
            ' postal codes.
            xlsWorkSheet.Cells(rowIndex, 2).Value2 = "'" & typeCotisation.Campagne.Notation4Chiffres
          End If
          xlsWorkSheet.Cells(rowIndex, 3).Value2 = "'" & o.LibelleNumeroOrdre
          xlsWorkSheet.Cells(rowIndex, 4).Value2 = o.NumeroTiers.Numero
          xlsWorkSheet.Cells(rowIndex, 5).Value2 = o.Destinataire1
          xlsWorkSheet.Cells(rowIndex, 6).Value2 = o.Destinataire2
          xlsWorkSheet.Cells(rowIndex, 7).Value2 = o.ComplementAdresse
          xlsWorkSheet.Cells(rowIndex, 8).Value2 = o.AdresseVoie
          xlsWorkSheet.Cells(rowIndex, 9).Value2 = o.DistributionSpeciale
          xlsWorkSheet.Cells(rowIndex, 10).Value2 = "'" & o.CodePostal
          xlsWorkSheet.Cells(rowIndex, 11).Value2 = o.Commune

          ' The mail address comes from the invoice's Tiers, unlike columns 5 to 11, which are
          ' read from the billing fields on the invoice itself.
          Dim iadresse As GallaTor.Objets.Core.IAdresse = o.Tiers.AdresseCourrier
          xlsWorkSheet.Cells(rowIndex, 12).Value2 = iadresse.Destinataire1
          xlsWorkSheet.Cells(rowIndex, 13).Value2 = iadresse.Destinataire2
          xlsWorkSheet.Cells(rowIndex, 14).Value2 = iadresse.ComplementAdresse
          xlsWorkSheet.Cells(rowIndex, 15).Value2 = iadresse.AdresseVoie
          xlsWorkSheet.Cells(rowIndex, 16).Value2 = iadresse.DistributionSpeciale
          xlsWorkSheet.Cells(rowIndex, 17).Value2 = "'" & iadresse.CodePostal
          xlsWorkSheet.Cells(rowIndex, 18).Value2 = iadresse.Commune

          xlsWorkSheet.Cells(rowIndex, 19).Value2 = If(o.Annule = True, "Oui", "Non")
          If cotisation IsNot Nothing Then
            ' Reads the same object held in cotisation, so the guard above covers it.
            xlsWorkSheet.Cells(rowIndex, 20).Value2 = o.ComplementCotisation.NombreBovins
          End If

          xlsWorkSheet.Cells(rowIndex, 21).Value2 = o.Net.HT
          ' The euro number format is applied cell by cell to each amount written, here and in the
          ' tariff blocks.
          xlsWorkSheet.Cells(rowIndex, 21).NumberFormat = "#,##0.00 €"
          xlsWorkSheet.Cells(rowIndex, 22).Value2 = o.Net.Tva
          xlsWorkSheet.Cells(rowIndex, 22).NumberFormat = "#,##0.00 €"
          xlsWorkSheet.Cells(rowIndex, 23).Value2 = o.Net.Ttc
          xlsWorkSheet.Cells(rowIndex, 23).NumberFormat = "#,##0.00 €"

          xlsWorkSheet.Cells(rowIndex, 24).Value2 = o.LibelleStatutCourt
          xlsWorkSheet.Cells(rowIndex, 25).Value2 = o.LibelleModePaiement
          ' The date format is applied even when no date follows, so a later entry in that cell is
          ' shown as a date.
          xlsWorkSheet.Cells(rowIndex, 26).NumberFormat = "dd/mm/yyyy"
          ' Invoices whose DateValidationBordereau equals Nothing leave this cell empty.
          If o.DateValidationBordereau <> Nothing Then
            xlsWorkSheet.Cells(rowIndex, 26).Value2 = o.DateValidationBordereau
          End If
          xlsWorkSheet.Cells(rowIndex, 27).Value2 = o.NumeroRemiseBordereau

          ' Only the blocks of tariffs present on this invoice are filled; the others stay blank.
          ' Two articles with the same tariff on one invoice write to the same block, so the later
          ' one's values remain.
          For Each a As Article In o.Articles
            Dim intIndex2 As Integer = cptArticle(a.CodeTarifArticle)
            ' Must mirror the header layout: block i starts at 28 + 4i, so index 1 gives columns
            ' 32 to 35.
            Dim intIndex3 As Integer = 28 + (intIndex2 * 4)

            xlsWorkSheet.Cells(rowIndex, intIndex3).Value2 = a.NombreElement
            xlsWorkSheet.Cells(rowIndex, intIndex3 + 1).Value2 = a.Net.HT
            xlsWorkSheet.Cells(rowIndex, intIndex3 + 1).NumberFormat = "#,##0.00 €"
            xlsWorkSheet.Cells(rowIndex, intIndex3 + 2).Value2 = a.Net.Tva
            xlsWorkSheet.Cells(rowIndex, intIndex3 + 2).NumberFormat = "#,##0.00 €"
            xlsWorkSheet.Cells(rowIndex, intIndex3 + 3).Value2 = a.Net.Ttc
            xlsWorkSheet.Cells(rowIndex, intIndex3 + 3).NumberFormat = "#,##0.00 €"
          Next

        Next

        ' Spans from A1 to the last invoice row and the last tariff column, so every header and
        ' data cell gets both outer and inner borders.
        Dim xlsRange As NetOffice.ExcelApi.Range = xlsWorkSheet.Range(xlsWorkSheet.Cells(1, 1), xlsWorkSheet.Cells(rowIndex, colIndex))
        xlsRange.Borders(NetOffice.ExcelApi.Enums.XlBordersIndex.xlEdgeLeft).LineStyle = NetOffice.ExcelApi.Enums.XlLineStyle.xlContinuous
        xlsRange.Borders(NetOffice.ExcelApi.Enums.XlBordersIndex.xlEdgeRight).LineStyle = NetOffice.ExcelApi.Enums.XlLineStyle.xlContinuous
        xlsRange.Borders(NetOffice.ExcelApi.Enums.XlBordersIndex.xlEdgeTop).LineStyle = NetOffice.ExcelApi.Enums.XlLineStyle.xlContinuous
        xlsRange.Borders(NetOffice.ExcelApi.Enums.XlBordersIndex.xlEdgeBottom).LineStyle = NetOffice.ExcelApi.Enums.XlLineStyle.xlContinuous
        xlsRange.Borders(NetOffice.ExcelApi.Enums.XlBordersIndex.xlInsideHorizontal).LineStyle = NetOffice.ExcelApi.Enums.XlLineStyle.xlContinuous
        xlsRange.Borders(NetOffice.ExcelApi.Enums.XlBordersIndex.xlInsideVertical).LineStyle = NetOffice.ExcelApi.Enums.XlLineStyle.xlContinuous

        ' Activer la feuille de calcul 
        xlsWorkSheet.Select()

        ' Ajuster la largeur des colonnes 
        xlsApp.Columns.AutoFit()

        ' Enregistrer le classeur avec le nom donné 
        xlsWorkBook.SaveAs(_NomFichier, NetOffice.ExcelApi.Enums.XlFileFormat.xlOpenXMLStrictWorkbook)
        ' Reached only when SaveAs returns; exceptions from the writing steps or from SaveAs are
        ' not caught here and leave through the Using block without passing Liberation.
        fichierEcrit = True

        ' These calls undo the hourglass, status and progress set earlier; only the success path
        ' reaches them.
        Me.ProgressBarReset()
        Me.StatusClearInfo()
        Me.CursorSetDefaut()

' Reached both by normal flow after the save and by the two GoTo jumps on load failure.
Liberation:
        ' Libération des variables 
        If xlsWorkSheet IsNot Nothing Then
          xlsWorkSheet = Nothing
        End If

        If xlsWorkBook IsNot Nothing Then
          ' Closing with False does not save again: after a successful SaveAs the file is already
          ' written, and on a failure path the unsaved workbook is discarded.
          xlsWorkBook.Close(False)
          xlsWorkBook = Nothing
        End If

      End Using

      ' The End Using above has already disposed the NetOffice application object, whichever path
      ' led here.
      Return fichierEcrit
    End Function

#End Region

#Region "Méthodes privées"

    ''' <summary>
    ''' Walks every article of every invoice and keeps the first TarifArticle seen for each code.
    ''' For invoices with codes A, B and then B, C, the order is A, B, C. An empty invoice
    ''' collection gives an empty dictionary, and then no tariff columns.
    ''' </summary>
    Private Sub ScanArticles()
      _DicArticles = New Specialized.OrderedDictionary
      Dim xFacture As Facture
      For Each xFacture In _Factures
        For Each o As Article In xFacture.Articles
          If _DicArticles.Contains(o.CodeTarifArticle) = False Then
            _DicArticles.Add(o.CodeTarifArticle, o.TarifArticle)
          End If
        Next
      Next
    End Sub

#End Region

  End Class
End Namespace
