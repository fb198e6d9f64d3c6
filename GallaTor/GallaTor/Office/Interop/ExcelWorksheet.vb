Imports Excel = NetOffice.ExcelApi

Namespace GallaTor.Office.Interop

    ''' <summary>An Excel sheet driven by automation: its name and its cells (row and column from 1).</summary>
    Public NotInheritable Class ExcelWorksheet

        Private ReadOnly _Worksheet As Excel.Worksheet

        Friend Sub New(worksheet As Excel.Worksheet)
            _Worksheet = worksheet
        End Sub

        ''' <summary>Name of the tab.</summary>
        Public Property Name As String
            Get
                Return _Worksheet.Name
            End Get
            Set(value As String)
                _Worksheet.Name = value
            End Set
        End Property

        ''' <summary>The cell at <paramref name="ligne"/>, <paramref name="colonne"/> (from 1).</summary>
        Public Function GetRange(ligne As Integer, colonne As Integer) As ExcelRange
            Return New ExcelRange(_Worksheet.Cells(ligne, colonne))
        End Function

    End Class

End Namespace
