Namespace GallaTor.Common

    ''' <summary>Opens web pages in the user's browser.</summary>
    Public NotInheritable Class Navigateur

        Private Sub New()
        End Sub

        ''' <summary>Opens <paramref name="url"/> in the default browser; the process started (Nothing when none is) is the caller's to dispose.</summary>
        Public Shared Function OpenUrl(ByVal url As Uri) As Process
            If url Is Nothing Then Throw New ArgumentNullException(NameOf(url))
            Return Process.Start(New ProcessStartInfo(url.AbsoluteUri) With {.UseShellExecute = True})
        End Function

    End Class

End Namespace
