Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace GallaTor.UI.Core

    ''' <summary>
    ''' Base of the UI workers of the printing screens: holds the publipostage of the model the
    ''' user chose, built for a year, and relays its requests to the screen (cursor, progress
    ''' bar, status bar, printer).
    ''' </summary>
    Public MustInherit Class BasePublipostageUIWorker
        Inherits UIComplientObject

        ''' <summary>
        ''' The only publipostage this worker holds; only InternalLoadPublipostage sets it, and
        ''' InternalResetPublipostage clears it after detaching its screen events and disposing it.
        ''' </summary>
        Private _Publipostage As IBasePublipostage

        Protected Sub New()
        End Sub

        ''' <summary>The publipostage loaded, Nothing before a load or after a reset.</summary>
        Protected ReadOnly Property InternalPublipostage As IBasePublipostage
            Get
                Return _Publipostage
            End Get
        End Property

        ''' <summary>
        ''' Each Internal...Items property returns Nothing instead of throwing when no publipostage
        ''' is loaded, so callers can read it at any time without a separate check.
        ''' </summary>
        Protected ReadOnly Property InternalUntypedItems As IEntityCollection
            Get
                Return If(_Publipostage Is Nothing, Nothing, _Publipostage.UntypedItems)
            End Get
        End Property

        Protected ReadOnly Property InternalAttenteReponseItems As IEntityCollection
            Get
                Return If(_Publipostage Is Nothing, Nothing, _Publipostage.UntypedAttenteReponseItems)
            End Get
        End Property

        Protected ReadOnly Property InternalRelanceItems As IEntityCollection
            Get
                Return If(_Publipostage Is Nothing, Nothing, _Publipostage.UntypdedRelanceItems)
            End Get
        End Property

        ''' <summary>Loads the publipostage of <paramref name="modele"/> for the year <paramref name="an"/>.</summary>
        Protected Sub InternalLoadPublipostage(ByVal modele As BaseModeleEdition, ByVal an As Annee)
            ' Checked here so the error names "modele" instead of failing on modele.ClassType; the
            ' real work is done by the overload taking a type.
            If modele Is Nothing Then Throw New ArgumentNullException("modele")
            InternalLoadPublipostage(modele.ClassType, an)
        End Sub

        ''' <summary>Loads a publipostage of class <paramref name="publipostageType"/> for the year <paramref name="an"/>.</summary>
        Protected Sub InternalLoadPublipostage(ByVal publipostageType As Type, ByVal an As Annee)
            If publipostageType Is Nothing Then Throw New ArgumentNullException("publipostageType")
            ' The reset must run first: it removes this worker's handlers from the previous
            ' publipostage and disposes it. Without it the old instance would keep sending cursor,
            ' progress and status requests to the screen.
            InternalResetPublipostage()
            ' The instance is created from the type with the year as argument. DirectCast throws
            ' InvalidCastException if the type does not implement IBasePublipostage; since the
            ' reset has already run, _Publipostage then stays Nothing.
            _Publipostage = DirectCast(publipostageType.CreateInstance(an), IBasePublipostage)
            ' A publipostage that does not implement IUserInterfaceEvents gives Nothing here,
            ' which ConnectUserInterfaceEvents ignores, so it loads but relays nothing to the
            ' screen.
            ConnectUserInterfaceEvents(TryCast(_Publipostage, IUserInterfaceEvents), True)
        End Sub

        Protected Sub InternalResetPublipostage()
            ' With nothing loaded the reset does nothing, so it can be called several times in a
            ' row.
            If _Publipostage Is Nothing Then Return
            ' Handlers are removed before Dispose, so any event the publipostage raises while it
            ' is being disposed no longer reaches this worker.
            ConnectUserInterfaceEvents(TryCast(_Publipostage, IUserInterfaceEvents), False)
            Dim disposable As IDisposable = TryCast(_Publipostage, IDisposable)
            ' The field is cleared before Dispose, so if Dispose throws the worker already holds
            ' no reference to the half-disposed instance and the next load starts from a clean
            ' state.
            _Publipostage = Nothing
            If disposable IsNot Nothing Then disposable.Dispose()
        End Sub

        Protected Sub InternalPrint()
            ' Print, InternalSelectAll and InternalSelectNone are silently ignored while no
            ' publipostage is loaded.
            If _Publipostage IsNot Nothing Then _Publipostage.Print()
        End Sub

        Protected Sub InternalReedition(ByVal editView As IEditHistoView)
            ' The argument is checked even when nothing is loaded, so a Nothing editView always
            ' throws.
            If editView Is Nothing Then Throw New ArgumentNullException("editView")
            If _Publipostage IsNot Nothing Then _Publipostage.Reedition(editView)
        End Sub

        Protected Sub InternalSelectAll()
            If _Publipostage IsNot Nothing Then _Publipostage.SelectAll()
        End Sub

        Protected Sub InternalSelectNone()
            If _Publipostage IsNot Nothing Then _Publipostage.SelectNone()
        End Sub

#Region " Relais vers l'écran "

        ''' <summary>
        ''' True adds and False removes the same twelve handlers. Both branches must list the same
        ''' events, or a reset would leave this worker subscribed to a disposed publipostage.
        ''' </summary>
        Private Sub ConnectUserInterfaceEvents(ByVal source As IUserInterfaceEvents, ByVal connect As Boolean)
            If source Is Nothing Then Return
            If connect Then
                AddHandler source.UIRefresh, AddressOf HandleUIRefresh
                AddHandler source.UIChooseOptionsUI, AddressOf HandleUIChooseOptionsUI
                AddHandler source.UIChoosePrinterUI, AddressOf HandleUIChoosePrinterUI
                AddHandler source.UICompteElements, AddressOf HandleUICompteElements
                AddHandler source.UICursorSetDefaut, AddressOf HandleUICursorSetDefaut
                AddHandler source.UICursorSetHourglass, AddressOf HandleUICursorSetHourglass
                AddHandler source.UIProgressBarInitialize, AddressOf HandleUIProgressBarInitialize
                AddHandler source.UIProgressBarReset, AddressOf HandleUIProgressBarReset
                AddHandler source.UIProgressBarSetValue, AddressOf HandleUIProgressBarSetValue
                AddHandler source.UIResetAllStatusInfo, AddressOf HandleUIResetAllStatusInfo
                AddHandler source.UIStatusClearInfo, AddressOf HandleUIStatusClearInfo
                AddHandler source.UIStatusSetInfo, AddressOf HandleUIStatusSetInfo
            Else
                RemoveHandler source.UIRefresh, AddressOf HandleUIRefresh
                RemoveHandler source.UIChooseOptionsUI, AddressOf HandleUIChooseOptionsUI
                RemoveHandler source.UIChoosePrinterUI, AddressOf HandleUIChoosePrinterUI
                RemoveHandler source.UICompteElements, AddressOf HandleUICompteElements
                RemoveHandler source.UICursorSetDefaut, AddressOf HandleUICursorSetDefaut
                RemoveHandler source.UICursorSetHourglass, AddressOf HandleUICursorSetHourglass
                RemoveHandler source.UIProgressBarInitialize, AddressOf HandleUIProgressBarInitialize
                RemoveHandler source.UIProgressBarReset, AddressOf HandleUIProgressBarReset
                RemoveHandler source.UIProgressBarSetValue, AddressOf HandleUIProgressBarSetValue
                RemoveHandler source.UIResetAllStatusInfo, AddressOf HandleUIResetAllStatusInfo
                RemoveHandler source.UIStatusClearInfo, AddressOf HandleUIStatusClearInfo
                RemoveHandler source.UIStatusSetInfo, AddressOf HandleUIStatusSetInfo
            End If
        End Sub

        ''' <summary>
        ''' Each handler drops the sender and passes the event args unchanged to the matching On...
        ''' method.
        ''' </summary>
        Private Sub HandleUIRefresh(ByVal sender As Object, ByVal e As EventArgs)
            OnUIRefresh(e)
        End Sub

        ''' <summary>
        ''' The same args object goes on to the screen, so the Cancel flag and Documents list the
        ''' screen fills in are what the publipostage can read once the event returns.
        ''' </summary>
        Private Sub HandleUIChooseOptionsUI(ByVal sender As Object, ByVal e As ChooseOptionsEventArgs)
            OnUIChooseOptionsUI(e)
        End Sub

        ''' <summary>
        ''' The screen answers through SetReponse on this same object, so CancelPrint and the
        ''' printer names are visible to the publipostage after the event returns.
        ''' </summary>
        Private Sub HandleUIChoosePrinterUI(ByVal sender As Object, ByVal e As ChoosePrinterEventArgs)
            OnUIChoosePrinterUI(e)
        End Sub

        Private Sub HandleUICompteElements(ByVal sender As Object, ByVal e As EventArgs)
            OnUICompteElements(e)
        End Sub

        Private Sub HandleUICursorSetDefaut(ByVal sender As Object, ByVal e As EventArgs)
            OnUICursorSetDefaut(e)
        End Sub

        Private Sub HandleUICursorSetHourglass(ByVal sender As Object, ByVal e As EventArgs)
            OnUICursorSetHourglass(e)
        End Sub

        Private Sub HandleUIProgressBarInitialize(ByVal sender As Object, ByVal e As ProgressBarInitializeEventArgs)
            OnUIProgressBarInitialize(e)
        End Sub

        Private Sub HandleUIProgressBarReset(ByVal sender As Object, ByVal e As EventArgs)
            OnUIProgressBarReset(e)
        End Sub

        Private Sub HandleUIProgressBarSetValue(ByVal sender As Object, ByVal e As ProgressBarSetValueEventArgs)
            OnUIProgressBarSetValue(e)
        End Sub

        Private Sub HandleUIResetAllStatusInfo(ByVal sender As Object, ByVal e As EventArgs)
            OnUIResetAllStatusInfo(e)
        End Sub

        Private Sub HandleUIStatusClearInfo(ByVal sender As Object, ByVal e As EventArgs)
            OnUIStatusClearInfo(e)
        End Sub

        Private Sub HandleUIStatusSetInfo(ByVal sender As Object, ByVal e As StatusSetInfoEventArgs)
            OnUIStatusSetInfo(e)
        End Sub

#End Region

    End Class

End Namespace
