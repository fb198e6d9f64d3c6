Imports System.Threading
Imports GallaTor.Objets.Editions
Imports Lordaren.Core.Editions
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security
Imports Word = NetOffice.WordApi

Public Class LordarenWordDocumentTests

    ''' <summary>
    ''' A Tiers carrying only what the letter reads: its number and type, its postal code, and its
    ''' first addressee line.
    ''' </summary>
    Private NotInheritable Class TiersDeTest
        Inherits Tiers

        Public Sub New(numero As String, type As TypeTiersEnum, codePostal As String, nom As String)
            SetNumeroTiers(New IdentifiantTiers(numero, type))
            SetCodePostal(codePostal)
            SetDestinataire1(nom)
        End Sub
    End Class

    ''' <summary>A letter of the suite's shape: the user's template, a field per line, and the département.</summary>
    Private NotInheritable Class LettreDepartement
        Inherits BaseMultiDepartementWordDocument(Of Tiers)

        Public Sub New()
            MyBase.New(2)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Lettre de test"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            ' The template path is ModeleDirectory plus a fixed subpath. With the user set in the
            ' test this is M:\Modeles\Facturation\Lettre.doc, which is the path the test then
            ' looks the opened document up by.
            e.ModeleFileName = ModeleDirectory & "\Facturation\Lettre.doc"
        End Sub

        ''' <summary>
        ''' Fills both form fields itself and sets Handled, which WriteData hands back. The
        ''' département is the integer from DetermineDepartementAppartenance turned to text, for
        ''' example "68" for herd 68123456.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Tiers, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            e.Document.FormFieldSetValue("NomEleveur", e.DataEntity.Destinataire1)
            e.Document.FormFieldSetValue("Departement", CInt(DetermineDepartementAppartenance(e.DataEntity)).ToString())
            e.Handled = True
        End Sub
    End Class

    <Fact>
    Public Sub LetterIsFilledFromTheUsersTemplateAndPrintedThroughWord()
        ' The thread principal is swapped for a user with a template folder and put back in
        ' Finally, so tests that follow keep their own principal.
        Dim previous = Thread.CurrentPrincipal
        Thread.CurrentPrincipal = New LordarenUser() With {.ModeleDirectory = "M:\Modeles"}
        Try
            ' The Word session and the letter are disposed together at the end of the block, after
            ' every field check.
            Using session = GallaTor.Office.Interop.WordApplication.NewInstance(), lettre As New LettreDepartement()
                Assert.True(lettre.LoadDocument(session, ModeEditionDocument.Edition))
                Dim doc As Word.Document = Word.Application.Instances.SelectMany(Function(a) a.Documents).
                    Single(Function(d) d.OpenedFrom = "M:\Modeles\Facturation\Lettre.doc")

                ' A herd takes its département from its number, whatever its postal code.
                Assert.True(lettre.WriteData(New TiersDeTest("68123456", TypeTiersEnum.Cheptel, "67000", "EARL du Ried"), ModeEditionDocument.Edition, Nothing).Handled)
                ' Fields are read after PrintOut, so the check covers the values the document
                ' holds when printed.
                lettre.PrintOut()
                Assert.Equal("EARL du Ried", doc.FormFields("NomEleveur").Result)
                Assert.Equal("68", doc.FormFields("Departement").Result)

                ' Any other tiers goes by postal code.
                lettre.WriteData(New TiersDeTest("12345", TypeTiersEnum.EntrepriseBellemex, "67100", "Abattoir"), ModeEditionDocument.Edition, Nothing)
                lettre.PrintOut()
                Assert.Equal("67", doc.FormFields("Departement").Result)
                ' The document recorded exactly two print-outs, one per PrintOut call, each with
                ' the value 2.
                Assert.Equal({2, 2}, doc.PrintOuts)
            End Using
        Finally
            Thread.CurrentPrincipal = previous
        End Try
    End Sub

End Class
