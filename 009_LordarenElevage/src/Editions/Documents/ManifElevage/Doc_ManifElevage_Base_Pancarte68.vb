Imports GallaTor.Objets.Editions

Namespace Editions.Documents.ManifElevage

    ''' <summary>
    ''' Base of the single-sheet placards (the model 68 and Quarelia groups): one template, named at
    ''' construction, printed for every animal given with the fields of every placard.
    ''' </summary>
    Friend MustInherit Class Doc_ManifElevage_Base_Pancarte68
        Inherits Doc_ManifElevage_Base_PanneauxRaciaux67

        Private ReadOnly _Description As String
        Private ReadOnly _Modele As String

        ''' <param name="description">Title of the placard.</param>
        ''' <param name="modele">Template file, in the ManifElevage folder of the user's templates.</param>
        Protected Sub New(description As String, modele As String)
            _Description = description
            _Modele = modele
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return _Description
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            e.ModeleFileName = $"{ModeleDirectory}\ManifElevage\{_Modele}"
        End Sub

    End Class

End Namespace
