Imports System.Drawing.Text

Namespace GallaTor.Common

    ''' <summary>Fonts installed on the computer.</summary>
    Public NotInheritable Class WindowsFont

        Private Sub New()
        End Sub

        ''' <summary>Whether a font family of this name is installed (e.g. the "Code 128" bar-code font).</summary>
        Public Shared Function CheckFont(fontName As String) As Boolean
            Using fonts As New InstalledFontCollection()
                Return fonts.Families.Any(Function(f) String.Equals(f.Name, fontName, StringComparison.OrdinalIgnoreCase))
            End Using
        End Function

    End Class

End Namespace
