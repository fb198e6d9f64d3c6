Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>Colour that a <see cref="BackStyleType"/> gives a control's background.</summary>
    Friend NotInheritable Class BackStyleHelper

        ''' <summary>
        ''' A private constructor allows only the shared member to be used.
        ''' </summary>
        Private Sub New()
        End Sub

        Friend Shared Function BackColorOf(ByVal style As BackStyleType, ByVal parent As Control) As Color
            Select Case style
                ' Eight styles give a see-through background. Every style not named here except
                ' TextBox, Default, None and Opaque among them, gets the plain control colour.
                Case BackStyleType.Transparent, BackStyleType.TransparentFacturation, BackStyleType.NoBackground, BackStyleType.ClearBackColor,
                     BackStyleType.Parent, BackStyleType.Inherit, BackStyleType.LabelInherit, BackStyleType.OpaqueInherit
                    Return Color.Transparent
                Case BackStyleType.TextBox
                    ' The window colour, the same as the field of a text box.
                    Return SystemColors.Window
                Case Else
                    Return SystemColors.Control
            End Select
        End Function

    End Class

End Namespace
