Imports GallaTor.UI.Core

Namespace GallaTor.UI.Specialized

    ''' <summary>Combo entries whose ids are dates.</summary>
    Public Class DateComboItemCollection
        Inherits ComboItemCollection(Of Date, String, DateComboItem)

        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>Adds the entry <paramref name="id"/> shown as <paramref name="description"/>, standing for <paramref name="model"/>.</summary>
        Public Overloads Sub Add(ByVal id As Date, ByVal description As String, ByVal model As Object)
            Add(New DateComboItem(id, description, model))
        End Sub

    End Class

End Namespace
