Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>Images shown by icon columns, each under the integer code of a <see cref="GallaTor.UI.Core.BasicIcons"/> icon.</summary>
    Public Class DataGridViewIconSet

        Private ReadOnly _Images As New Dictionary(Of Integer, Image)

        ''' <summary>A set holding the basic icons (Ok, Warning); derived sets add their own.</summary>
        Public Sub New()
            AddIcon(GallaTor.UI.Core.BasicIcons.Ok, SystemIcons.Information)
            AddIcon(GallaTor.UI.Core.BasicIcons.Warning, SystemIcons.Warning)
        End Sub

        Protected Sub AddImage(ByVal code As Integer, ByVal image As Image)
            _Images(code) = image
        End Sub

        Protected Sub AddIcon(ByVal code As Integer, ByVal icon As Icon)
            _Images(code) = If(icon Is Nothing, Nothing, icon.ToBitmap())
        End Sub

        ''' <summary>The image of <paramref name="code"/>, Nothing when the set has none.</summary>
        Public Function GetImage(ByVal code As Integer) As Image
            Dim img As Image = Nothing
            _Images.TryGetValue(code, img)
            Return img
        End Function

    End Class

End Namespace
