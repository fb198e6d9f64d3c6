Namespace Background

    ''' <summary>
    ''' Start of the MajIC console loader (switches /P:programme /M /-M /E:mail;mail). Site and mode
    ''' come from the program's settings, as does the host on which every server of the context is
    ''' reached.
    ''' </summary>
    Public Module Demarrage

        Public Sub Main(args As String())
            GallaTor.Common.ServerInformation.RedirectedHost = My.Settings.RedirectedHost
            Call New Programme(My.Settings.Site, My.Settings.Mode, args).Run()
        End Sub

    End Module

End Namespace
