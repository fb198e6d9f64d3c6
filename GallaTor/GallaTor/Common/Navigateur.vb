Namespace GallaTor.Common

    ''' <summary>Opens web pages in the user's browser.</summary>
    Public NotInheritable Class Navigateur

        Private Sub New()
        End Sub

        ''' <summary>Opens <paramref name="url"/> in the default browser; the process started (Nothing when none is) is the caller's to dispose.</summary>
        Public Shared Function OpenUrl(ByVal url As String) As Process
            If String.IsNullOrWhiteSpace(url) Then Throw New ArgumentNullException(NameOf(url))
            Return Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        End Function

    End Class

End Namespace
