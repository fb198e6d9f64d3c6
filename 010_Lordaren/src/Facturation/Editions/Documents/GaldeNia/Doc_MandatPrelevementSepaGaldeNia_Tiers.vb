' Fills a Word SEPA direct debit mandate form for a tiers, using one fixed template.
' OnDocumentBeginWriteData delegates to Write_PrelSepa. That method writes the herd, holder and
' address fields only when the tiers number is of herd type, and cancels the document otherwise.
' Handled is set after the write in both outcomes, and the reset step only adds that flag to the
' base class.
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions

Namespace Facturation.Editions.Documents.GaldeNia

#Region " Tiers "

    ''' <summary>
    ''' SEPA direct debit mandate for a herd keeper. It is only filled for tiers of the herd type.
    ''' </summary>
    Friend Class Doc_MandatPrelevementSepaGaldeNia_Tiers
        Inherits LordarenWordDocument(Of InterServices.Objets.Tiers)

#Region " Constructeur(s) "

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

#End Region

#Region " Propriétés "

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Mandat de prélèvement SEPA (Organisme Exemple)"
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' The template path is appended to the base class's ModeleDirectory.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnLoadingDocuments(e)

            e.ModeleFileName =
                ModeleDirectory & "\Facturation\CAIAE - Mandat de prélèvement SEPA.doc"
        End Sub

        ''' <summary>
        ''' Impression des enregistrements.
        ''' </summary>
        ''' <param name="e">Données pour l'évènement.</param>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of InterServices.Objets.Tiers, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)

            ' Handled is set even when Write_PrelSepa has cancelled the document.
            Write_PrelSepa(e)

            e.Handled = True
        End Sub

        ''' <summary>
        ''' Ecriture des données dans le document.
        ''' </summary>
        ''' <param name="e">Arguments de l'individu à imprimer.</param>
        Private Shared Sub Write_PrelSepa(e As DocumentWriteDataEventArgs(Of InterServices.Objets.Tiers, WordDocument))
            ' The formatted number of the tiers being printed fills the Cheptel field.
            Dim tiers = e.DataEntity
            Dim cheptel = tiers.FormattedNumeroTiers
            ' Only herd-type tiers numbers get a mandate. Any other type sets Cancel and leaves
            ' every field unset.
            If tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
                With e.Document
                    .FormFieldSetValue("Cheptel", cheptel)
                    ' The holder number gets an "FR " prefix, so holder 12345678 becomes "FR
                    ' 12345678".
                    .FormFieldSetValue("NumDetenteur", "FR " & tiers.NumeroTiers.NumeroDetenteur)
                    .FormFieldSetValue("NumOctave", tiers.CodeBellemex)

                    ' --- Détails
                    .FormFieldSetValue("Destinataire1", tiers.Destinataire1)
                    .FormFieldSetValue("Destinataire2", tiers.Destinataire2)
                    .FormFieldSetValue("ComplementAdresse", tiers.ComplementAdresse)
                    .FormFieldSetValue("AdresseVoie", tiers.AdresseVoie)
                    .FormFieldSetValue("DistributionSpeciale", tiers.DistributionSpeciale)
                    .FormFieldSetValue("CodePostalCommune", tiers.CodePostalCommune)
                    .FormFieldSetValue("Pays", tiers.Pays)
                End With
            Else
                e.Cancel = True
            End If
        End Sub

        ''' <summary>
        ''' Reset only adds the Handled flag to the base behaviour.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of InterServices.Objets.Tiers, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)

            e.Handled = True
        End Sub

#End Region

    End Class

#End Region

End Namespace
