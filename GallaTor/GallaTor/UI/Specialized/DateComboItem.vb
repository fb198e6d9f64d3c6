Imports GallaTor.UI.Core

Namespace GallaTor.UI.Specialized

    ''' <summary>A combo entry whose id is a date.</summary>
    Public Class DateComboItem
        Inherits ComboItem(Of Date, String)

        Public Sub New(ByVal id As Date, ByVal description As String, ByVal model As Object)
            MyBase.New(id, description, model)
        End Sub

    End Class

End Namespace
