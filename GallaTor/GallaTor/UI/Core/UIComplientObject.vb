Namespace GallaTor.UI.Core

    ''' <summary>
    ''' A task that drives the screen running it through <see cref="IUserInterfaceEvents"/>: the
    ''' Parent... methods ask the screen (its "parent") for the cursor, the progress bar and the
    ''' status bar; each raises its event through an overridable On... method.
    ''' </summary>
    Public MustInherit Class UIComplientObject
        Implements IUserInterfaceEvents

#Region " Evènements "

        ''' <summary>
        ''' Each event is handled by the screen running the task; with no handler attached,
        ''' RaiseEvent does nothing, so a task with no screen runs on and these requests are simply
        ''' lost.
        ''' </summary>
        Public Event UIRefresh As EventHandler Implements IUserInterfaceEvents.UIRefresh
        ''' <summary>
        ''' The options and printer events carry argument objects that the handler fills in; they
        ''' are raised only through ParentChooseOptions and ParentChoosePrinter.
        ''' </summary>
        Public Event UIChooseOptionsUI As EventHandler(Of ChooseOptionsEventArgs) Implements IUserInterfaceEvents.UIChooseOptionsUI
        Public Event UIChoosePrinterUI As EventHandler(Of ChoosePrinterEventArgs) Implements IUserInterfaceEvents.UIChoosePrinterUI
        Public Event UICompteElements As EventHandler Implements IUserInterfaceEvents.UICompteElements
        Public Event UICursorSetDefaut As EventHandler Implements IUserInterfaceEvents.UICursorSetDefaut
        Public Event UICursorSetHourglass As EventHandler Implements IUserInterfaceEvents.UICursorSetHourglass
        Public Event UIProgressBarInitialize As EventHandler(Of ProgressBarInitializeEventArgs) Implements IUserInterfaceEvents.UIProgressBarInitialize
        Public Event UIProgressBarReset As EventHandler Implements IUserInterfaceEvents.UIProgressBarReset
        Public Event UIProgressBarSetValue As EventHandler(Of ProgressBarSetValueEventArgs) Implements IUserInterfaceEvents.UIProgressBarSetValue
        Public Event UIResetAllStatusInfo As EventHandler Implements IUserInterfaceEvents.UIResetAllStatusInfo
        Public Event UIStatusClearInfo As EventHandler Implements IUserInterfaceEvents.UIStatusClearInfo
        Public Event UIStatusSetInfo As EventHandler(Of StatusSetInfoEventArgs) Implements IUserInterfaceEvents.UIStatusSetInfo

        ''' <summary>
        ''' A subclass overriding any On... method must call MyBase to keep the event; without that
        ''' call the screen never hears of the request.
        ''' </summary>
        Protected Overridable Sub OnUIRefresh(ByVal e As EventArgs)
            RaiseEvent UIRefresh(Me, e)
        End Sub

        Protected Overridable Sub OnUIChooseOptionsUI(ByVal e As ChooseOptionsEventArgs)
            RaiseEvent UIChooseOptionsUI(Me, e)
        End Sub

        Protected Overridable Sub OnUIChoosePrinterUI(ByVal e As ChoosePrinterEventArgs)
            RaiseEvent UIChoosePrinterUI(Me, e)
        End Sub

        Protected Overridable Sub OnUICompteElements(ByVal e As EventArgs)
            RaiseEvent UICompteElements(Me, e)
        End Sub

        Protected Overridable Sub OnUICursorSetDefaut(ByVal e As EventArgs)
            RaiseEvent UICursorSetDefaut(Me, e)
        End Sub

        Protected Overridable Sub OnUICursorSetHourglass(ByVal e As EventArgs)
            RaiseEvent UICursorSetHourglass(Me, e)
        End Sub

        Protected Overridable Sub OnUIProgressBarInitialize(ByVal e As ProgressBarInitializeEventArgs)
            RaiseEvent UIProgressBarInitialize(Me, e)
        End Sub

        Protected Overridable Sub OnUIProgressBarReset(ByVal e As EventArgs)
            RaiseEvent UIProgressBarReset(Me, e)
        End Sub

        Protected Overridable Sub OnUIProgressBarSetValue(ByVal e As ProgressBarSetValueEventArgs)
            RaiseEvent UIProgressBarSetValue(Me, e)
        End Sub

        Protected Overridable Sub OnUIResetAllStatusInfo(ByVal e As EventArgs)
            RaiseEvent UIResetAllStatusInfo(Me, e)
        End Sub

        Protected Overridable Sub OnUIStatusClearInfo(ByVal e As EventArgs)
            RaiseEvent UIStatusClearInfo(Me, e)
        End Sub

        Protected Overridable Sub OnUIStatusSetInfo(ByVal e As StatusSetInfoEventArgs)
            RaiseEvent UIStatusSetInfo(Me, e)
        End Sub

#End Region

#Region " Demandes à l'écran "

        Protected Sub ParentRefresh()
            OnUIRefresh(EventArgs.Empty)
        End Sub

        Protected Sub ParentCompteElements()
            OnUICompteElements(EventArgs.Empty)
        End Sub

        Protected Sub ParentCursorSetDefaut()
            OnUICursorSetDefaut(EventArgs.Empty)
        End Sub

        Protected Sub ParentCursorSetHourglass()
            OnUICursorSetHourglass(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Maximum is not checked: ParentProgressBarInitialize(50) followed by
        ''' ParentProgressBarSetValue(25) puts the bar halfway, and any range check is left to the
        ''' handler.
        ''' </summary>
        Protected Sub ParentProgressBarInitialize(ByVal maximum As Integer)
            OnUIProgressBarInitialize(New ProgressBarInitializeEventArgs(maximum))
        End Sub

        ''' <summary>
        ''' Unlike ParentProgressBarInitialize, this builds no new argument object; it passes the
        ''' one it is given on unchanged to the same On... method.
        ''' </summary>
        Protected Sub OnParentRequireProgressBarInitialize(ByVal e As ProgressBarInitializeEventArgs)
            OnUIProgressBarInitialize(e)
        End Sub

        Protected Sub ParentProgressBarReset()
            OnUIProgressBarReset(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' The value is not compared with the maximum given at initialisation.
        ''' </summary>
        Protected Sub ParentProgressBarSetValue(ByVal value As Integer)
            OnUIProgressBarSetValue(New ProgressBarSetValueEventArgs(value))
        End Sub

        Protected Sub ParentResetAllStatusInfo()
            OnUIResetAllStatusInfo(EventArgs.Empty)
        End Sub

        Protected Sub ParentStatusClearInfo()
            OnUIStatusClearInfo(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' The icon index is an Integer, so a FormIcons value must be converted. With no args the
        ''' message is kept as it is, so braces in it are harmless. With args it goes through
        ''' String.Format in the current culture: (4, "Ligne {0} sur {1}", 3, 10) gives "Ligne 3 sur
        ''' 10". A bad format string throws FormatException here, before the event is raised.
        ''' </summary>
        Protected Sub ParentStatusSetInfo(ByVal iconIndex As Integer, ByVal message As String, ByVal ParamArray args() As Object)
            OnUIStatusSetInfo(New StatusSetInfoEventArgs(iconIndex, message, args))
        End Sub

        ''' <summary>Asks the screen for the printer; the answer is in <paramref name="e"/>.</summary>
        Protected Sub ParentChoosePrinter(ByVal e As ChoosePrinterEventArgs)
            ' Handlers run synchronously on the calling thread, so the answer is in e as soon as
            ' this returns; with no handler, e comes back as it was passed.
            OnUIChoosePrinterUI(e)
        End Sub

        ''' <summary>Asks the screen for the options of the task; the answer is in <paramref name="e"/>.</summary>
        Protected Sub ParentChooseOptions(ByVal e As ChooseOptionsEventArgs)
            ' As with the printer, the caller reads the options from e after the call.
            OnUIChooseOptionsUI(e)
        End Sub

#End Region

    End Class

End Namespace
