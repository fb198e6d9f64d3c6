Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' Information notice on the electronic identification of sheep and goats, sent with the
    ''' 2010 and 2011 sheep/goat contribution calls and printed as the template stands. As with the
    ''' letter, model 1 is for department 67 and model 2 for the other departments: each
    ''' contribution keeps only its own model.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_InfoIdentElectronique_Quarelia
        Inherits LordarenWordDocument(Of Cotisation)

        Private ReadOnly _Annee As GallaTor.Objets.References.Annee
        Private ReadOnly _NumModele As NumeroModeleDocument

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee, ByVal numModele As NumeroModeleDocument)
            MyBase.New(nombreExemplaires)
            If annee Is Nothing Then Throw New ArgumentNullException(NameOf(annee))
            _Annee = annee
            _NumModele = numModele
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "{0} - Information identification électronique Ovins/Caprins - Année {1}".ToFormatInvariant(If(_NumModele = NumeroModeleDocument.Modele1, "67", "68"), _Annee.Notation4Chiffres)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            e.ModeleFileName = "{0}\Cotisation\{1}\COTIS_DALROLOR_{2}_Info Identification Electronique Ovins Caprins.doc".ToFormatInvariant(
                                   ModeleDirectory, _Annee.Notation4Chiffres, If(_NumModele = NumeroModeleDocument.Modele1, "67", "68"))
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            e.Cancel = ((e.DataEntity.NumeroTiers.ToDepartement() = 67) <> (_NumModele = NumeroModeleDocument.Modele1))
            e.Handled = True
        End Sub

    End Class
End Namespace
