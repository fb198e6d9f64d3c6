Imports System.Reflection
Imports System.Windows.Forms
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Elevage.Objets.ManifElevage
Imports Lordaren.Elevage.Winforms.Krypton.Forms.ManifElevage

''' <summary>
''' The livestock-show screens (part 023), up to their first call to a server: each loads its
''' years and shows from EDE as it opens, so their rules are run here on objects made in memory,
''' through the screens' own handlers.
''' </summary>
<Collection("MajIC")>
Public Class ManifElevageScreensTests

    Private Shared Function Capture() As MajICTests.Messages
        Dim m As New MajICTests.Messages
        UserMessage.Initialize(m, m, m, m, m)
        Return m
    End Function

    ''' <summary>Runs a private handler or method of a screen.</summary>
    Private Shared Sub Run(screen As Object, name As String, ParamArray args() As Object)
        screen.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(screen, args)
    End Sub

    Private Shared Sub Click(screen As Object, handler As String)
        Run(screen, handler, screen, EventArgs.Empty)
    End Sub

    ''' <summary>A field, or a designer's component (WithEvents property), of a screen.</summary>
    Private Shared Function Part(Of T)(screen As Object, name As String) As T
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p As PropertyInfo = screen.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return CType(p.GetValue(screen), T)
        Return CType(screen.GetType().GetField(name, flags).GetValue(screen), T)
    End Function

    Private Shared Sub SetField(screen As Object, name As String, value As Object)
        screen.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(screen, value)
    End Sub

    ''' <summary>
    ''' Runs as a user outside the suite's rights database: the holder's selector of the animals'
    ''' screen asks that database the default type of tiers of a user of the suite.
    ''' </summary>
    Private Shared Sub AsPlainUser(action As Action)
        WinformsKryptonTests.AsUser(New Security.Principal.GenericPrincipal(New Security.Principal.GenericIdentity("test"), {}), action)
    End Sub

    Private Shared Function Enabled(screen As Control, ParamArray names() As String) As Boolean()
        Return names.Select(Function(n) screen.Controls.Find(n, True).Single().Enabled).ToArray()
    End Function

    ''' <summary>Each screen opens until it first reads a database (it reaches the worker, or the SQL client stops it).</summary>
    <Fact>
    Public Sub ScreensOpenUntilTheirFirstCallToAServer()
        Dim screens As New Dictionary(Of String, Func(Of Form)) From {
            {"MajEvenement", Function() New MajEvenement()},
            {"MajCriteres", Function() New MajCriteres(New Evenement())},
            {"GestBovinInscritManif", Function() New GestBovinInscritManif()},
            {"GestSectionManif", Function() New GestSectionManif()},
            {"AffectationSection", Function() New AffectationSection()},
            {"GestExtractions", Function() New GestExtractions()},
            {"ImpressionPanneaux", Function() New ImpressionPanneaux()},
            {"ChoosePanneauDialog", Function() New ChoosePanneauDialog(PanneauMode.Enregistrement)}
        }
        Capture()
        AsPlainUser(Sub() OpenEach(screens))
    End Sub

    Private Shared Sub OpenEach(screens As Dictionary(Of String, Func(Of Form)))
        ' A window's Load reports its failure to Application.ThreadException.
        Dim failure As Exception = Nothing
        Dim onThread As Threading.ThreadExceptionEventHandler = Sub(sender, e) failure = e.Exception
        AddHandler Application.ThreadException, onThread
        Try
            For Each screen In screens
                failure = Nothing
                failure = If(Record.Exception(Sub()
                                                  Using f As Form = screen.Value.Invoke()
                                                      Assert.False(String.IsNullOrEmpty(f.Text), screen.Key)
                                                      f.Show()
                                                  End Using
                                              End Sub), failure)
                If failure IsNot Nothing Then
                    Assert.True(failure.ToString().Contains("DataWorker.NewInstance") OrElse failure.ToString().Contains("SqlClient"), screen.Key & ": " & failure.ToString())
                End If
            Next
        Finally
            RemoveHandler Application.ThreadException, onThread
        End Try
    End Sub

    ''' <summary>MajEvenement: a show is saved only with its title.</summary>
    <Fact>
    Public Sub ShowWithoutTitleIsNotSaved()
        Dim shown As MajICTests.Messages = Capture()
        Using f As New MajEvenement()
            Part(Of BindingSource)(f, "dBindMajManifestation").DataSource = New Evenement() With {.DateManifestation = New Date(2024, 5, 4)}
            Click(f, "btnAddManif_Click")
        End Using
        Assert.EndsWith("Le titre de la manifestation est obligatoire !", shown.Shown.Single())
    End Sub

    ''' <summary>MajCriteres: a new criterion stays in entry when its ages are the wrong way round.</summary>
    <Fact>
    Public Sub CriterionWithAgesReversedStaysInEntry()
        Dim shown As MajICTests.Messages = Capture()
        Using f As New MajCriteres(New Evenement())
            Part(Of BindingSource)(f, "dBindCritereMaj").DataSource = New CritereParticipation() With {.CodeEvenement = 7, .AgeMinimum = 36, .AgeMaximum = 24}
            SetField(f, "_ModeMajCritere", ModeMajObjet.Add)
            Run(f, "MajAffiche")
            Assert.Equal({True, False, False, False}, Enabled(f, "btnAddCritere", "btnModifCritere", "btnSupprCritere", "btnNewCritere"))

            Click(f, "btnAddCritere_Click")
            Assert.EndsWith("L'âge minimum ne peut être supérieur à l'âge maximum !", shown.Shown.Single())
            Assert.True(Enabled(f, "btnAddCritere").Single())
        End Using
    End Sub

    ''' <summary>A criterion on the age at first calving alone is a valid condition.</summary>
    <Fact>
    Public Sub CriterionOnTheAgeAtFirstCalvingAloneIsValid()
        Dim shown As MajICTests.Messages = Capture()
        Dim critere As New CritereParticipation() With {.CodeEvenement = 7, .AgePremierVelageMinimum = 24, .AgePremierVelageMaximum = 36}
        Assert.True(critere.Validate())
        Assert.Empty(shown.Shown)
    End Sub

    ''' <summary>GestBovinInscritManif: an alert is lifted or reactivated according to its state.</summary>
    <Fact>
    Public Sub AlertButtonsFollowTheAlertLifted()
        AsPlainUser(Sub()
                        Using f As New GestBovinInscritManif()
                            Dim alertes As BindingSource = Part(Of BindingSource)(f, "dBindAlertes")
                            alertes.DataSource = New List(Of AlerteBovinPresente) From {New AlerteBovinPresente()}
                            Assert.Equal({True, False, True}, Enabled(f, "btnLeverAlerte", "btnReactiverAlerte", "btnDetailAlerte"))

                            alertes.DataSource = New List(Of AlerteBovinPresente) From {New AlerteBovinPresente() With {.DateLevee = New Date(2024, 5, 4)}}
                            Assert.Equal({False, True, True}, Enabled(f, "btnLeverAlerte", "btnReactiverAlerte", "btnDetailAlerte"))
                        End Using
                    End Sub)
    End Sub

    ''' <summary>MajAlerte: the dialog (which opens without server) shows who lifted the alert and when, once lifted.</summary>
    <Fact>
    Public Sub AlertDialogShowsTheLiftOnceLifted()
        ' The alert names the user of the suite who lifts it.
        WinformsKryptonTests.AsUser(New Lordaren.Progs.Objets.Security.LordarenUser(),
               Sub()
                   Dim alerte As New AlerteBovinPresente()
                   Using f As New MajAlerte(alerte, Nothing)
                       f.Show()
                       Dim leve = Function() {"txtDtLevee", "txtUserLevee"}.Select(Function(n) f.Controls.Find(n, True).Single().Visible).ToArray()
                       Assert.Equal("Bovin : N/A", f.Controls.Find("lblTitre", True).Single().Text)
                       Assert.Equal("ID : 0", f.Controls.Find("lblIdAlerte", True).Single().Text)
                       Assert.Equal({False, False}, leve())

                       alerte.LeverAlerte()
                       Run(f, "MajAffiche")
                       Assert.Equal({True, True}, leve())
                   End Using
               End Sub)
    End Sub

    ''' <summary>GestSectionManif: sections move up or down according to their place in the list.</summary>
    <Fact>
    Public Sub SectionOrderButtonsFollowThePosition()
        Using f As New GestSectionManif()
            Dim sections As BindingSource = Part(Of BindingSource)(f, "dBindListeSections")
            sections.DataSource = SectionCollection.NewInstance(Enumerable.Range(1, 3).Select(Function(i) New Section() With {.NumOrdre = i}))
            Assert.Equal({False, True, True}, Enabled(f, "Btn_Up_Section", "Btn_Down_Section", "btnAffecterBovins"))

            sections.Position = 1
            Assert.Equal({True, True}, Enabled(f, "Btn_Up_Section", "Btn_Down_Section"))
            sections.Position = 2
            Assert.Equal({True, False}, Enabled(f, "Btn_Up_Section", "Btn_Down_Section"))

            sections.DataSource = SectionCollection.NewInstance()
            Run(f, "MajAffiche")
            Assert.Equal({False, False, False}, Enabled(f, "Btn_Up_Section", "Btn_Down_Section", "btnAffecterBovins"))
        End Using
    End Sub

    ''' <summary>AffectationSection: once a breed's catalogue is sent, its animals are no longer renumbered or moved in bulk.</summary>
    <Fact>
    Public Sub SentCatalogueLocksRenumberingAndBulkAssignment()
        Using f As New AffectationSection()
            Dim race As New Groupe() With {.Titre = "Montbéliarde"}
            SetField(f, "_IsLoading", True)
            f.Controls.Find("cmbRace", True).Cast(Of LabeledComboBox)().Single().Initialize(New IntegerComboItemCollection From {{1, race.Titre, race}})

            Run(f, "MajAffiche")
            Assert.Equal({True, True, True}, Enabled(f, "btnRenumeroter", "btnAffectationAuto", "btnRemoveAllSections"))
            ' No section chosen: no animal can be put in or taken out.
            Assert.Equal({False, False}, Enabled(f, "btnAddSection", "btnRemoveSection"))

            race.EnvoyerCatalogue()
            Run(f, "MajAffiche")
            Assert.Equal({False, False, False}, Enabled(f, "btnRenumeroter", "btnAffectationAuto", "btnRemoveAllSections"))
        End Using
    End Sub

    ''' <summary>GestExtractions: the export buttons are those of the extraction chosen, once a breed is chosen.</summary>
    <Fact>
    Public Sub ExportButtonsFollowTheChosenExtraction()
        Using f As New GestExtractions()
            Dim exports As ExportManifElevageCollection = ExportManifElevageCollection.NewInstance()
            SetField(f, "_ColExports", exports)
            SetField(f, "_FormLoaded", True)
            Dim liste As BindingSource = Part(Of BindingSource)(f, "dBindExports")
            liste.DataSource = exports
            Assert.Equal({False, False, False}, Enabled(f, "btnExportExcel", "btnExportWord", "btnExportOther"))

            Dim race As New Groupe() With {.Titre = "Toutes races"}
            f.Controls.Find("cmbRace", True).Cast(Of LabeledComboBox)().Single().Initialize(New IntegerComboItemCollection From {{1, race.Titre, race}})
            ' As choosing a show does once it has listed its breeds.
            Run(f, "MajAffiche")
            For i As Integer = 0 To exports.Count - 1
                liste.Position = i
                Assert.Equal({exports(i).CanExportExcel, exports(i).CanExportWord, exports(i).CanExportOther}, Enabled(f, "btnExportExcel", "btnExportWord", "btnExportOther"))
                Assert.Equal({exports(i)}, exports.Where(Function(x) x.Selected))
            Next
        End Using
    End Sub

    ''' <summary>ImpressionPanneaux: animals are added by group once groups are listed; an empty list is neither printed nor emptied.</summary>
    <Fact>
    Public Sub PlacardScreenAddsByGroupOnceGroupsAreListed()
        Using f As New ImpressionPanneaux()
            Run(f, "MajAffiche")
            f.CompteElements()
            Assert.Equal({False, False, False, False}, Enabled(f, "Btn_AjouterGrp", "Btn_AjouterBovin", "Btn_Print", "Btn_Supprimer"))

            Dim race As New Groupe() With {.Titre = "Holstein"}
            f.Controls.Find("cmbGroupe", True).Cast(Of LabeledComboBox)().Single().Initialize(New IntegerComboItemCollection From {{1, race.Titre, race}})
            Assert.Equal({True, False}, Enabled(f, "Btn_AjouterGrp", "Btn_AjouterBovin"))
        End Using
    End Sub

    ''' <summary>ChoosePanneauDialog: saving needs an existing folder; the model chosen is handed back as its type.</summary>
    <Fact>
    Public Sub PlacardDialogNeedsAnExistingFolderToSave()
        Dim shown As MajICTests.Messages = Capture()
        Dim modele As Lordaren.Elevage.Editions.Publipostages.PanneauBovinBasePublipostage = PanneauxtManifElevageCollection.NewInstance().First()
        Using f As New ChoosePanneauDialog(PanneauMode.Enregistrement)
            f.Controls.Find("cmbPancarte", True).Cast(Of LabeledComboBox)().Single().Initialize(New IntegerComboItemCollection From {{modele.CodeModele, modele.Titre, modele}})
            f.Controls.Find("txtFolder", True).Single().Text = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
            Click(f, "Btn_OK_Click")
            Assert.StartsWith("Dossier de stockage non valide", shown.Shown.Single())

            f.Controls.Find("txtFolder", True).Single().Text = IO.Path.GetTempPath()
            Click(f, "Btn_OK_Click")
            Assert.Single(shown.Shown)
            Assert.False(f.CancelPrint)
            Assert.Equal(modele.GetType(), f.ModelSelected)
        End Using
        Assert.Throws(Of InvalidOperationException)(Function() New ChoosePanneauDialog(CType(7, PanneauMode)))
    End Sub

    ''' <summary>ChoosePanneauDialog: saving to a folder needs no printer, so the dialog opens without one.</summary>
    <Fact>
    Public Sub PlacardDialogSavesWithoutAPrinter()
        Dim shown As MajICTests.Messages = Capture()
        Using f As New ChoosePanneauDialog(PanneauMode.Enregistrement)
            f.Show()
            Assert.Empty(shown.Shown)
            Assert.False(f.CancelPrint)
        End Using
    End Sub

End Class
