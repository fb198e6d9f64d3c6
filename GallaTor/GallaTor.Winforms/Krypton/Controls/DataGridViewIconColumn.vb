Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A grid column whose cells hold an icon code (an Integer, see <see cref="GallaTor.UI.Core.BasicIcons"/>)
    ''' and show the image the column's icon set gives that code.
    ''' </summary>
    Public Class DataGridViewIconColumn
        Inherits DataGridViewImageColumn

        Private _IconSet As DataGridViewIconSet

        Public Sub New()
            MyBase.New()
            CellTemplate = New DataGridViewIconCell()
            ImageLayout = DataGridViewImageCellLayout.Zoom
            ValueType = GetType(Integer)
        End Sub

        ''' <summary>The icons shown; the basic icons until <see cref="DefineIconSet"/> gives another set.</summary>
        Public ReadOnly Property IconSet As DataGridViewIconSet
            Get
                If _IconSet Is Nothing Then _IconSet = New DataGridViewIconSet()
                Return _IconSet
            End Get
        End Property

        Public Sub DefineIconSet(ByVal iconSet As DataGridViewIconSet)
            _IconSet = iconSet
            If DataGridView IsNot Nothing Then DataGridView.InvalidateColumn(Index)
        End Sub

        Public Overrides Function Clone() As Object
            Dim col As DataGridViewIconColumn = DirectCast(MyBase.Clone(), DataGridViewIconColumn)
            col._IconSet = _IconSet
            Return col
        End Function

    End Class

End Namespace
