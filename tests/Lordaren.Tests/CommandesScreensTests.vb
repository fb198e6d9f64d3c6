Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton
Imports Lordaren.InterServices.Objets

''' <summary>
''' The order screens of part 007: the mass-order screen's list of tiers and the order-batch control.
''' </summary>
<Collection("MajIC")>
Public Class CommandesScreensTests

    Private NotInheritable Class TiersDeTest
        Inherits Tiers

        Public Sub New(numero As String)
            SetNumeroTiers(New IdentifiantTiers(numero, TypeTiersEnum.Cheptel))
        End Sub
    End Class

    Private Shared Sub WithUser(action As Action)
        WinformsKryptonTests.AsUser(MenuDeadEndsTests.RegisteredLordarenUser(), action)
    End Sub

    ''' <summary>A tiers loaded a second time (typed again, or listed again in the Excel file) is refused, so it gets one order.</summary>
    <Fact>
    Public Sub MassOrdersListTakesEachTiersOnce()
        ' The screen's selectors read the server as they are built, so only its list of tiers is set up here.
        Dim frm As Object = FormatterServices.GetUninitializedObject(GetType(Forms.Commandes.CommandesMasse))
        GetType(Forms.Commandes.CommandesMasse).GetField("_Tiers", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, TiersCollection.NewInstance())
        Dim add As MethodInfo = GetType(Forms.Commandes.CommandesMasse).GetMethod("AddTiers", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim added As New List(Of Boolean)
        Dim shown = MessagesShown(
            Sub()
                added.Add(CBool(add.Invoke(frm, {New TiersDeTest("68123456")})))
                added.Add(CBool(add.Invoke(frm, {New TiersDeTest("68123456")})))
                added.Add(CBool(add.Invoke(frm, {New TiersDeTest("68654321")})))
            End Sub)
        Assert.Equal({True, False, True}, added)
        Assert.Single(shown)
        Assert.StartsWith("Tiers déjà sélectionné", shown(0))
    End Sub

    ''' <summary>A batch whose changes fail validation stays in the control with the user's entries, instead of being wiped.</summary>
    <Fact>
    Public Sub OrderBatchControlKeepsABatchThatFailsValidation()
        Dim kept As Object = Nothing
        Dim shown = MessagesShown(
            Sub()
                WithUser(Sub()
                             Using ctl As New Controls.CtlMajLotCde()
                                 ' No category: the batch is refused when the user saves it.
                                 Assert.True(ctl.LoadLotCde(New LotCde With {.Annee = New Annee(2024)}))
                                 Raise(Find(Of Control)(ctl, "Btn_Modifier"), "OnClick")
                                 kept = GetType(Controls.CtlMajLotCde).GetProperty("_Lot", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ctl)
                             End Using
                         End Sub)
            End Sub)
        Assert.NotNull(kept)
        Assert.Single(shown)
        Assert.EndsWith("La catégorie de lot de commande n'est pas définie !", shown(0))
    End Sub

    ''' <summary>An archiving of a slip that is refused at the save (here, no year) leaves the slip as it was and is not announced.</summary>
    <Fact>
    Public Sub SlipArchivingThatIsNotSavedLeavesTheSlipUnarchived()
        Dim bord As New Bordereau()
        Dim announced As Integer = 0
        Dim saved As Boolean = True
        Dim shown = MessagesShown(
            Sub()
                WithUser(Sub()
                             Using ctl As New Controls.CtlFactureMajBordereauEncaissement()
                                 AddHandler ctl.BordereauUpdated, Sub(s, e) announced += 1
                                 GetType(Controls.CtlFactureMajBordereauEncaissement).GetField("_Bordereau", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(ctl, bord)
                                 saved = CBool(GetType(Controls.CtlFactureMajBordereauEncaissement).GetMethod("ArchivageBordereau", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, {True}))
                             End Using
                         End Sub)
            End Sub)
        Assert.False(saved)
        Assert.False(bord.HasEncaissementCompta)
        Assert.Equal(0, announced)
        Assert.Single(shown)
        Assert.StartsWith("Bordereau de paiements : saisie incomplète", shown(0))
    End Sub

End Class
