' Exports the invoices of one Bordereau to a new, hidden Excel workbook through NetOffice and
' saves it under the file name given to the constructor. CreateFile runs its steps in a fixed
' order: open a workbook, take its first sheet, write a header row and one row per invoice, draw
' the grid, autofit, save, then close. Each load step sets chargementOk only on success, so a
' failure skips all writing and the method returns False after showing a critical message.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Office = NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums

Namespace Process.Export
    Public NotInheritable Class BordereauListeComptaVersXls
        Private ReadOnly _Bord As Objets.Bordereau
        Private ReadOnly _NomFichier As String

        Public Sub New(nomFichier As String, bord As Objets.Bordereau)
            _NomFichier = nomFichier
            _Bord = bord
        End Sub

        ''' <summary>
        ''' Returns whether both the workbook and its first sheet could be loaded; the value is
        ''' returned after the cleanup below has run.
        ''' </summary>
        Public Function CreateFile() As Boolean
            Using app As New Office.Application()
                Dim wb As Office.Workbook = Nothing
                Dim ws As Office.Worksheet = Nothing

                app.Visible = False
                app.DisplayAlerts = False

                Dim rowIndex As Integer
                Dim chargementOk As Boolean = False

                Try
                    wb = app.Workbooks.Add()
                    chargementOk = True
                Catch comE8 As System.Runtime.InteropServices.COMException
                    UserMessage.MessageCritical("Erreur de chargement !", "Excel n'a pas pu ouvrir un nouveau classeur.")
                End Try

                If chargementOk Then
                    ' Reset so that the returned value also reflects whether the first sheet could
                    ' be taken.
                    chargementOk = False
                    Try
                        ws = CType(wb.Worksheets(1), Office.Worksheet)
                        chargementOk = True
                    Catch comE As System.Runtime.InteropServices.COMException
                        UserMessage.MessageCritical("Erreur de chargement !", "Aucune feuille de calcul ne peut être chargée.")
                    End Try
                End If

                If chargementOk Then
                    ws.Name = "Bordereau " & _Bord.LibelleNumeroBordereauComplet


                    rowIndex = 1

                    ' entete
                    ws.Cells(rowIndex, 1).Value2 = "Rang"
                    ws.Cells(rowIndex, 2).Value2 = "Nom Tiers"
                    ws.Cells(rowIndex, 3).Value2 = "Montant"
                    ws.Cells(rowIndex, 4).Value2 = "Objet"

                    ' corps

                    Dim lstFact = From fact In _Bord.Factures
                                  Order By fact.DateValidationBordereau
                    ' Invoices are written in ascending DateValidationBordereau order, so the rank
                    ' column follows that order.
                    For Each fact In lstFact
                        rowIndex += 1

                        ' Rank is rowIndex - 1 because row 1 holds the header: with three
                        ' invoices, rows 2, 3 and 4 get ranks 1, 2 and 3.
                        ws.Cells(rowIndex, 1).Value2 = (rowIndex - 1)
                        ws.Cells(rowIndex, 2).Value2 = (fact.Tiers.DenominationTiers)
                        ws.Cells(rowIndex, 3).Value2 = (fact.MontantTotal.Arrondi(2))
                        ws.Cells(rowIndex, 4).Value2 = (_Bord.LibelleTypeCotisation)
                    Next

                    ' rowIndex is now the last written row, so the grid covers header and body:
                    ' three invoices give A1:D4, and no invoices leave only the header row A1:D1.
                    With ws.Range(ws.Cells(1, 1), ws.Cells(rowIndex, 4))
                        .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                        .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                        .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                        .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                        .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                        .Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
                    End With

                    ws.Select()
                    app.Columns.AutoFit()

                    Try
                        ' Saves in the Excel 97-2003 format first; if Excel rejects that with a
                        ' COM error, saves again with its default format.
                        wb.SaveAs(_NomFichier, XlFileFormat.xlExcel8)
                    Catch ex As System.Runtime.InteropServices.COMException
                        wb.SaveAs(_NomFichier)
                    End Try
                End If

                If ws IsNot Nothing Then
                    ws = Nothing
                End If
                ' Closes without saving further changes; the Using block then disposes the Excel
                ' application.
                If wb IsNot Nothing Then
                    wb.Close(False)
                    wb = Nothing
                End If

                Return chargementOk
            End Using

        End Function
    End Class

End Namespace
