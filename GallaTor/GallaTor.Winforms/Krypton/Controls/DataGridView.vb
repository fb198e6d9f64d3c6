Imports GallaTor.UI.Core
Imports ComponentFactory.Krypton.Toolkit

Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' The application's grid: columns generated from a <see cref="DataFieldInfoCollection"/>, and
    ''' a context menu to which the forms add their own headings and items.
    ''' </summary>
    Public Class DataGridView
        Inherits KryptonDataGridView

        ''' <summary>
        ''' Holds only the columns from GenerateColumns, so ClearGeneratedColumns can remove them
        ''' and leave the designer's columns in place.
        ''' </summary>
        Private ReadOnly _GeneratedColumns As New List(Of DataGridViewColumn)
        ''' <summary>
        ''' Headings and item groups are shown on right-click in the order they were added. They
        ''' stay until ResetMenuContextuel clears them.
        ''' </summary>
        Private ReadOnly _MenuItems As New List(Of KryptonContextMenuItemBase)

        Public Property DisableContextMenu As Boolean
        Public Property DisableTopLeftMenu As Boolean
        Public Property HideOuterBorders As Boolean

        ''' <summary>Adds one column per field, in order, after the columns already there.</summary>
        Public Sub GenerateColumns(ByVal fields As DataFieldInfoCollection)
            ' A Nothing collection adds no columns.
            If fields Is Nothing Then Return
            For Each f As DataFieldInfo In fields
                Dim col As DataGridViewColumn
                ' A field with ListItems always gets a combo column, whatever its VisualType.
                ' Items show their Description and store their Id.
                If f.ListItems IsNot Nothing Then
                    col = New DataGridViewComboBoxColumn With {.DataSource = f.ListItems.Cast(Of Object)().ToList(), .DisplayMember = "Description", .ValueMember = "Id"}
                Else
                    Select Case f.VisualType
                        Case FieldVisualType.CheckBox, FieldVisualType.CheckBoxReadOnly
                            col = New DataGridViewCheckBoxColumn()
                        Case FieldVisualType.Icon, FieldVisualType.ErrorIcon, FieldVisualType.ErrorImage
                            col = New DataGridViewImageColumn()
                        Case Else
                            col = New DataGridViewTextBoxColumn()
                    End Select
                End If
                col.HeaderText = f.HeaderText
                col.DataPropertyName = f.DataPropertyName
                col.Name = "col_" & f.DataPropertyName
                ' A negative width fits the column to its cells. Otherwise the width is at least
                ' MinimumWidth, so a width of 2 with the default minimum of 5 gives 5.
                If f.Width < 0 Then
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Else
                    col.Width = Math.Max(col.MinimumWidth, f.Width)
                End If
                ' CheckBoxReadOnly makes the column read-only even when the field's ReadOnly is
                ' False.
                col.ReadOnly = f.ReadOnly OrElse f.VisualType = FieldVisualType.CheckBoxReadOnly
                ' Only Automatic makes a column sortable. Every other sort mode gives NotSortable.
                col.SortMode = If(f.SortMode = FieldSortMode.Automatic, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                ' Numbers are right-aligned. "d" is the short date and "g" the short date with
                ' short time, both in the current culture. Other visual types keep the default
                ' style.
                Select Case f.VisualType
                    Case FieldVisualType.Numeric
                        col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Case FieldVisualType.[Date]
                        col.DefaultCellStyle.Format = "d"
                    Case FieldVisualType.DateTime
                        col.DefaultCellStyle.Format = "g"
                End Select
                Columns.Add(col)
                ' Frozen is set only after the column is in the grid, as in CreateColumn.
                col.Frozen = f.Frozen
                _GeneratedColumns.Add(col)
            Next
        End Sub

        ''' <summary>
        ''' Removes the columns added by <see cref="GenerateColumns"/>; <paramref name="clearAll"/>
        ''' removes the designer's columns too.
        ''' </summary>
        Public Sub ClearGeneratedColumns(ByVal clearAll As Boolean)
            If clearAll Then
                ' Clear also removes the designer's columns. The tracking list is emptied in both
                ' branches.
                Columns.Clear()
            Else
                For Each col As DataGridViewColumn In _GeneratedColumns
                    ' The Contains check skips generated columns already removed by other code.
                    If Columns.Contains(col) Then Columns.Remove(col)
                Next
            End If
            _GeneratedColumns.Clear()
        End Sub

#Region " Menu contextuel "

        Public Sub ContextAddHeading(ByVal text As String)
            _MenuItems.Add(New KryptonContextMenuHeading(text))
        End Sub

        Public Sub ContextAddMenuItems(ByVal items As KryptonContextMenuItems)
            _MenuItems.Add(items)
        End Sub

        ''' <summary>Removes the headings and items the form added.</summary>
        Public Sub ResetMenuContextuel()
            _MenuItems.Clear()
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            ' The menu opens only on a right button release, when it is not disabled and when the
            ' form has added at least one heading or item.
            If e.Button <> MouseButtons.Right OrElse DisableContextMenu OrElse _MenuItems.Count = 0 Then Return
            Dim hit As HitTestInfo = HitTest(e.X, e.Y)
            ' A click on the top-left header is ignored only when DisableTopLeftMenu is set.
            If DisableTopLeftMenu AndAlso hit.Type = DataGridViewHitTestType.TopLeftHeader Then Return
            Dim menu As New KryptonContextMenu()
            ' A new menu is built on each click from the same item objects, so items added or
            ' reset between clicks show on the next one.
            menu.Items.AddRange(_MenuItems)
            menu.Show(Me, KryptonContextMenuPositionH.Left, KryptonContextMenuPositionV.Top)
        End Sub

#End Region

    End Class

End Namespace
