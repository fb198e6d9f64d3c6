Imports System.Security.Principal
Imports System.Threading
Imports System.Windows.Forms
Imports GallaTor.Objets.References
Imports Lordaren.Core.UI
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security
Imports Lordaren.Winforms.Krypton.Controls
Imports Lordaren.Winforms.Krypton.Forms.Security

''' <summary>
''' The screens and controls of Lordaren.Winforms.Krypton (part 022), and the bovine selector of
''' part 008, up to their first call to a server: their designers, resources and the rules that
''' run without data.
''' </summary>
Public Class WinformsKryptonTests

    Friend Shared Sub AsUser(user As IPrincipal, action As Action)
        Dim previous As IPrincipal = Thread.CurrentPrincipal
        Thread.CurrentPrincipal = user
        Try
            action()
        Finally
            Thread.CurrentPrincipal = previous
        End Try
    End Sub

    <Fact>
    Public Sub ProfilesScreenNamesNoApplicationForAUserRunningNone()
        AsUser(New LordarenUser(),
               Sub()
                   ' A user running no application gets the error placeholder instead of a name.
                   Using profils As New GestionProfils()
                       Assert.Equal("## ERROR ##", profils.Controls.Find("txtNomApplication", True).Single().Text)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TiersSelectorFollowsTheAllowedTypes()
        ' No user of the rights system: the selector starts on no type instead of asking the server.
        AsUser(New GenericPrincipal(New GenericIdentity("x"), {}),
               Sub()
                   Using selector As New TiersSelector()
                       selector.AllowedTiers = TiersFilterMode.EntreprisesAgricoles
                       Assert.Equal(TypeTiersEnum.EntrepriseBellemex, selector.TypeSelectedTiers)

                       selector.AllowedTiers = TiersFilterMode.Cheptel
                       Assert.Equal(TypeTiersEnum.Cheptel, selector.TypeSelectedTiers)
                       Assert.False(selector.NumeroTiersComplete)

                       ' With no type allowed, the selector falls back to the unknown type, always complete.
                       selector.AllowedTiers = TiersFilterMode.None
                       Assert.Equal(TypeTiersEnum.None, selector.TypeSelectedTiers)
                       Assert.True(selector.NumeroTiersComplete)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub TiersSelectorTakesANonNumericPasteForACompany()
        AsUser(New GenericPrincipal(New GenericIdentity("x"), {}),
               Sub()
                   Using selector As New TiersSelector() With {.AllowedTiers = TiersFilterMode.EntreprisesAgricoles}
                       ' A paste passes by the key filter: the company number is then incomplete, not an error.
                       selector.Controls.Find("txtNumTiers", True)(0).Text = "12AB"
                       Assert.False(selector.NumeroTiersComplete)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub BovinSelectorRaisesOneChangeWhenItsHandlerSetsTheBovin()
        Using selector As New Lordaren.Elevage.Winforms.Krypton.Controls.Belterex.BovinSelector()
            Dim raised As Integer = 0
            ' The handler writes the number it looked up back into the selector; a few rounds at most.
            AddHandler selector.BovinChanged,
                Sub()
                    raised += 1
                    If raised < 5 Then selector.Bovin = New Lordaren.Elevage.Objets.Belterex.IdentifiantBovin("FR", "1234567890")
                End Sub
            selector.Controls.Find("txtNumBovin", True)(0).Text = "1234567890"
            selector.GetType().GetMethod("txtNumBovin_Leave", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(selector, {selector, EventArgs.Empty})
            Assert.Equal(1, raised)
        End Using
    End Sub

    <Fact>
    Public Sub DepartementSelectorOffersAllDepartementsFirst()
        Using selector As New DepartementSelector()
            selector.InitializeDepartements()
            selector.SelectFirstItem()
            Assert.Equal(Departement.ToutDepart, selector.Departement)
            Assert.Equal("- Tout départ. - ", selector.LibelleDepartement)
        End Using
    End Sub

End Class
