Imports GallaTor.UI.Core

Namespace GallaTor.UI.Specialized

    ''' <summary>Combo entries whose ids are Integers.</summary>
    Public Class IntegerComboItemCollection
        Inherits ComboItemCollection(Of Integer, String, IntegerComboItem)

        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>Adds the entry <paramref name="id"/> shown as <paramref name="description"/>, standing for <paramref name="model"/>.</summary>
        Public Overloads Sub Add(ByVal id As Integer, ByVal description As String, Optional ByVal model As Object = Nothing)
            Add(New IntegerComboItem(id, description, model))
        End Sub

    End Class

End Namespace
