Imports Excel = NetOffice.ExcelApi

Namespace GallaTor.Office.Interop

    ''' <summary>Cells of an Excel sheet driven by automation: value, R1C1 formula, number format.</summary>
    Public NotInheritable Class ExcelRange

        Private ReadOnly _Range As Excel.Range

        Friend Sub New(range As Excel.Range)
            _Range = range
        End Sub

        Public Property Value As Object
            Get
                Return _Range.Value
            End Get
            Set(value As Object)
                _Range.Value = value
            End Set
        End Property

        ''' <summary>Formula in R1C1 notation, e.g. "=CONCATENATE(R[0]C[16],R[0]C[17])".</summary>
        Public Property FormulaR1C1 As String
            Get
                Return _Range.FormulaR1C1
            End Get
            Set(value As String)
                _Range.FormulaR1C1 = value
            End Set
        End Property

        ''' <summary>Number format, e.g. "00.0".</summary>
        Public Property NumberFormat As String
            Get
                Return CStr(_Range.NumberFormat)
            End Get
            Set(value As String)
                _Range.NumberFormat = value
            End Set
        End Property

    End Class

End Namespace
