Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports GallaTor.Config
Imports Lordaren.Progs.DBUpdater
Imports Lordaren.Progs.MajIC
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' What the starts ask the rights system for, and the header buttons of the screens
''' (MajCotisation's "Passer en facture" …, MajCommande's "Réinitialiser").
''' </summary>
<Collection("MajIC")>
Public Class StartsAndHeaderButtonsTests

    <Fact>
    Public Sub EachStart_AsksForTheApplicationThatItsRightsUpdaterAnswersTo()
        Dim contexte As ContexteExecution = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, False, False)
        Dim userOf = Function(code As String) New LordarenUser(New LordarenApplication With {.CodeApplication = code}, contexte)

        Assert.NotNull(New MajICDroitUpdater(userOf(Lordaren.Progs.MajIC.ClientWinforms.Demarrage.CodeApplication)).Application)
        Assert.NotNull(New DBUpdaterDroitUpdater(userOf(Lordaren.Progs.DBUpdater.Demarrage.CodeApplication)).Application)
    End Sub

    <Fact>
    Public Sub HeaderButton_FollowsVisibleAndEnabled_AndRaisesItsClick()
        Using form As New Form(), group As New KryptonHeaderGroup()
            Dim spec As New ButtonSpecHeaderGroup With {.Text = "Réinitialiser", .Enabled = ButtonEnabled.False}
            Dim clicks As Integer = 0
            AddHandler spec.Click, Sub() clicks += 1
            group.ButtonSpecs.AddRange({spec})
            form.Controls.Add(group)
            form.Show()

            Dim button As Button = group.Controls.OfType(Of Label)().SelectMany(Function(l) l.Controls.OfType(Of Button)()).Single()
            Assert.Equal("Réinitialiser", button.Text)
            Assert.True(button.Visible)
            Assert.False(button.Enabled)

            spec.Enabled = ButtonEnabled.True
            ' The click as the button raises it (PerformClick also asks the window to take the focus).
            Raise(button, "OnClick")
            Assert.Equal(1, clicks)

            spec.Visible = False
            Assert.False(button.Visible)
        End Using
    End Sub

End Class
