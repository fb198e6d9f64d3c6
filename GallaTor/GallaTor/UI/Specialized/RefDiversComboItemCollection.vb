Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace GallaTor.UI.Specialized

    ''' <summary>Combo entries standing for reference values.</summary>
    Public Class RefDiversComboItemCollection
        Inherits ComboItemCollection(Of String, String, RefDiversComboItem)

        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>Adds the entry of <paramref name="ref"/>.</summary>
        Public Overloads Sub Add(ByVal ref As BaseRefDivers)
            Add(New RefDiversComboItem(ref))
        End Sub

    End Class

End Namespace
