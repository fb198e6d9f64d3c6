Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers

''' <summary>The screens print and open invoices through this worker; nothing here prints.</summary>
Friend NotInheritable Class NoEditionWorker
    Implements IEditionFactureUIWorker
    Public ReadOnly Property Publipostage As IBasePublipostage Implements IEditionFactureUIWorker.Publipostage
        Get
            Return Nothing
        End Get
    End Property
    Public Sub LoadPublipostageLettreAnomalie(fact As Facture, an As Annee) Implements IEditionFactureUIWorker.LoadPublipostageLettreAnomalie
    End Sub
    Public Sub LoadPublipostageDetailTitre(fact As Facture, an As Annee) Implements IEditionFactureUIWorker.LoadPublipostageDetailTitre
    End Sub
    Public Sub ResetPublipostage() Implements IEditionFactureUIWorker.ResetPublipostage
    End Sub
    Public Sub AjouterElement(fact As Facture) Implements IEditionFactureUIWorker.AjouterElement
    End Sub
    Public Sub Print() Implements IEditionFactureUIWorker.Print
    End Sub
End Class

''' <summary>The screens' tests build each screen up to its first call to a server.</summary>
Friend Module ScreenBuilding

    ''' <summary>The control named <paramref name="name"/> among those of <paramref name="parent"/>, at any depth.</summary>
    Friend Function Find(Of T As System.Windows.Forms.Control)(parent As System.Windows.Forms.Control, name As String) As T
        Return DirectCast(parent.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Runs the control's handler of Load or Click (OnLoad, OnClick …) as the window would (a hidden window takes no click).</summary>
    Friend Sub Raise(target As System.Windows.Forms.Control, method As String)
        target.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, {EventArgs.Empty})
    End Sub

    ''' <summary>The exception comes from the data layer: a worker of a database, or the SQL Server client it opens.</summary>
    Friend Function ReachedServer(ex As Exception) As Boolean
        Dim text As String = ex.ToString()
        Return text.Contains("DataWorker.NewInstance") OrElse text.Contains("at GallaTor.Data.") OrElse text.Contains("Microsoft.Data.SqlClient")
    End Function

    ''' <summary>Builds and disposes each screen; gives those that fail before <paramref name="reached"/> says they reached a server.</summary>
    Friend Function FailuresBeforeAServer(screens As Dictionary(Of String, Func(Of System.Windows.Forms.Control)), reached As Func(Of Exception, Boolean)) As List(Of String)
        Dim failures As New List(Of String)
        For Each screen In screens
            Try
                screen.Value.Invoke().Dispose()
            Catch ex As Exception When reached(ex)
                ' The screen has reached its first server.
            Catch ex As Exception
                failures.Add(screen.Key & ": " & ex.ToString())
            End Try
        Next
        Return failures
    End Function

    ''' <summary>The messages shown to the user while <paramref name="action"/> runs.</summary>
    Friend Function MessagesShown(action As Action) As List(Of String)
        Dim messages As New MajICTests.Messages()
        GallaTor.UI.Core.UserMessage.Initialize(messages, messages, messages, messages, messages)
        Try
            action()
        Finally
            GallaTor.UI.Core.UserMessage.Initialize(Nothing, Nothing, Nothing, Nothing, Nothing)
        End Try
        Return messages.Shown
    End Function

End Module
