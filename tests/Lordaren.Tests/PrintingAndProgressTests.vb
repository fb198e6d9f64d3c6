Imports System.Windows.Forms
Imports GallaTor.Config
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.UI.Core
Imports Lordaren.Core.Data
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security
Imports Word = NetOffice.WordApi

''' <summary>
''' Printing of the mail-merges and reports: the test-mode switches of GestIpg, the documents and the
''' printer the screen asks for, and the progress a report and a command give the screen.
''' </summary>
<Collection("MajIC")>
Public Class PrintingAndProgressTests

#Region "A mail-merge of letters to breeders"

    ''' <summary>
    ''' A breeder built wholly in its constructor, so the mail-merge has one element without any
    ''' data read; every instance gets the same number, and only the name differs.
    ''' </summary>
    Private NotInheritable Class TiersDeTest
        Inherits Tiers

        Public Sub New(nom As String)
            SetNumeroTiers(New IdentifiantTiers("68123456", TypeTiersEnum.Cheptel))
            ' Destinataire1 is what Lettre writes into the NomEleveur field, which the tests read
            ' back through the Word document's form fields.
            SetDestinataire1(nom)
        End Sub
    End Class

    ''' <summary>A letter whose template is named after its group.</summary>
    Private NotInheritable Class Lettre
        Inherits BaseWordInteropDocument(Of Tiers)

        ''' <summary>
        ''' The same string is the description and the template name, so Documents can find this
        ''' letter's Word document by the path it was opened from.
        ''' </summary>
        Private ReadOnly _Modele As String

        Public Sub New(modele As String)
            MyBase.New(1)
            _Modele = modele
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return _Modele
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            ' For "Lettre choisie" this gives M:\Modeles\Lettre choisie.doc, the exact string
            ' Documents compares OpenedFrom against; the two must change together.
            e.ModeleFileName = "M:\Modeles\" & _Modele & ".doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Tiers, GallaTor.Office.Interop.WordDocument))
            ' The breeder's name is the only data written into each letter.
            e.Document.FormFieldSetValue("NomEleveur", e.DataEntity.Destinataire1)
            e.Handled = True
        End Sub
    End Class

    ''' <summary>A history entry that keeps, in its mail-merge's list, the title of each save.</summary>
    Private NotInheritable Class Historique
        Implements IEditHisto, IEntitySaveSupport

        ''' <summary>
        ''' This list is the owning Envoi's Historique, passed down through Courrier, so saves from
        ''' every group land in one list in the order they happen.
        ''' </summary>
        Private ReadOnly _Enregistrements As List(Of String)
        Private ReadOnly _Titre As String

        Public Sub New(enregistrements As List(Of String), titre As String)
            _Enregistrements = enregistrements
            _Titre = titre
        End Sub

        ''' <summary>
        ''' Id is never assigned, so it stays 0.
        ''' </summary>
        Public ReadOnly Property Id As Integer Implements IEditHisto.Id
        Public ReadOnly Property Suivis As IReadOnlyList(Of IEditHistoSuivi) = New List(Of IEditHistoSuivi) Implements IEditHisto.Suivis
        Public ReadOnly Property IsDirty As Boolean = True Implements IEntitySaveSupport.IsDirty

        ''' <summary>
        ''' The follow-up is dropped, so Suivis stays empty.
        ''' </summary>
        Public Sub AddSuivi(suivi As IEditHistoSuivi) Implements IEditHisto.AddSuivi
        End Sub

        Public Function SaveToDatabase() As Boolean Implements IEntitySaveSupport.SaveToDatabase
            ' Appending the title is a save's only effect: an empty Historique means no group was
            ' saved, which is what the history-off and cancel tests check.
            _Enregistrements.Add(_Titre)
            Return True
        End Function
    End Class

    ''' <summary>A group of one letter, kept in the history.</summary>
    Private NotInheritable Class Courrier
        Inherits BaseOfficeGroupeDocument(Of Tiers)

        Private ReadOnly _Titre As String
        Private ReadOnly _Enregistrements As List(Of String)

        Public Sub New(titre As String, enregistrements As List(Of String))
            MyBase.New(SuiviBehaviour.LoadSuiviFromDatabase)
            _Titre = titre
            _Enregistrements = enregistrements
            ' Each group holds exactly one letter, whose template is named after the group's
            ' title, so the title, the template path and the history entry are one string.
            AddDocument(New Lettre(titre))
        End Sub

        Public Overrides ReadOnly Property Titre As String
            Get
                Return _Titre
            End Get
        End Property

        Public Overrides ReadOnly Property CodeModele As Integer = 49105
        Public Overrides ReadOnly Property HasReedition As Boolean = False
        Public Overrides ReadOnly Property ShowInList As Boolean = True
        ''' <summary>
        ''' The group asks to be recorded; with HistorisationEnabled off, the first test shows that
        ''' nothing reaches the list anyway.
        ''' </summary>
        Protected Overrides ReadOnly Property CanHistoriseEdition As Boolean = True

        Protected Overrides Function CreateEditionInitiale(entity As Tiers, modeEdition As ModeEdition, suiviReponse As Boolean) As IEditHisto
            ' Each first edition gets a new entry bound to the shared list and this group's title.
            Return New Historique(_Enregistrements, _Titre)
        End Function

        Protected Overrides Function CreateEditionRelance(edit As IEditHisto, suiviReponse As Boolean) As IEditHisto
            ' A reminder reuses the entry it is given, unchanged.
            Return edit
        End Function
    End Class

    ''' <summary>A mail-merge of one group per title to a breeder; with more than one, the user chooses the groups.</summary>
    Private NotInheritable Class Envoi
        Inherits BaseOfficeInteropPublipostage(Of Tiers)

        Private ReadOnly _Titres As String()
        ''' <summary>The titles of the groups recorded in the history, in order.</summary>
        Public ReadOnly Historique As New List(Of String)

        ''' <summary>
        ''' Exactly one element, so each group prints once and NombreElementPrinted is 1.
        ''' </summary>
        Public Sub New(ParamArray titres As String())
            _Titres = titres
            InternalAjouterElement(New TiersDeTest("EARL du Ried"))
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer = 49105
        Public Overrides ReadOnly Property Titre As String = "Envoi aux éleveurs"

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                ' With one title the user is not asked to choose documents; with two, the
                ' "Documents à imprimer" dialog opens, as
                ' TheScreenAsksWhichDocumentsToPrintThenThePrinter expects.
                Return _Titres.Length > 1
            End Get
        End Property

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Tiers
            Return Nothing
        End Function

        Protected Overrides Sub OnLoadingGroupeDocuments(e As LoadingGroupeDocumentsEventArgs(Of Tiers))
            ' Groups are made at each loading, in title order, all writing into the same
            ' Historique.
            For Each t In _Titres
                e.Groupes.Add(New Courrier(t, Historique))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The printer answer: either CancelPrint, or the new and old printer names.
    ''' </summary>
    Private NotInheritable Class Choix
        Implements IUserChoosePrinter
        Public Property CancelPrint As Boolean Implements IUserChoosePrinter.CancelPrint
        Public Property NewPrinter As String Implements IUserChoosePrinter.NewPrinter
        Public Property OldPrinter As String Implements IUserChoosePrinter.OldPrinter
    End Class

    ''' <summary>The Word documents opened from the template of <paramref name="modele"/>.</summary>
    Private Shared Function Documents(modele As String) As List(Of Word.Document)
        ' Looks through the documents of every running Word instance, so two tests using the same
        ' title would both match; each test therefore uses its own titles, and Single or Empty
        ' tells whether that letter was written.
        Return Word.Application.Instances.SelectMany(Function(a) a.Documents).Where(Function(d) d.OpenedFrom = "M:\Modeles\" & modele & ".doc").ToList()
    End Function

    ''' <summary>Answers each dialog opened while <paramref name="action"/> runs; gives their titles.</summary>
    Private Shared Function DialogsAnswered(answer As Func(Of Form, DialogResult), action As Action) As List(Of String)
        Dim titles As New List(Of String)
        ' Application.Idle fires inside a modal dialog's message loop too, so the handler reaches
        ' each dialog while Print is blocked in ShowDialog.
        Dim onIdle As EventHandler = Sub(s, e)
                                         ' Only forms still without a result are answered, so a
                                         ' dialog closing is not answered twice; ToList copies the
                                         ' forms first, because setting DialogResult closes a form
                                         ' and changes OpenForms.
                                         For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.DialogResult = DialogResult.None).ToList()
                                             titles.Add(f.Text)
                                             f.DialogResult = answer(f)
                                         Next
                                     End Sub
        AddHandler Application.Idle, onIdle
        Try
            action()
        Finally
            ' Removed even when the action throws, so later dialogs in other tests are not
            ' answered by this handler.
            RemoveHandler Application.Idle, onIdle
        End Try
        Return titles
    End Function

#End Region

    <Fact>
    Public Sub PrintingAndHistorySwitchedOffWriteTheLettersButPrintAndRecordNothing()
        Dim modeTest As New Envoi("Lettre mode test")
        ' These switches are shared by the whole process; the class is in the MajIC collection, so
        ' xUnit does not run it alongside other tests of that collection while the switches are
        ' off.
        GallaTor.Config.ApplicationContext.PrintingEnabled = False
        GallaTor.Config.ApplicationContext.HistorisationEnabled = False
        Try
            modeTest.Print(False, False, Nothing)
        Finally
            ' Restored in Finally, so a failing Print cannot leave printing or history off for
            ' later tests.
            GallaTor.Config.ApplicationContext.PrintingEnabled = True
            GallaTor.Config.ApplicationContext.HistorisationEnabled = True
        End Try
        ' Nothing recorded and nothing printed, yet the letter exists with its field filled, and
        ' the element still counts as printed.
        Assert.Empty(modeTest.Historique)
        Dim lettre As Word.Document = Documents("Lettre mode test").Single()
        Assert.Equal("EARL du Ried", lettre.FormFields("NomEleveur").Result)
        Assert.Empty(lettre.PrintOuts)
        Assert.Equal(1, modeTest.NombreElementPrinted)

        ' Switched on, the letter is recorded, then printed.
        Dim normal As New Envoi("Lettre hors mode test")
        normal.Print(False, False, Nothing)
        Assert.Equal({"Lettre hors mode test"}, normal.Historique)
        Assert.Equal({1}, Documents("Lettre hors mode test").Single().PrintOuts)
    End Sub

    <Fact>
    Public Sub TheLettersArePrintedOnThePrinterChosenOrNotAtAllWhenTheChoiceIsCancelled()
        Dim imprimante As New Envoi("Lettre au secrétariat")
        ' The handler answers the printer request, so no printer dialog opens.
        AddHandler imprimante.UIChoosePrinterUI, Sub(s, e) e.SetReponse(New Choix With {.NewPrinter = "Imprimante du secrétariat", .OldPrinter = "Défaut"})
        imprimante.Print()
        Dim annule As New Envoi("Lettre annulée")
        AddHandler annule.UIChoosePrinterUI, Sub(s, e) e.SetReponse(New Choix With {.CancelPrint = True})
        annule.Print()

        Dim lettre As Word.Document = Documents("Lettre au secrétariat").Single()
        ' The chosen name becomes the Word application's active printer before the single
        ' print-out.
        Assert.Equal("Imprimante du secrétariat", lettre.Application.ActivePrinter)
        Assert.Equal({1}, lettre.PrintOuts)
        ' A cancelled printer choice stops the run before any letter is written, and before
        ' anything is recorded.
        Assert.Empty(Documents("Lettre annulée"))
        Assert.Empty(annule.Historique)
    End Sub

    <Fact>
    Public Sub TheScreenAsksWhichDocumentsToPrintThenThePrinter()
        ' The form connects the mail-merge's UI events to its own dialogs, so the real choice and
        ' print dialogs open instead of test handlers.
        Using form As New GallaTor.Winforms.Krypton.Forms.BaseForm()
            Dim envoi As New Envoi("Lettre choisie", "Relevé écarté")
            form.ConnectBaseFormEvents(envoi)
            Dim dialogs As List(Of String) = DialogsAnswered(Function(f)
                                                                 For Each liste In f.Controls.OfType(Of CheckedListBox)()
                                                                     ' The answer unchecks "Relevé écarté" in the
                                                                     ' document choice and accepts with OK.
                                                                     liste.SetItemChecked(liste.Items.IndexOf("Relevé écarté"), False)
                                                                 Next
                                                                 Return DialogResult.OK
                                                             End Function, AddressOf envoi.Print)
            ' The documents, then the printer (Mono's print dialog).
            Assert.Equal({"Documents à imprimer", "Print"}, dialogs)
            ' Only the checked document is written, printed and recorded.
            Assert.Equal({1}, Documents("Lettre choisie").Single().PrintOuts)
            Assert.Empty(Documents("Relevé écarté"))
            Assert.Equal({"Lettre choisie"}, envoi.Historique)

            ' Cancelled there, nothing is printed and no printer is asked.
            Dim annule As New Envoi("Lettre non choisie", "Relevé non choisi")
            form.ConnectBaseFormEvents(annule)
            ' Cancelling the document choice closes the run, so the printer dialog never opens.
            Assert.Equal({"Documents à imprimer"}, DialogsAnswered(Function(f) DialogResult.Cancel, AddressOf annule.Print))
            Assert.Empty(Documents("Lettre non choisie"))
        End Using
    End Sub

    <Fact>
    Public Sub AReportTellsTheScreenOfTheQueryOfItsDataAndOfItsFailure()
        ' The data layer needs an execution context before the report can build its query.
        SetContexte()
        Dim events As New List(Of DataProcessingEventType)
        Using etat As New ListeTarifs(New ParamListeTarifs(New Organisme With {.IdOrganisme = "CAIAE", .LibelleCourt = "CAIA"}, New Date(2024, 3, 1)), String.Empty, 1, New CategorieArticle())
            AddHandler etat.DataProcessingEventOccured, Sub(s, e) events.Add(e.EventType)
            ' The tariffs are read from the server: the run stops there.
            Assert.True(ScreenBuilding.ReachedServer(Record.Exception(AddressOf etat.Imprimer)))
            ' Even after the failure, the report is no longer marked as executing.
            Assert.False(etat.IsExecutingQuery)
        End Using
        ' Exactly two events, in order: the query began, then it failed.
        Assert.Equal({DataProcessingEventType.BeginExecQuery, DataProcessingEventType.ExecQueryError}, events.ToArray())
    End Sub

    <Fact>
    Public Sub ACommandRunWithAHandlerGivesItsEventsToTheScreen()
        SetContexte()
        Dim events As New List(Of String)
        Dim handler As EventHandler(Of DataProcessingEventArgs) = Sub(s, e)
                                                                       ' Begin events are recorded by their command text,
                                                                       ' all other events by their type name.
                                                                       Dim debut = TryCast(e.EventArgs, BeginExecQueryEventArgs)
                                                                       events.Add(If(debut Is Nothing, e.EventType.ToString(), debut.CommandText))
                                                                   End Sub
        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
        ' Each command tells the handler it begins; the SQL client then stops it at the connection.
        Assert.True(ScreenBuilding.ReachedServer(Record.Exception(Function() worker.ExecuteNonQuery(handler, CommandType.Text, "UPDATE FAC_ADH_PREL_AUTO SET Bic=NULL WHERE 1=0;"))))
        Assert.True(ScreenBuilding.ReachedServer(Record.Exception(Function() worker.ExecuteScalar(handler, CommandType.StoredProcedure, "dbo.sp_Give_StockRestant_V_INVENTAIRE_DOC_CIRC"))))
        ' Only the two command texts are recorded, so each command gave the handler its begin
        ' event and no other event.
        Assert.Equal({"UPDATE FAC_ADH_PREL_AUTO SET Bic=NULL WHERE 1=0;", "dbo.sp_Give_StockRestant_V_INVENTAIRE_DOC_CIRC"}, events)
    End Sub

End Class
