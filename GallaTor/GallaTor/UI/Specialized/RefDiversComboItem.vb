Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

Namespace GallaTor.UI.Specialized

    ''' <summary>A combo entry standing for a reference value: its value as id, its label as text.</summary>
    Public Class RefDiversComboItem
        Inherits ComboItem(Of String, String)

        Public Sub New(ByVal ref As BaseRefDivers)
            MyBase.New(ref.ValRef, ref.LibRef, ref)
        End Sub

    End Class

End Namespace
