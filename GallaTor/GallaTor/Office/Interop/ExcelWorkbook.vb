Imports System.Collections.ObjectModel
Imports Excel = NetOffice.ExcelApi

Namespace GallaTor.Office.Interop

    ''' <summary>
    ''' An Excel workbook driven by automation: its sheets (from index 0), saved to a file. Closed
    ''' without saving when disposed.
    ''' </summary>
    Public NotInheritable Class ExcelWorkbook
        Implements IDisposable

        Private ReadOnly _Workbook As Excel.Workbook
        Private _Closed As Boolean

        Friend Sub New(workbook As Excel.Workbook)
            _Workbook = workbook
        End Sub

        ''' <summary>The sheets, in order; Feuilles(0) is the first tab.</summary>
        Public ReadOnly Property Feuilles As ReadOnlyCollection(Of ExcelWorksheet)
            Get
                Dim liste As New List(Of ExcelWorksheet)
                For Each ws As Excel.Worksheet In _Workbook.Worksheets
                    liste.Add(New ExcelWorksheet(ws))
                Next
                Return liste.AsReadOnly()
            End Get
        End Property

        Public Sub SaveAs(fileName As String)
            _Workbook.SaveAs(fileName)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _Closed Then Return
            _Workbook.Close(False)
            _Closed = True
        End Sub

    End Class

End Namespace
