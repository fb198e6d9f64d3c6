Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    ''' <summary>
    ''' Sheep/goat ear-tag order form sent with the 2010 sheep/goat contribution call, filled with
    ''' the herd and its address. Model 1 is for department 67 and model 2 for the other
    ''' departments: each contribution keeps only its own model.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_BonCommandeOC_Quarelia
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
                Return "{0} - Bon de commande Ovins/Caprins - Année {1}".ToFormatInvariant(If(_NumModele = NumeroModeleDocument.Modele1, "67", "68"), _Annee.Notation4Chiffres)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            e.ModeleFileName = "{0}\Cotisation\{1}\COTIS_DALROLOR_{2}_Bon de commande Ovins Caprins.doc".ToFormatInvariant(
                                   ModeleDirectory, _Annee.Notation4Chiffres, If(_NumModele = NumeroModeleDocument.Modele1, "67", "68"))
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            Dim fact = e.DataEntity.Facture
            If (e.DataEntity.NumeroTiers.ToDepartement() = 67) <> (_NumModele = NumeroModeleDocument.Modele1) Then
                e.Cancel = True
            Else
                e.Document.FormFieldSetValue("Cheptel", fact.Tiers.FormattedNumeroTiers)
                e.Document.FormFieldSetValue("NomEleveur", fact.Destinataire1)
                e.Document.FormFieldSetValue("Adresse", fact.AdresseSeuleFormatted.ToPrintString)
                e.Document.FormFieldSetValue("CPVille", fact.CodePostalCommune)
            End If
            e.Handled = True
        End Sub

    End Class
End Namespace
