' Writes a collection of invoices for one contribution type into a new Excel workbook through
' NetOffice automation and saves it under a given file name. The constructor only stores the file
' name, contribution type and invoices, and CreateFile does all the work in one pass. That pass
' starts a hidden Excel instance, adds a workbook, takes its first sheet, writes a header row and
' then one row per invoice, draws borders, autofits the columns and saves. Hourglass cursor,
' status text and progress bar come from the BaseUIModel base. A failure opening the workbook or
' the sheet jumps to a shared cleanup label.
Imports Lordaren.Facturation.Objets
Imports GallaTor.UI.Core
Imports NetOffice.ExcelApi.Enums

Namespace Facturation.Process.Export
    Public NotInheritable Class CotisationListeComptaVersXls
        Inherits BaseUIModel

        Private ReadOnly _Factures As FactureCollection
        Private ReadOnly _NomFichier As String
        Private ReadOnly _TypeCotis As TypeCotisation

        Public Sub New(nomFichier As String, typeCotis As TypeCotisation, factures As FactureCollection)
            MyBase.New()

            _NomFichier = nomFichier
            _TypeCotis = typeCotis
            _Factures = factures
        End Sub

        ''' <summary>
        ''' Returns True only once SaveAs has run; a COMException from Workbooks.Add or
        ''' Worksheets(1) shows a message and returns False. Exceptions from later steps are not
        ''' caught here, but the Using block still disposes the Excel application.
        ''' </summary>
        Public Function CreateFile() As Boolean

            Dim fichierEcrit As Boolean = False
            Using excel As New NetOffice.ExcelApi.Application
                Dim myworkbook As NetOffice.ExcelApi.Workbook = Nothing
                Dim workSheet As NetOffice.ExcelApi.Worksheet = Nothing

                excel.Visible = False
                ' With alerts off Excel shows no prompt, for instance when SaveAs meets an
                ' existing file of the same name.
                excel.DisplayAlerts = False

                Try
                    myworkbook = excel.Workbooks.Add()
                Catch ex As System.Runtime.InteropServices.COMException
                    UserMessage.MessageCritical("Erreur de chargement !", "Excel n'a pas pu ouvrir un nouveau classeur.")
                    GoTo FIN
                End Try
                Try
                    workSheet = CType(myworkbook.Worksheets(1), NetOffice.ExcelApi.Worksheet)
                Catch ex As System.Runtime.InteropServices.COMException
                    UserMessage.MessageCritical("Erreur de chargement !", "Aucune feuille de calcul ne peut être chargée.")
                    GoTo FIN
                End Try

                MyBase.CursorSetHourglass()
                MyBase.StatusSetInfo(FormIcons.Import, "Ecriture du fichier Excel ...")
                ' The maximum counts the header row plus one step per invoice; the loop passes
                ' values 1 to Count.
                MyBase.ProgressBarInitialize(_Factures.Count + 1)

                Dim dateheure As DateTime = Date.Now
                ' Slashes and colons are replaced because Excel rejects them in sheet names, so a
                ' date like dd/MM/yyyy becomes dd-MM-yyyy and HH:mm becomes HHhmm.
                workSheet.Name = "Cotis. " & _TypeCotis.LibelleCampagne & " | " &
                                 dateheure.ToShortDateString.Replace("/", "-") & " " & dateheure.ToShortTimeString.Replace(":", "h")

                ' Starts on the header row; after the loop it holds Count + 1, the last written
                ' row, which bounds the bordered range below.
                Dim numLigne As Integer = 1
                workSheet.Cells(numLigne, 1).Value2 = "N° Ordre"
                workSheet.Cells(numLigne, 2).Value2 = "N° Cheptel"
                workSheet.Cells(numLigne, 3).Value2 = "Destinataire1"
                workSheet.Cells(numLigne, 4).Value2 = "Destinataire2"
                workSheet.Cells(numLigne, 5).Value2 = "Compl.Adresse"
                workSheet.Cells(numLigne, 6).Value2 = "Adresse"
                workSheet.Cells(numLigne, 7).Value2 = "Dist. Speciale"
                workSheet.Cells(numLigne, 8).Value2 = "C. Postal"
                workSheet.Cells(numLigne, 9).Value2 = "Commune"
                workSheet.Cells(numLigne, 10).Value2 = "Total"
                workSheet.Cells(numLigne, 11).Value2 = "Statut"
                workSheet.Cells(numLigne, 12).Value2 = "Payé par"
                workSheet.Cells(numLigne, 13).Value2 = "Date"
                workSheet.Cells(numLigne, 14).Value2 = "N° Titre"

                For Each facts In _Factures
                    MyBase.ProgressBarSetValue(numLigne)
                    numLigne += 1
                    ' The leading apostrophe makes Excel store the value as text, so a code such
                    ' as 01000 keeps its leading zero instead of becoming the number 1000.
                    workSheet.Cells(numLigne, 1).Value2 = "'" & facts.LibelleNumeroOrdre
                    workSheet.Cells(numLigne, 2).Value2 = facts.NumeroTiers.Numero
                    workSheet.Cells(numLigne, 3).Value2 = facts.Destinataire1
                    workSheet.Cells(numLigne, 4).Value2 = facts.Destinataire2
                    workSheet.Cells(numLigne, 5).Value2 = facts.ComplementAdresse
                    workSheet.Cells(numLigne, 6).Value2 = facts.AdresseVoie
                    workSheet.Cells(numLigne, 7).Value2 = facts.DistributionSpeciale
                    workSheet.Cells(numLigne, 8).Value2 = "'" & facts.CodePostal
                    workSheet.Cells(numLigne, 9).Value2 = facts.Commune
                    workSheet.Cells(numLigne, 10).Value2 = facts.MontantTotal
                    workSheet.Cells(numLigne, 10).NumberFormat = "#,##0.00 €"
                    workSheet.Cells(numLigne, 11).Value2 = facts.LibelleStatutCourt
                    workSheet.Cells(numLigne, 12).Value2 = facts.LibelleModePaiement
                    ' The format is set on every row, but the value is written only when the date
                    ' differs from Nothing, the type's default, so an unset date leaves the cell
                    ' blank.
                    workSheet.Cells(numLigne, 13).NumberFormat = "dd/mm/yyyy"
                    If facts.DateValidationBordereau <> Nothing Then
                        workSheet.Cells(numLigne, 13).Value2 = facts.DateValidationBordereau
                    End If
                    workSheet.Cells(numLigne, 14).Value2 = "'" & facts.LibelleNumeroTitre
                Next

                ' Covers columns 1 to 14 from the header to the last row; with an empty collection
                ' only the header row gets borders.
                Dim cr As NetOffice.ExcelApi.Range = workSheet.Range(
                    workSheet.Cells(1, 1),
                    workSheet.Cells(numLigne, 14))
                cr.Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                cr.Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                cr.Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                cr.Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                cr.Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                cr.Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous

                workSheet.Select()
                ' Application.Columns refers to the active sheet, which is why the sheet is
                ' selected first.
                excel.Columns.AutoFit()

                myworkbook.SaveAs(_NomFichier)
                fichierEcrit = True

                MyBase.ProgressBarReset()
                MyBase.StatusClearInfo()
                MyBase.CursorSetDefaut()
' Reached both after a successful save and through GoTo on error; the workbook is closed without
' saving, either because SaveAs already wrote it or because nothing was written.
FIN:
                'ne pas recreer d'instance d'objet en libérant les anciennes !
                If (workSheet IsNot Nothing) Then workSheet = Nothing
                If (myworkbook IsNot Nothing) Then
                    myworkbook.Close(SaveChanges:=False)
                    myworkbook = Nothing
                End If
            End Using

            Return fichierEcrit
        End Function
    End Class
End Namespace
