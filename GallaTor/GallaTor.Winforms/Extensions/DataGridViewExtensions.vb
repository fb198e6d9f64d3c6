Namespace GallaTor.Extensions

    ''' <summary>
    ''' Building of grid columns in code (grids whose AutoGenerateColumns is off).
    ''' </summary>
    Public Module DataGridViewExtensions

        ''' <summary>
        ''' Adds to the grid a text column bound to <paramref name="dataPropertyName"/> and returns it.
        ''' <paramref name="frozen"/> keeps it at the left while scrolling, <paramref name="format"/> is
        ''' the cells' format ("d", "N2", "" for none), <paramref name="autoSize"/> fits its width to
        ''' the cells' content instead of <paramref name="width"/>.
        ''' </summary>
        Public Function CreateColumn(ByVal dGrid As DataGridView, ByVal dataPropertyName As String, ByVal headerText As String, ByVal width As Integer,
                                     ByVal frozen As Boolean, ByVal [readOnly] As Boolean, ByVal format As String,
                                     ByVal alignment As DataGridViewContentAlignment, ByVal autoSize As Boolean) As DataGridViewColumn
            Dim col As New DataGridViewTextBoxColumn With {
                .Name = dataPropertyName,
                .DataPropertyName = dataPropertyName,
                .HeaderText = headerText,
                .Width = width,
                .ReadOnly = [readOnly],
                .SortMode = DataGridViewColumnSortMode.Automatic}
            col.DefaultCellStyle.Alignment = alignment
            If Not String.IsNullOrEmpty(format) Then col.DefaultCellStyle.Format = format
            If autoSize Then col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            dGrid.Columns.Add(col)
            ' A column can only be frozen once it belongs to the grid.
            col.Frozen = frozen
            Return col
        End Function

    End Module

End Namespace
