Imports GallaTor.UI.Core

Namespace GallaTor.UI.Specialized

    ''' <summary>Combo entries whose ids are Strings.</summary>
    Public Class StringComboItemCollection
        Inherits ComboItemCollection(Of String, String, StringComboItem)

        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>Adds the entry <paramref name="id"/> shown as <paramref name="description"/>, standing for <paramref name="model"/>.</summary>
        Public Overloads Sub Add(ByVal id As String, ByVal description As String, Optional ByVal model As Object = Nothing)
            Add(New StringComboItem(id, description, model))
        End Sub

        ''' <summary>True when an entry has the id <paramref name="id"/>.</summary>
        Public Function ContainsKey(ByVal id As String) As Boolean
            Return Me.Any(Function(item) String.Equals(item.Id, id, StringComparison.Ordinal))
        End Function

    End Class

End Namespace
