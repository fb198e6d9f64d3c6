Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.Documents.ManifElevage

    ''' <summary>
    ''' Panneau - Bovin de race 14 (broutards présentés)
    ''' </summary>
    Friend NotInheritable Class Doc_ManifElevage_Panneau_14_Presentation
        Inherits Doc_ManifElevage_Base_PanneauxRaciaux67

        ''' <summary>
        ''' Becomes the title of this placard; unlike the model 68 placards, it is fixed here rather
        ''' than passed to a constructor.
        ''' </summary>
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Panneau - Bovin race 14"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            ' The template path is assigned after the base handler has run, so this path is the
            ' one that stays on e.
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            ' The name is fixed here, unlike the model 68 placards, which take theirs from their
            ' constructor.
            e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\Panneau Race 14 - Présentation.doc"
        End Sub

        ''' <summary>Only race 14 animals of category BP, the code Doc_ManifElevage_Panneau_TR_Presentation refuses.</summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            Dim bp = e.DataEntity
            ' AndAlso stops at a missing race, so an animal without RaceSujet is cancelled instead
            ' of throwing; both codes must match exactly.
            If bp.RaceSujet IsNot Nothing AndAlso bp.RaceSujet.CodeRace = "14" AndAlso bp.CodeCategorie = "BP" Then
                ' The base writes the common fields and sets Handled itself.
                MyBase.OnDocumentBeginWriteData(e)
            Else
                ' A cancelled animal gets no copy of the template.
                e.Cancel = True
                e.Handled = True
            End If
        End Sub
    End Class

End Namespace
