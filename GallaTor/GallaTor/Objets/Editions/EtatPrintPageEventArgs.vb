Imports System.Drawing
Imports System.Drawing.Printing

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' The page a report (<see cref="BaseEtat"/>) draws: its bounds, the bounds inside its margins
    ''' and its settings. The report sets HasMorePages while pages remain. The report's drawing
    ''' helpers take their coordinates from the top-left corner of <see cref="PrintPageEventArgs.MarginBounds"/>.
    ''' </summary>
    Public Class EtatPrintPageEventArgs
        Inherits PrintPageEventArgs

        Public Sub New(ByVal graphics As Graphics, ByVal marginBounds As Rectangle, ByVal pageBounds As Rectangle, ByVal pageSettings As PageSettings)
            MyBase.New(graphics, marginBounds, pageBounds, pageSettings)
        End Sub

        ''' <summary>The page a PrintDocument hands over.</summary>
        Public Sub New(ByVal e As PrintPageEventArgs)
            Me.New(e.Graphics, e.MarginBounds, e.PageBounds, e.PageSettings)
        End Sub

    End Class

End Namespace
