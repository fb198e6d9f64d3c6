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

        ''' <summary>
        ''' Installs for the current user a font file shipped in the program's folder: copies it
        ''' into the user's fonts folder and registers it under its display name (e.g.
        ''' "Code 128 Normal (TrueType)"). Without the file, nothing is installed and the log says so.
        ''' </summary>
        Public Shared Sub InstallFont(fontName As String, displayName As String, fileName As String)
            Dim source As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
            If Not IO.File.Exists(source) Then
                MessageLogger.Logger(LogMode.Warning, "Police '" & fontName & "' non installée : fichier '" & source & "' introuvable.")
                Return
            End If

            Dim fontsFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Microsoft", "Windows", "Fonts")
            IO.Directory.CreateDirectory(fontsFolder)
            Dim target As String = IO.Path.Combine(fontsFolder, fileName)
            IO.File.Copy(source, target, True)
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows NT\CurrentVersion\Fonts")
                key.SetValue(displayName, target)
            End Using
        End Sub

    End Class

End Namespace
