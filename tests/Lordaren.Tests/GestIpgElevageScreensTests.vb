Imports System.Windows.Forms
Imports Lordaren.Facturation.UIWorkers
Imports FC = Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers
Imports EF = Lordaren.Elevage.Winforms.Krypton.Forms

''' <summary>
''' The livestock screens that GestIpg's menu opens, up to their first call to a server.
''' </summary>
<Collection("MajIC")>
Public Class GestIpgElevageScreensTests

    ''' <summary>
    ''' Looks up an instance method by name, public or not, and calls it; anything the called method
    ''' throws comes back wrapped in a TargetInvocationException, which is what ReachesAServer
    ''' catches.
    ''' </summary>
    Private Shared Sub Invoke(target As Object, name As String, ParamArray args As Object())
        target.GetType().GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(target, args)
    End Sub

    ''' <summary>True when <paramref name="action"/>, run with no execution context, stops at the creation of a data worker.</summary>
    Private Shared Function ReachesAServer(action As Action) As Boolean
        ' The worker context is shared by the whole process (hence the "MajIC" collection). It is
        ' cleared so that creating a data worker fails, and the Finally puts it back for the other
        ' tests.
        Dim contexte = Lordaren.Core.Data.LordarenSqlServerWorker.Contexte
        Lordaren.Core.Data.LordarenSqlServerWorker.Contexte = Nothing
        Try
            action()
            Return False
        Catch ex As Reflection.TargetInvocationException
            ' The full text of the wrapped exception, inner exceptions and stack included, is
            ' searched for the DataWorker.NewInstance frame. Any other failure gives False, and so
            ' does an action that ends without throwing.
            Return ex.ToString().Contains("DataWorker.NewInstance")
        Finally
            Lordaren.Core.Data.LordarenSqlServerWorker.Contexte = contexte
        End Try
    End Function

    ''' <summary>
    ''' Builds a deferred click with the form as sender and empty EventArgs, so that ReachesAServer
    ''' can run it inside its cleared context.
    ''' </summary>
    Private Shared Function Click(form As Form, handler As String) As Action
        Return Sub() Invoke(form, handler, form, EventArgs.Empty)
    End Function

    <Fact>
    Public Sub SuiviImpayeTiersSearchesTheUnpaidAccountsOfItsMode()
        Dim loader As New FC.ElevageMajFormLoader(New NoEditionWorker())
        Using form As New FC.SuiviImpayeTiers(loader, FC.ModeSuiviImpayeTiers.ControleLaitier)
            ' OnLoad is called directly: the Load handlers run and set the title from the mode,
            ' but the form is never shown.
            Invoke(form, "OnLoad", EventArgs.Empty)
            Assert.StartsWith("Contrôle Laitier", form.Text)
            Assert.True(ReachesAServer(Click(form, "btnRechercher_Click")))
        End Using
        ' A mode the screen does not know is refused when it opens.
        Using form As New FC.SuiviImpayeTiers(loader, CType(0, FC.ModeSuiviImpayeTiers))
            ' Zero, cast to the mode enum, stands for a mode the screen does not know. The refusal
            ' arrives wrapped by reflection, hence TargetInvocationException rather than the inner
            ' exception.
            Assert.Throws(Of Reflection.TargetInvocationException)(Sub() Invoke(form, "OnLoad", EventArgs.Empty))
        End Using
    End Sub

    <Fact>
    Public Sub SuiviActiviteCLLoadsTheActivityOfTheChosenYear()
        Using form As New EF.Statistiques.SuiviActiviteCL()
            Assert.True(ReachesAServer(Click(form, "btnRechercher_Click")))
        End Using
    End Sub

    <Fact>
    Public Sub StockDocCircLoadsTheInventoryWhenItOpens()
        Using form As New EF.Ipg.StockDocCirc()
            Assert.True(ReachesAServer(Sub() Invoke(form, "OnLoad", EventArgs.Empty)))
        End Using
    End Sub

    <Fact>
    Public Sub ConsultEquaLooksUpTheRendererOfTheHerdsCommune()
        Using form As New EF.Ipg.ConsultEqua()
            ' Find with False searches only the direct child controls, and Single requires exactly
            ' one box of that name. The herd number is filled in before the search is clicked.
            form.Controls.Find("txtNumCheptel", False).Single().Text = "67001001"
            Assert.True(ReachesAServer(Click(form, "btnRechercher_Click")))
        End Using
    End Sub

End Class
