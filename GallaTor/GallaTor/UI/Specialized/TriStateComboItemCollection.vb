Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core

Namespace GallaTor.UI.Specialized

    ''' <summary>Combo entries for a <see cref="TriState"/> filter; each entry's model is the state as an Integer.</summary>
    Public Class TriStateComboItemCollection
        Inherits ComboItemCollection(Of Integer, String, IntegerComboItem)

        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>
        ''' Adds one entry per (state, description) pair, in the order given:
        ''' Fill(TriState.Tous, "Tous", TriState.Non, "Non", TriState.Oui, "Oui").
        ''' </summary>
        Public Sub Fill(ByVal ParamArray statesAndDescriptions() As Object)
            For i As Integer = 0 To statesAndDescriptions.Length - 2 Step 2
                Dim state As Integer = CInt(DirectCast(statesAndDescriptions(i), TriState))
                Add(New IntegerComboItem(state, CStr(statesAndDescriptions(i + 1)), state))
            Next
        End Sub

    End Class

End Namespace
