Imports System.Reflection
Imports System.Windows.Forms
Imports GallaTor.Objets.References
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Objets
Imports Lordaren.Progs.Objets.Security
Imports FG = Lordaren.Facturation.Winforms.Krypton.Forms.GestionCotisation
Imports FC = Lordaren.Facturation.Winforms.Krypton.Forms.Compta

''' <summary>
''' The screens "Mise en facturation des cotisations" and "Recherche des n° compta." that GestIpg's menu
''' opens, through their job up to its first call to a server.
''' </summary>
<Collection("MajIC")>
Public Class MiseFacturationRechNumComptaTests

    ''' <summary>Runs <paramref name="action"/> as a user whose registration (rights, organisations) is already read.</summary>
    Private Shared Sub AsRegisteredUser(action As Action)
        WinformsKryptonTests.AsUser(MenuDeadEndsTests.RegisteredLordarenUser(), action)
    End Sub

    Private Shared Sub Click(form As Control, name As String)
        Raise(Find(Of Control)(form, name), "OnClick")
    End Sub

    ''' <summary>
    ''' The search asks for the contributions of the type that are not cancelled and not yet put into
    ''' invoicing; putting a ticked one into invoicing starts with reading its invoice.
    ''' </summary>
    <Fact>
    Public Sub MiseFacturationSearchesContributionsNotYetInvoicedAndPutsTheTickedOnesIntoInvoicing()
        AsRegisteredUser(
            Sub()
                Using form As New FG.MiseFacturationCotisation()
                    Dim typeCot As New TypeCotisation With {.Campagne = New Annee(2024)}
                    Find(Of LabeledComboBox)(form, "cmbTypeCotisation").Initialize(New IntegerComboItemCollection From {{7, "Cotisation bovine", typeCot}})

                    Dim search As String = SavedCommands.CommandsSent(Sub() Click(form, "Btn_Rechercher"))
                    Assert.Contains("dbo.sp_getcol_FAC_COMPL_COTISATION", search)
                    Assert.Contains("@TestMiseEnFact = True" & vbLf & "    @EstMiseEnFact = False", search.Replace(vbCr, ""))
                    Assert.Contains("@TestAnnule = True" & vbLf & "    @EstAnnule = False", search.Replace(vbCr, ""))

                    Dim cotisation As New Cotisation(typeCot) With {.Selected = True}
                    GetType(GallaTor.Objets.Core.DataEntity).GetField("_DatabasePrimaryKeyValue", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(cotisation, 42)
                    GetType(FG.MiseFacturationCotisation).GetField("_Cotisations", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(form, CotisationCollection.NewInstance({cotisation}))
                    Dim putIntoInvoicing As String = SavedCommands.CommandsSent(Sub() Click(form, "Btn_MettreFacturation"))
                    Assert.Contains("dbo.sp_get_FAC_FACTURE_ComplCotisation" & vbLf & "    @CdComplCotisation = 42", putIntoInvoicing.Replace(vbCr, ""))
                End Using
            End Sub)
    End Sub

    ''' <summary>A search whose criterion is empty is refused; an accounting number is looked up without its surrounding spaces.</summary>
    <Fact>
    Public Sub RechNumComptaRefusesAnEmptyCriterionAndLooksUpTheAccountingNumber()
        AsRegisteredUser(
            Sub()
                Using form As New FC.RechNumCompta()
                    Dim shown = ScreenBuilding.MessagesShown(Sub() Click(form, "Btn_Rechercher"))
                    Assert.Equal({"Recherche impossible | Le critère de recherche choisi n'est pas renseigné."}, shown)

                    Find(Of Control)(form, "txtCodeCompta").Text = " 4110023 "
                    Dim search As String = SavedCommands.CommandsSent(Sub() Click(form, "Btn_Rechercher"))
                    Assert.Contains("dbo.sp_getcol_TIERS_CodeOctave", search)
                    Assert.Contains("@CodeOctave = 4110023" & vbLf, search.Replace(vbCr, ""))
                End Using
            End Sub)
    End Sub

End Class
