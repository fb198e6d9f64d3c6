Namespace GallaTor.UI.Core

    ''' <summary>
    ''' What a task asks of the screen that runs it: refreshing, choosing a printer or options,
    ''' counting the elements shown, the cursor, the progress bar and the status bar.
    ''' </summary>
    Public Interface IUserInterfaceEvents

        Event UIRefresh As EventHandler
        Event UIChooseOptionsUI As EventHandler(Of ChooseOptionsEventArgs)
        Event UIChoosePrinterUI As EventHandler(Of ChoosePrinterEventArgs)
        Event UICompteElements As EventHandler
        Event UICursorSetDefaut As EventHandler
        Event UICursorSetHourglass As EventHandler
        Event UIProgressBarInitialize As EventHandler(Of ProgressBarInitializeEventArgs)
        Event UIProgressBarReset As EventHandler
        Event UIProgressBarSetValue As EventHandler(Of ProgressBarSetValueEventArgs)
        Event UIResetAllStatusInfo As EventHandler
        Event UIStatusClearInfo As EventHandler
        Event UIStatusSetInfo As EventHandler(Of StatusSetInfoEventArgs)

    End Interface

End Namespace
