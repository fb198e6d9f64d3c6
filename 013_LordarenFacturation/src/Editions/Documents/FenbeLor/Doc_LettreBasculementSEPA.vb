' Fills a Word letter about switching to SEPA for one invoice whose SEPA data shows a first debit
' taken over from the national scheme before a fixed cut-off. OnDocumentBeginWriteData delegates
' to the shared Write. Write either sets Cancel, so no letter is produced for that invoice, or
' writes the recipient address, edition date, tiers code and mandate reference into form fields.
' The address comes from the herd's mailing address when the tiers is a Cheptel, otherwise from
' the invoice itself.
Imports Lordaren.Core
Imports Lordaren.Core.Editions
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Exceptions
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Core

Namespace Editions.Documents.FenbeLor

    Friend NotInheritable Class Doc_LettreBasculementSEPA
        Inherits LordarenWordDocument(Of Facture)


        Public Sub New(ByVal nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub


        Public Overrides ReadOnly Property Description As String
            Get
                Return "Lettre d'information basculement SEPA (TELBEVAN Elevage)"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)
            e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE_Lettre basculement SEPA.doc"
        End Sub


        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))

            MyBase.OnDocumentBeginWriteData(e)
            ' Write may cancel the document; Handled is set in both cases.
            Write(e)
            e.Handled = True
        End Sub


        Private Shared Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            ' Récupération de la facture
            Dim factureCourante = e.DataEntity
            Dim sepa = factureCourante.Sepa


            ' Récupération des données à imprimer
            Dim codeTiers = factureCourante.Tiers.FormattedNumeroTiers

            ' Stays Nothing unless the tiers number is of Cheptel type and the object really is a
            ' Cheptel; otherwise the invoice's own IAdresse is used.
            Dim cheptelTiers As Cheptel = Nothing
            ' Cheptel pour récupérer l'adresse
            If factureCourante.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then cheptelTiers = TryCast(factureCourante.Tiers, Cheptel)

            ' Adresse pour la facture
            Dim adresse As IAdresse = If(cheptelTiers Is Nothing, DirectCast(factureCourante, IAdresse), cheptelTiers.AdresseCourrier)

            ' Any failed condition cancels this document only. Missing SEPA data, an
            ' initialisation other than ReprisePrelNational, a value date after the cut-off, or
            ' IsFirst being false all skip the letter.
            If sepa Is Nothing Then
                e.Cancel = True
                ' Traitement des conditions pour la facture
            ElseIf sepa.TypeInitialisationSepa <> TypeInitSepa.ReprisePrelNational Then
                e.Cancel = True
            ElseIf factureCourante.DateValeur > DateTime.ParseExact("20141231", "yyyyMMdd", Nothing) Then
                ' ParseExact yields midnight at the start of the cut-off day, so a value date on
                ' that day with any later time counts as after it and cancels.
                e.Cancel = True
            ElseIf sepa.IsFirst = False Then
                e.Cancel = True
            Else

                ' Génération du document Word
                Dim dtEdition = If(factureCourante.EditionAvisPrelevement Is Nothing, DateTime.Now, factureCourante.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

                ' The edition date is the initial print date of the direct debit notice when that
                ' edition exists, otherwise the time of this run.
                Dim wordDoc = e.Document
                wordDoc.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                wordDoc.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                wordDoc.FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                wordDoc.FormFieldSetValue("DtEdition", dtEdition.ToShortDateString())
                wordDoc.FormFieldSetValue("Cheptel", codeTiers)
                wordDoc.FormFieldSetValue("CodeOctave", factureCourante.Tiers.CodeBellemex)
                ' The mandate reference comes from the same SEPA data that passed the checks
                ' above, so sepa is never Nothing here.
                wordDoc.FormFieldSetValue("NumRUM", sepa.ReferenceUniqueMandat)
            End If
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub
    End Class
End Namespace
