' Builds an Excel export for one DemandeFacturation using NetOffice, running a hidden Excel
' instance with alerts off. CreateFile chains two guarded load steps, creating a workbook and then
' taking its first sheet, and chargementOk gates everything after them. When both succeed it fills
' three columns, borders the used range, autofits, and saves to the path passed to the
' constructor. The workbook is closed whenever it was created, before Excel is disposed.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Office = NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums

Namespace Process.Export
    ''' <summary>
    ''' Writes the grouped invoices of one billing request to a workbook saved as _NomFichier. The
    ''' sheet has a header row, then one row per invoice ordered by CodeBellemex.
    ''' </summary>
    Public NotInheritable Class DemFactListeComptaVersXls
        Private ReadOnly _DemFact As Objets.DemandeFacturation
        Private ReadOnly _NomFichier As String

        Public Sub New(nomFichier As String, demFact As Objets.DemandeFacturation)
            _NomFichier = nomFichier
            _DemFact = demFact
        End Sub

        ''' <summary>
        ''' Returns False when either load step failed, after the user has been shown a critical
        ''' message; otherwise True.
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
                    ' Cleared before the sheet step so that a failure there also blocks writing
                    ' and makes the method return False.
                    chargementOk = False
                    Try
                        ws = CType(wb.Worksheets(1), Office.Worksheet)
                        chargementOk = True
                    Catch comE As System.Runtime.InteropServices.COMException
                        UserMessage.MessageCritical("Erreur de chargement !", "Aucune feuille de calcul ne peut être chargée.")
                    End Try
                End If

                If chargementOk Then
                    ws.Name = "Demande " & _DemFact.LibelleNumeroDemandeComplet


                    rowIndex = 1

                    ' entete
                    ws.Cells(rowIndex, 1).Value2 = "Nom Tiers"
                    ws.Cells(rowIndex, 2).Value2 = "Montant"
                    ws.Cells(rowIndex, 3).Value2 = "Objet"

                    ' corps

                    Dim lstFact = From fact In _DemFact.FacturesRegroupementMuse
                                  Order By fact.CodeBellemex
                    ' Source rows come from FacturesRegroupementMuse sorted ascending by
                    ' CodeBellemex; each invoice takes the next row after the header.
                    For Each fact In lstFact
                        rowIndex += 1

                        ws.Cells(rowIndex, 1).Value2 = (fact.Tiers.Denomination)
                        ' The amount is the invoice's Net.Ttc value passed through Arrondi(2); the
                        ' Objet column repeats the same LibelleObjet on every row.
                        ws.Cells(rowIndex, 2).Value2 = (fact.Net.Ttc.Arrondi(2))
                        ws.Cells(rowIndex, 3).Value2 = (_DemFact.LibelleObjet)
                    Next

                    ' The range spans A1 to column C of the last written row: two invoices give
                    ' A1:C3, and an empty list leaves rowIndex at 1, so only the header is boxed.
                    With ws.Range(ws.Cells(1, 1), ws.Cells(rowIndex, 3))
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
                        ' A COM error from the xlExcel8 save leads to a second SaveAs with no
                        ' format argument, letting Excel choose its default.
                        wb.SaveAs(_NomFichier, XlFileFormat.xlExcel8)
                    Catch ex As System.Runtime.InteropServices.COMException
                        wb.SaveAs(_NomFichier)
                    End Try
                End If

                If ws IsNot Nothing Then
                    ws = Nothing
                End If
                ' Close(False) discards unsaved changes; this runs even when loading failed, as
                ' long as a workbook was created.
                If wb IsNot Nothing Then
                    wb.Close(False)
                    wb = Nothing
                End If

                ' The return happens inside Using, so the Excel application is still disposed on
                ' the failure path.
                If Not chargementOk Then Return False
            End Using

            Return True

        End Function
    End Class

End Namespace
