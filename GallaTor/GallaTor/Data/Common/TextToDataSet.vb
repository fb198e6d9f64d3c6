Imports System.IO

Namespace GallaTor.Data.Common

    ''' <summary>
    ''' Reads a delimited text file (first line: the column names) into a DataSet of one table
    ''' of text columns. In the column names, spaces, apostrophes and hyphens become "_".
    ''' </summary>
    Public NotInheritable Class TextToDataSet

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The header fixes the column count, and every column is typed String.
        ''' </summary>
        Public Shared Function Convert(ByVal fileName As String, ByVal tableName As String, ByVal separator As String) As DataSet
            If String.IsNullOrEmpty(fileName) Then Throw New ArgumentNullException("fileName")
            If String.IsNullOrEmpty(separator) Then Throw New ArgumentNullException("separator")
            Dim ds As New DataSet()
            Dim table As DataTable = ds.Tables.Add(tableName)
            ' The separator is matched as a whole string, so "||" splits only on the pair; quotes
            ' are not handled.
            Dim separators() As String = {separator}
            Using reader As New StreamReader(fileName, Text.Encoding.Default)
                Dim header As String = reader.ReadLine()
                ' An empty file gives a DataSet whose single table has no columns.
                If header Is Nothing Then Return ds
                For Each name As String In header.Split(separators, StringSplitOptions.None)
                    Dim columnName As String = name.Trim().Replace(" "c, "_"c).Replace("'"c, "_"c).Replace("-"c, "_"c)
                    Dim unique As String = columnName
                    Dim n As Integer = 1
                    ' Names that repeat after cleanup get a suffix that starts at 2: "Code Postal"
                    ' and "Code-Postal" both become "Code_Postal", and the second is renamed
                    ' "Code_Postal2".
                    While table.Columns.Contains(unique)
                        n += 1
                        unique = columnName & n.ToString(Globalization.CultureInfo.InvariantCulture)
                    End While
                    table.Columns.Add(unique, GetType(String))
                Next
                Dim line As String = reader.ReadLine()
                While line IsNot Nothing
                    ' Only truly empty lines are skipped, so a line of spaces still adds a row.
                    If line.Length > 0 Then
                        Dim values() As String = line.Split(separators, StringSplitOptions.None)
                        Dim row As DataRow = table.NewRow()
                        ' Values beyond the header's column count are dropped, and a short line
                        ' leaves its last columns DBNull.
                        For i As Integer = 0 To Math.Min(values.Length, table.Columns.Count) - 1
                            row(i) = values(i).Trim()
                        Next
                        table.Rows.Add(row)
                    End If
                    line = reader.ReadLine()
                End While
            End Using
            Return ds
        End Function

    End Class

End Namespace
