Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.Facturation.Winforms.Krypton
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' The requests, order batches and movements check screens list the organisations the user is allowed;
''' a request's "Mise à jour des titres" opens its titles window; the stock of circulation documents records movements.
''' </summary>
<Collection("MajIC")>
Public Class MenuDeadEndsTests

#Region "Helpers"

    ''' <summary>A user whose registration is read, with one allowed organisation: the screens' organisation lists need no rights database.</summary>
    Friend Shared Function RegisteredLordarenUser() As LordarenUser
        Dim user As New LordarenUser()
        Dim registered As New RegisteredUser()
        registered.AllowedOrganismes.Add(New Organisme With {.IdOrganisme = "EDE67", .LibelleCourt = "EDE 67"})
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(LordarenUser).GetField("_UserInfo", flags).SetValue(user, registered)
        GetType(LordarenUser).GetField("_Loaded_UserInfo", flags).SetValue(user, True)
        Return user
    End Function

    ''' <summary>
    ''' Runs <paramref name="action"/> as a registered user, with the dictionaries read from the server
    ''' holding the entries given here.
    ''' </summary>
    Private Shared Sub AsRegisteredUser(action As Action)
        Seed(Of RefParamDiversDictionary, RefParamDivers)({New RefParamDivers("DEMFACT_FORCE_EXPORT", Nothing, Nothing, 0, False, Nothing)}, Function(p) p.CodeRef)
        Seed(Of TypeOperationDocCircDictionary, RefFacturationDivers)({New RefFacturationDivers("TYOPDC", "A", "Ajustement"),
                                                                      New RefFacturationDivers("TYOPDC", "D", "Distribution éleveur"),
                                                                      New RefFacturationDivers("TYOPDC", "L", "Livraison de l'imprimeur")}, Function(r) r.ValRef)
        Try
            WinformsKryptonTests.AsUser(RegisteredLordarenUser(), action)
        Finally
            Seed(Of RefParamDiversDictionary, RefParamDivers)(Nothing, Nothing)
            Seed(Of TypeOperationDocCircDictionary, RefFacturationDivers)(Nothing, Nothing)
        End Try
    End Sub

    ''' <summary>Gives a dictionary that the program reads once from the server these entries; Nothing lets it read them again.</summary>
    Private Shared Sub Seed(Of TDic As Dictionary(Of String, TValue), TValue)(entries As IEnumerable(Of TValue), key As Func(Of TValue, String))
        Dim instance As FieldInfo = GetType(TDic).GetField("_Instance", BindingFlags.Static Or BindingFlags.NonPublic)
        Dim dic As TDic = Nothing
        If entries IsNot Nothing Then
            dic = DirectCast(FormatterServices.GetUninitializedObject(GetType(TDic)), TDic)
            GetType(Dictionary(Of String, TValue)).GetConstructor(Type.EmptyTypes).Invoke(dic, Nothing)
            For Each entry As TValue In entries
                dic.Add(key(entry), entry)
            Next
        End If
        instance.SetValue(Nothing, dic)
    End Sub

#End Region

    ''' <summary>Each screen's organisation list holds the organisations the user is allowed.</summary>
    <Fact>
    Public Sub OrganisationListsHoldTheUsersOrganisations()
        Dim screens As New Dictionary(Of String, Func(Of Form)) From {
            {"GestDemFact", Function() New Forms.Compta.GestDemFact(New NoEditionWorker())},
            {"LotCommandes", Function() New Forms.Commandes.LotCommandes(New NoEditionWorker())},
            {"VerifCotisationMvtBovin", Function() New Forms.GestionCotisation.VerifCotisationMvtBovin(New NoEditionWorker())}
        }
        AsRegisteredUser(
            Sub()
                For Each screen In screens
                    Using frm As Form = screen.Value.Invoke()
                        Dim organismes = Find(Of LabeledComboBox)(Find(Of Control)(frm, "ctlOrganisme"), "cmbOrganisme")
                        Assert.True(organismes.Count = 1, screen.Key)
                    End Using
                Next
            End Sub)
    End Sub

    ''' <summary>"Mise à jour des titres" opens the titles window of the request, which, once shown, loads the invoices of that request.</summary>
    <Fact>
    Public Sub TitlesUpdateOpensTheTitlesOfTheRequest()
        Dim demFact As New DemandeFacturation()
        GetType(GallaTor.Objets.Core.DataEntity).GetMethod("SetObjectDatabasePrimaryKeyValue", BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {GetType(Object)}, Nothing).Invoke(demFact, {42})
        Dim journal As String = Nothing
        MessagesShown(
            Sub()
                AsRegisteredUser(
                    Sub()
                        Using frm As New Forms.Compta.GestDemFact(New NoEditionWorker()), closer As New Timer With {.Interval = 300}
                            ' Should a server answer, the window would wait for the user: it is closed.
                            AddHandler closer.Tick, Sub() Application.OpenForms.OfType(Of Forms.Compta.DetailTitres)().ToList().ForEach(Sub(f) f.Close())
                            closer.Start()
                            Dim ctl As Controls.CtlFactureMajDemFact = Find(Of Controls.CtlFactureMajDemFact)(frm, "ucMajDemFact")
                            Dim raise As MethodInfo = GetType(Controls.CtlFactureMajDemFact).GetMethod("OnDemandeFacturationActionRequested", BindingFlags.Instance Or BindingFlags.NonPublic)
                            journal = CommandsSent(Sub() raise.Invoke(ctl, {New Controls.DemandeFacturationEventArgs(demFact, Controls.ControleDemandeFacturationAction.ShowDetailTitres)}))
                        End Using
                    End Sub)
            End Sub)
        Assert.Contains("dbo.sp_getcol_FAC_FACTURE_DemFact", journal)
        Assert.Contains("@CdDemandeFact = 42", journal)
    End Sub

    ''' <summary>
    ''' A movement entered on the stock screen passes the movement's checks: a distribution to a breeder
    ''' cannot add documents, so nothing is sent; a withdrawal by adjustment is sent with a negative count.
    ''' </summary>
    <Fact>
    Public Sub StockScreenRecordsAMovementThatPassesItsChecks()
        Dim refused As String = Nothing
        Dim saved As String = Nothing
        Dim shown = MessagesShown(
            Sub()
                AsRegisteredUser(
                    Sub()
                        Using frm As New Lordaren.Elevage.Winforms.Krypton.Forms.Ipg.StockDocCirc()
                            ' The screen reads its operation types, then its inventory, which no server answers here.
                            CommandsSent(Sub() Raise(frm, "OnLoad"))
                            Dim types = Find(Of ComboBox)(frm, "cmbTypeOperation")
                            Dim enregistrer = Find(Of Button)(frm, "btnEnregistrer")
                            Find(Of NumericUpDown)(frm, "nudNombreDocuments").Value = 5
                            types.SelectedIndex = 1
                            refused = CommandsSent(Sub() Raise(enregistrer, "OnClick"))
                            types.SelectedIndex = 0
                            Find(Of CheckBox)(frm, "ckRetrait").Checked = True
                            Find(Of TextBox)(frm, "txtCommentaire").Text = "Inventaire"
                            saved = CommandsSent(Sub() Raise(enregistrer, "OnClick"))
                        End Using
                    End Sub)
            End Sub)
        Assert.Contains(shown, Function(m) m.EndsWith("au stock avec le type d'opération 'Distribution éleveur' !"))
        Assert.DoesNotContain("Action_MVT_DOC_CIRC", refused)
        Assert.Contains("StoredProcedure : dbo.Action_MVT_DOC_CIRC", saved)
        Assert.Contains("@MODE = I", saved)
        Assert.Contains("@TypeOperation = A", saved)
        Assert.Contains("@TypeTiers = NULL", saved)
        Assert.Contains("@NbDocuments = -5", saved)
        Assert.Contains("@Commentaire = Inventaire", saved)
    End Sub

End Class
