' Pairs a TypeSubventionFam value with its description text, passing both unchanged to the generic
' ComboItem base class.
Imports Lordaren.Facturation.Objets.Extractions

Namespace Elevage.UI

    Public NotInheritable Class TypeSubventionFamComboItem
        Inherits GallaTor.UI.Core.ComboItem(Of TypeSubventionFam, String)

        Public Sub New(ByVal id As TypeSubventionFam, ByVal description As String)
            MyBase.New(id, description)
        End Sub

    End Class

End Namespace
