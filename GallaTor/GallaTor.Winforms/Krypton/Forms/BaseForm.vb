Imports System.Threading
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Security
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core

Namespace GallaTor.Winforms.Krypton.Forms

    ''' <summary>
    ''' Base of the application's forms: an optional banner (image, title, text) at the top, a
    ''' status strip (icon and message, progress bar) at the bottom, the data-processing events
    ''' of the workers shown there, and placement on show.
    ''' </summary>
    Public Class BaseForm
        Inherits ComponentFactory.Krypton.Toolkit.KryptonForm
        Implements IShowWinform

        ''' <summary>
        ''' The banner docks at the top of the form and stays hidden until ShowBanniere is set.
        ''' </summary>
        Private ReadOnly _Banniere As Panel
        Private ReadOnly _BanniereImage As PictureBox
        Private ReadOnly _BanniereTitre As Label
        Private ReadOnly _BanniereTexte As Label
        Private ReadOnly _StatusStrip As StatusStrip
        Private ReadOnly _StatusLabel As ToolStripStatusLabel
        Private ReadOnly _ProgressBar As ToolStripProgressBar
        ''' <summary>
        ''' Set in OnShown before FormLoaded is raised; Loaded reads it, and it stops FormLoaded
        ''' from being raised a second time.
        ''' </summary>
        Private _FormLoadedRaised As Boolean
        Private _PaintingSuspend As Boolean
        ''' <summary>
        ''' Stored negated so that its default False means showing is allowed without any setup;
        ''' InternalShowFormAllowed exposes it the right way round.
        ''' </summary>
        Private _ShowFormRefused As Boolean

        ''' <summary>Raised once, when the form is first shown.</summary>
        Public Event FormLoaded As EventHandler

        Public Sub New()
            _BanniereImage = New PictureBox With {.Dock = DockStyle.Left, .Width = 64, .SizeMode = PictureBoxSizeMode.CenterImage}
            _BanniereTitre = New Label With {.Dock = DockStyle.Top, .Height = 26, .Font = New Font(Control.DefaultFont.FontFamily, 11.0!, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft}
            _BanniereTexte = New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.TopLeft}
            _Banniere = New Panel With {.Dock = DockStyle.Top, .Height = 76, .BackColor = Color.White, .Visible = False, .Name = "Banniere"}
            ' The banner's children are docked from the last added to the first: the image (Left)
            ' takes the full height, the title (Top) runs across the rest, and the text fills what
            ' remains below it.
            _Banniere.Controls.Add(_BanniereTexte)
            _Banniere.Controls.Add(_BanniereTitre)
            _Banniere.Controls.Add(_BanniereImage)

            _StatusLabel = New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
            _ProgressBar = New ToolStripProgressBar With {.Visible = False}
            ' Hidden until ShowStatusStrip is set; the status label springs to take the width the
            ' progress bar leaves.
            _StatusStrip = New StatusStrip With {.Visible = False, .Name = "BaseStatusStrip"}
            _StatusStrip.Items.Add(_StatusLabel)
            _StatusStrip.Items.Add(_ProgressBar)

            Controls.Add(_Banniere)
            Controls.Add(_StatusStrip)
        End Sub

#Region " Propriétés "

        Public Property KryptonMode As KryptonConfigurationMode = KryptonConfigurationMode.General

        Public Property ShowBanniere As Boolean
            Get
                Return _Banniere.Visible
            End Get
            Set(value As Boolean)
                _Banniere.Visible = value
            End Set
        End Property

        Public Property BanniereImage As Image
            Get
                Return _BanniereImage.Image
            End Get
            Set(value As Image)
                _BanniereImage.Image = value
            End Set
        End Property

        Public Property BanniereTitre As String
            Get
                Return _BanniereTitre.Text
            End Get
            Set(value As String)
                _BanniereTitre.Text = value
            End Set
        End Property

        Public Property BanniereTexte As String
            Get
                Return _BanniereTexte.Text
            End Get
            Set(value As String)
                _BanniereTexte.Text = value
            End Set
        End Property

        Public Property ShowStatusStrip As Boolean
            Get
                Return _StatusStrip.Visible
            End Get
            Set(value As Boolean)
                _StatusStrip.Visible = value
            End Set
        End Property

        Public Property ShowSizeGrip As Boolean
            Get
                Return _StatusStrip.SizingGrip
            End Get
            Set(value As Boolean)
                _StatusStrip.SizingGrip = value
            End Set
        End Property

        ''' <summary>The user the program runs for (the thread's principal), a Windows-session user.</summary>
        Public ReadOnly Property CurrentUser As WinUser
            Get
                ' TryCast gives Nothing when the thread's principal is not a WinUser, so callers
                ' must allow for a missing user.
                Return TryCast(Thread.CurrentPrincipal, WinUser)
            End Get
        End Property

        ''' <summary>True once the form has been shown (when <see cref="FormLoaded"/> is raised).</summary>
        Public ReadOnly Property Loaded As Boolean
            Get
                Return _FormLoadedRaised
            End Get
        End Property

        ''' <summary>
        ''' False (set by the derived form while it is built, e.g. when the user may not see its
        ''' data) keeps Show and ShowDialog from showing the form; ShowDialog then returns Cancel.
        ''' </summary>
        Protected Property InternalShowFormAllowed As Boolean
            Get
                Return Not _ShowFormRefused
            End Get
            Set(value As Boolean)
                _ShowFormRefused = Not value
            End Set
        End Property

        ''' <summary>True while the form's layout and painting are suspended.</summary>
        Protected ReadOnly Property PaintingSuspend As Boolean
            Get
                Return _PaintingSuspend
            End Get
        End Property

#End Region

#Region " Libération "

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The derived form's clean-up runs before the base disposes the controls. It also runs
            ' when disposing is False, so overrides must check that flag before touching managed
            ' objects.
            AdditionnalDispose(disposing)
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>Frees what a derived form created in code (not through the designer); called on Dispose.</summary>
        Protected Overridable Sub AdditionnalDispose(ByVal disposing As Boolean)
        End Sub

#End Region

#Region " Affichage "

        Public Overloads Sub Show(ByVal position As InitialFormPosition) Implements IShowWinform.Show
            ' Shows the form with no owner; PlaceForm then falls back on MdiParent or Owner for
            ' the placement.
            Show(position, Nothing)
        End Sub

        Public Overloads Sub Show(ByVal position As InitialFormPosition, ByVal owner As IWin32Window)
            ' When the form is refused, the call returns without showing it and without error;
            ' only ShowDialog gives the caller a result (Cancel).
            If _ShowFormRefused Then Return
            PlaceForm(position, owner)
            ' Passing the owner makes the form owned by that window, so it stays above it.
            If owner IsNot Nothing Then MyBase.Show(owner) Else MyBase.Show()
        End Sub

        Public Overloads Function ShowDialog(ByVal position As InitialFormPosition) As DialogResult
            Return ShowDialog(position, Nothing)
        End Function

        Public Overloads Function ShowDialog(ByVal position As InitialFormPosition, ByVal owner As IWin32Window) As DialogResult Implements IShowWinform.ShowDialog
            ' A refused form is never placed or shown, and the caller gets Cancel as if the user
            ' had closed it.
            If _ShowFormRefused Then Return DialogResult.Cancel
            PlaceForm(position, owner)
            If owner IsNot Nothing Then Return MyBase.ShowDialog(owner)
            Return MyBase.ShowDialog()
        End Function

        Private Sub PlaceForm(ByVal position As InitialFormPosition, ByVal owner As IWin32Window)
            ' The reference window is, in order, the owner passed in if it is a Form, else the MDI
            ' parent, else the Owner already set. An owner that is an IWin32Window but not a Form
            ' does not count.
            Dim ownerForm As Form = If(TryCast(owner, Form), If(Me.MdiParent, Me.Owner))
            Select Case position
                Case InitialFormPosition.CenterScreen
                    StartPosition = FormStartPosition.CenterScreen
                Case InitialFormPosition.CenterParent
                    ' CenterParent needs a form to centre on; without one the form is centred on
                    ' the screen instead.
                    StartPosition = If(ownerForm Is Nothing, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)
                Case InitialFormPosition.MdiCentered
                    If Me.MdiParent IsNot Nothing Then
                        StartPosition = FormStartPosition.Manual
                        Dim client As Size = Me.MdiParent.ClientSize
                        ' Centres the form in the MDI parent's client area: with a client of
                        ' 1000×700 and a form of 400×300 the location is (300, 200). A form larger
                        ' than the client is clamped to 0 on that axis rather than placed at a
                        ' negative position.
                        Location = New Point(Math.Max(0, (client.Width - Width) \ 2), Math.Max(0, (client.Height - Height) \ 2))
                    Else
                        StartPosition = FormStartPosition.CenterScreen
                    End If
                Case InitialFormPosition.FormAlignedBottomRight
                    If ownerForm IsNot Nothing Then
                        StartPosition = FormStartPosition.Manual
                        ' Aligns the form's bottom-right corner with the reference form's: a
                        ' reference form at (100, 100) sized 800×600 has Right 900 and Bottom 700,
                        ' so a 300×200 form goes to (600, 500).
                        Location = New Point(ownerForm.Right - Width, ownerForm.Bottom - Height)
                    Else
                        StartPosition = FormStartPosition.WindowsDefaultLocation
                    End If
                Case Else
                    StartPosition = FormStartPosition.WindowsDefaultLocation
            End Select
        End Sub

        ''' <summary>
        ''' The base Shown handlers run first, and FormLoaded follows them once.
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            If Not _FormLoadedRaised Then
                _FormLoadedRaised = True
                RaiseEvent FormLoaded(Me, EventArgs.Empty)
            End If
        End Sub

#End Region

#Region " Statut, curseur, barre de progression "

        Public Sub StatusSetInfo(ByVal icon As FormIcons, ByVal text As String, ByVal ParamArray args() As Object)
            ' Without arguments the text is shown verbatim, so braces in it do no harm; with
            ' arguments String.Format runs, so ("{0} lignes", 12) shows "12 lignes". The icon is
            ' kept in the label's Tag.
            _StatusLabel.Text = If(args Is Nothing OrElse args.Length = 0, text, String.Format(text, args))
            _StatusLabel.Tag = icon
        End Sub

        Public Sub StatusClearInfo()
            _StatusLabel.Text = String.Empty
            _StatusLabel.Tag = Nothing
        End Sub

        Public Sub ResetAllStatusInfo()
            ' Unlike ResetActions, this also puts the cursor back to the default.
            StatusClearInfo()
            ProgressBarReset()
            CursorSetDefaut()
        End Sub

        ''' <summary>Clears what the status strip shows of the last action (message, progress), before a new one; the cursor stays.</summary>
        Public Sub ResetActions()
            StatusClearInfo()
            ProgressBarReset()
        End Sub

        ''' <summary>Asks the user for the printer (print dialog on the default printer) and gives the answer to <paramref name="e"/>.</summary>
        Public Sub ShowChoosePrinter(ByVal e As ChoosePrinterEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            ' A new PrinterSettings starts on the system's default printer, so this is the printer
            ' in use before the dialog opens.
            Dim oldPrinter As String = New Drawing.Printing.PrinterSettings().PrinterName
            Using dlg As New PrintDialog With {.UseEXDialog = True}
                dlg.PrinterSettings.PrinterName = oldPrinter
                Dim ok As Boolean = (dlg.ShowDialog(Me) = DialogResult.OK)
                ' On OK the chosen printer becomes NewPrinter. On Cancel, CancelPrint is True and
                ' NewPrinter stays the old printer, so a caller that ignores the cancel flag still
                ' gets a usable name.
                e.SetReponse(New ChoixImprimante(Not ok, If(ok, dlg.PrinterSettings.PrinterName, oldPrinter), oldPrinter))
            End Using
        End Sub

        ''' <summary>
        ''' Asks the user which of the documents of <paramref name="e"/> to print (all checked at first);
        ''' the task is cancelled when the user cancels or keeps none.
        ''' </summary>
        Public Sub ShowChooseOptions(ByVal e As ChooseOptionsEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            ' A plain dialog built in code and disposed by the Using block, centred on this form.
            Using dlg As New Form With {.Text = "Documents à imprimer", .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent}
                Dim liste As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
                For Each document As String In e.Documents
                    liste.Items.Add(document, True)
                Next
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                Dim annuler As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
                Dim boutons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
                ' With right-to-left flow the first control added is the rightmost one, so Annuler
                ' sits at the right and OK to its left.
                boutons.Controls.AddRange({annuler, ok})
                ' The list is added before the Bottom-docked buttons panel, so the panel is laid
                ' out first and the list fills the space above it.
                dlg.Controls.AddRange({liste, boutons})
                dlg.AcceptButton = ok
                dlg.CancelButton = annuler
                Dim accepte As Boolean = (dlg.ShowDialog(Me) = DialogResult.OK)
                ' The filtering runs inside the Using, while the list still exists. It runs even
                ' on Cancel, and it edits e.Documents in place. Documents are matched by value, so
                ' with A, B and C where only B is unchecked, A and C are kept; a name listed twice
                ' is kept if any of its entries is checked.
                e.Documents.RemoveAll(Function(d) Not liste.CheckedItems.Contains(d))
                ' The task is cancelled on Cancel or when nothing is left checked, so unchecking
                ' every document counts as a cancel even after OK.
                e.Cancel = Not accepte OrElse e.Documents.Count = 0
            End Using
        End Sub

        ''' <summary>The answer of the print dialog.</summary>
        Private NotInheritable Class ChoixImprimante
            Implements IUserChoosePrinter

            ''' <summary>
            ''' The answer is set once in the constructor and only read afterwards through
            ''' IUserChoosePrinter.
            ''' </summary>
            Private ReadOnly _CancelPrint As Boolean
            Private ReadOnly _NewPrinter As String
            Private ReadOnly _OldPrinter As String

            Public Sub New(ByVal cancelPrint As Boolean, ByVal newPrinter As String, ByVal oldPrinter As String)
                _CancelPrint = cancelPrint
                _NewPrinter = newPrinter
                _OldPrinter = oldPrinter
            End Sub

            Public ReadOnly Property CancelPrint As Boolean Implements IUserChoosePrinter.CancelPrint
                Get
                    Return _CancelPrint
                End Get
            End Property

            Public ReadOnly Property NewPrinter As String Implements IUserChoosePrinter.NewPrinter
                Get
                    Return _NewPrinter
                End Get
            End Property

            Public ReadOnly Property OldPrinter As String Implements IUserChoosePrinter.OldPrinter
                Get
                    Return _OldPrinter
                End Get
            End Property
        End Class

        Public Sub CursorSetHourglass()
            Cursor = Cursors.WaitCursor
        End Sub

        Public Sub CursorSetDefaut()
            Cursor = Cursors.Default
        End Sub

        Public Sub ProgressBarInitialize(ByVal maxValue As Integer)
            _ProgressBar.Minimum = 0
            ' A negative maximum is taken as 0, so the bar always has a valid range before it is
            ' shown.
            _ProgressBar.Maximum = Math.Max(0, maxValue)
            _ProgressBar.Value = 0
            _ProgressBar.Visible = True
        End Sub

        Public Sub ProgressBarSetValue(ByVal value As Integer)
            ' Clamps the value into the bar's range, because a ToolStripProgressBar rejects values
            ' outside it: with Maximum 50, a value of 70 shows 50 and -3 shows 0.
            _ProgressBar.Value = Math.Max(_ProgressBar.Minimum, Math.Min(_ProgressBar.Maximum, value))
        End Sub

        Public Sub ProgressBarReset()
            ' The value is cleared as well as hidden, so the next initialization starts from an
            ' empty bar.
            _ProgressBar.Value = 0
            _ProgressBar.Visible = False
        End Sub

        ''' <summary>Counts the elements shown and refreshes what depends on them (see <see cref="OnCompteElements"/>).</summary>
        Public Sub CompteElements()
            ' Does nothing in the base form; a derived form overrides OnCompteElements. The end of
            ' a data load calls it, and so does the UICompteElements event.
            OnCompteElements(EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnCompteElements(ByVal e As EventArgs)
        End Sub

        ''' <summary>Suspends the layout of the form until <see cref="ResumeRefresh"/>.</summary>
        Protected Sub SuspendRefresh()
            ' The flag turns nested calls into one suspension, so a single ResumeRefresh always
            ' lifts it; a second call while suspended does nothing.
            If _PaintingSuspend Then Return
            _PaintingSuspend = True
            SuspendLayout()
        End Sub

        Protected Sub ResumeRefresh()
            If Not _PaintingSuspend Then Return
            _PaintingSuspend = False
            ' Passing True makes the layout postponed during the suspension run at once.
            ResumeLayout(True)
        End Sub

#End Region

#Region " Evènements de traitement des données "

        Protected Overridable Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
            ' The default actions below only drive the cursor, the status and the progress bar;
            ' overrides that keep this behaviour should call the base.
            CursorSetHourglass()
        End Sub

        Protected Overridable Sub EndExecQueryAction(ByVal e As EndExecQueryEventArgs)
            CursorSetDefaut()
        End Sub

        Protected Overridable Sub ExecQueryErrorAction(ByVal e As ExecQueryErrorEventArgs)
            ResetAllStatusInfo()
        End Sub

        Protected Overridable Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
            CursorSetHourglass()
            ' The bar's maximum comes from the loader's MaxValue; DataLoadingAction then moves it
            ' to each Position.
            ProgressBarInitialize(e.MaxValue)
        End Sub

        Protected Overridable Sub DataLoadingAction(ByVal e As DataLoadingEventArgs)
            ProgressBarSetValue(e.Position)
        End Sub

        Protected Overridable Sub EndLoadDataAction(ByVal e As EndLoadDataEventArgs)
            ProgressBarReset()
            CursorSetDefaut()
            ' Counts the elements only after the bar is hidden and the cursor restored, so the
            ' count reflects the data just loaded.
            CompteElements()
        End Sub

        ''' <summary>Handler given to the loaders: passes each data-processing event to its action.</summary>
        Public Sub HandleBaseFormEvents(ByVal sender As Object, ByVal e As DataProcessingEventArgs)
            If e Is Nothing Then Return
            ' Loaders may raise their events from worker threads; Invoke re-enters this method on
            ' the UI thread and blocks the worker until the event has been shown there.
            If InvokeRequired Then
                Invoke(New EventHandler(Of DataProcessingEventArgs)(AddressOf HandleBaseFormEvents), sender, e)
                Return
            End If
            Select Case e.EventType
                ' Each pair of event types goes to the same action. Types not listed are ignored.
                ' When e.EventArgs is not of the expected type, TryCast passes Nothing to the
                ' action.
                Case DataProcessingEventType.BeginExecQuery, DataProcessingEventType.EclaExecQueryBegin
                    BeginExecQueryAction(TryCast(e.EventArgs, BeginExecQueryEventArgs))
                Case DataProcessingEventType.EndExecQuery, DataProcessingEventType.EclaExecQueryEnd
                    EndExecQueryAction(TryCast(e.EventArgs, EndExecQueryEventArgs))
                Case DataProcessingEventType.ExecQueryError, DataProcessingEventType.EclaExecQueryError
                    ExecQueryErrorAction(TryCast(e.EventArgs, ExecQueryErrorEventArgs))
                Case DataProcessingEventType.BeginLoadData, DataProcessingEventType.EclaLoadDataBegin
                    BeginLoadDataAction(TryCast(e.EventArgs, BeginLoadDataEventArgs))
                Case DataProcessingEventType.DataLoading, DataProcessingEventType.EclaLoadData
                    DataLoadingAction(TryCast(e.EventArgs, DataLoadingEventArgs))
                Case DataProcessingEventType.EndLoadData, DataProcessingEventType.EclaLoadDataEnd
                    EndLoadDataAction(TryCast(e.EventArgs, EndLoadDataEventArgs))
            End Select
        End Sub

        ''' <summary>Shows the data-processing events of <paramref name="source"/> in this form, and the choices (printer, documents) it asks for.</summary>
        Public Sub ConnectBaseFormEvents(ByVal source As IDataProcesssingEvents)
            If source Is Nothing Then Return
            ' Each call adds one more handler, so connecting the same source twice shows each
            ' event twice until it is disconnected as often.
            AddHandler source.DataProcessingEventOccured, AddressOf HandleBaseFormEvents
            ' The printer and documents requests are connected here when the source also raises
            ' them.
            ConnectChoixEvents(TryCast(source, IUserInterfaceEvents), True)
        End Sub

        ''' <summary>Sends the requests of <paramref name="control"/> (cursor, status) to this form, wherever the control is hosted.</summary>
        Public Sub ConnectBaseFormEvents(ByVal control As GallaTor.Winforms.Krypton.Controls.KryptonUserControl)
            If control Is Nothing Then Return
            ' The link is stored on the control itself, and it replaces any form the control was
            ' connected to before.
            control.ConnectedBaseForm = Me
        End Sub

        Public Sub DisconnectBaseFormEvents(ByVal control As GallaTor.Winforms.Krypton.Controls.KryptonUserControl)
            ' Only a control linked to this form is detached, so a control since connected to
            ' another form keeps that link.
            If control Is Nothing OrElse control.ConnectedBaseForm IsNot Me Then Return
            control.ConnectedBaseForm = Nothing
        End Sub

        Public Sub DisconnectBaseFormEvents(ByVal source As IDataProcesssingEvents)
            If source Is Nothing Then Return
            RemoveHandler source.DataProcessingEventOccured, AddressOf HandleBaseFormEvents
            ConnectChoixEvents(TryCast(source, IUserInterfaceEvents), False)
        End Sub

        ''' <summary>Shows in this form the printer and documents choices <paramref name="ui"/> asks for.</summary>
        Private Sub ConnectChoixEvents(ByVal ui As IUserInterfaceEvents, ByVal connect As Boolean)
            If ui Is Nothing Then Return
            If connect Then
                AddHandler ui.UIChoosePrinterUI, AddressOf HandleUIChoosePrinterUI
                AddHandler ui.UIChooseOptionsUI, AddressOf HandleUIChooseOptionsUI
            Else
                RemoveHandler ui.UIChoosePrinterUI, AddressOf HandleUIChoosePrinterUI
                RemoveHandler ui.UIChooseOptionsUI, AddressOf HandleUIChooseOptionsUI
            End If
        End Sub

        ''' <summary>
        ''' For a task typed otherwise: shows its data-processing events (<see cref="IDataProcesssingEvents"/>)
        ''' and what it asks of the screen (<see cref="IUserInterfaceEvents"/>: cursor, status, progress
        ''' bar, counting, printer and documents choices) in this form; a source with neither is ignored.
        ''' </summary>
        Public Sub ConnectBaseFormEvents(ByVal source As Object)
            Dim dataSource As IDataProcesssingEvents = TryCast(source, IDataProcesssingEvents)
            ' A source that raises data-processing events has its printer and documents requests
            ' connected by this call.
            If dataSource IsNot Nothing Then ConnectBaseFormEvents(dataSource)
            Dim ui As IUserInterfaceEvents = TryCast(source, IUserInterfaceEvents)
            If ui Is Nothing Then Return
            AddHandler ui.UICursorSetHourglass, AddressOf HandleUICursorSetHourglass
            AddHandler ui.UICursorSetDefaut, AddressOf HandleUICursorSetDefaut
            AddHandler ui.UIStatusSetInfo, AddressOf HandleUIStatusSetInfo
            AddHandler ui.UIStatusClearInfo, AddressOf HandleUIStatusClearInfo
            AddHandler ui.UIResetAllStatusInfo, AddressOf HandleUIResetAllStatusInfo
            AddHandler ui.UIProgressBarInitialize, AddressOf HandleUIProgressBarInitialize
            AddHandler ui.UIProgressBarSetValue, AddressOf HandleUIProgressBarSetValue
            AddHandler ui.UIProgressBarReset, AddressOf HandleUIProgressBarReset
            AddHandler ui.UICompteElements, AddressOf HandleUICompteElements
            ' Choice requests are connected here only for a source without data-processing events,
            ' because the call above already connected them; otherwise each request would open its
            ' dialog twice.
            If dataSource Is Nothing Then ConnectChoixEvents(ui, True)
        End Sub

        Public Sub DisconnectBaseFormEvents(ByVal source As Object)
            Dim dataSource As IDataProcesssingEvents = TryCast(source, IDataProcesssingEvents)
            If dataSource IsNot Nothing Then DisconnectBaseFormEvents(dataSource)
            Dim ui As IUserInterfaceEvents = TryCast(source, IUserInterfaceEvents)
            If ui Is Nothing Then Return
            RemoveHandler ui.UICursorSetHourglass, AddressOf HandleUICursorSetHourglass
            RemoveHandler ui.UICursorSetDefaut, AddressOf HandleUICursorSetDefaut
            RemoveHandler ui.UIStatusSetInfo, AddressOf HandleUIStatusSetInfo
            RemoveHandler ui.UIStatusClearInfo, AddressOf HandleUIStatusClearInfo
            RemoveHandler ui.UIResetAllStatusInfo, AddressOf HandleUIResetAllStatusInfo
            RemoveHandler ui.UIProgressBarInitialize, AddressOf HandleUIProgressBarInitialize
            RemoveHandler ui.UIProgressBarSetValue, AddressOf HandleUIProgressBarSetValue
            RemoveHandler ui.UIProgressBarReset, AddressOf HandleUIProgressBarReset
            RemoveHandler ui.UICompteElements, AddressOf HandleUICompteElements
            ' Mirrors the connect: a source with data-processing events has already had its choice
            ' requests removed by the call above.
            If dataSource Is Nothing Then ConnectChoixEvents(ui, False)
        End Sub

        Private Sub HandleUICursorSetHourglass(ByVal sender As Object, ByVal e As EventArgs)
            CursorSetHourglass()
        End Sub

        Private Sub HandleUICursorSetDefaut(ByVal sender As Object, ByVal e As EventArgs)
            CursorSetDefaut()
        End Sub

        Private Sub HandleUIStatusSetInfo(ByVal sender As Object, ByVal e As StatusSetInfoEventArgs)
            ' The icon index is cast to FormIcons as it stands, and the message is passed with no
            ' arguments, so it is shown verbatim.
            StatusSetInfo(CType(e.IconIndex, FormIcons), e.Message)
        End Sub

        Private Sub HandleUIStatusClearInfo(ByVal sender As Object, ByVal e As EventArgs)
            StatusClearInfo()
        End Sub

        Private Sub HandleUIResetAllStatusInfo(ByVal sender As Object, ByVal e As EventArgs)
            ResetAllStatusInfo()
        End Sub

        Private Sub HandleUIProgressBarInitialize(ByVal sender As Object, ByVal e As ProgressBarInitializeEventArgs)
            ProgressBarInitialize(e.Maximum)
        End Sub

        Private Sub HandleUIProgressBarSetValue(ByVal sender As Object, ByVal e As ProgressBarSetValueEventArgs)
            ProgressBarSetValue(e.Value)
        End Sub

        Private Sub HandleUIProgressBarReset(ByVal sender As Object, ByVal e As EventArgs)
            ProgressBarReset()
        End Sub

        Private Sub HandleUICompteElements(ByVal sender As Object, ByVal e As EventArgs)
            CompteElements()
        End Sub

        Private Sub HandleUIChoosePrinterUI(ByVal sender As Object, ByVal e As ChoosePrinterEventArgs)
            ' The dialog's answer is written back into e through SetReponse, so the raiser reads
            ' it once its event returns.
            ShowChoosePrinter(e)
        End Sub

        Private Sub HandleUIChooseOptionsUI(ByVal sender As Object, ByVal e As ChooseOptionsEventArgs)
            ShowChooseOptions(e)
        End Sub

#End Region

    End Class

End Namespace
