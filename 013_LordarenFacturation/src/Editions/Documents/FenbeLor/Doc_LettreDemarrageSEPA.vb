' Fills a Word letter announcing the start of SEPA direct debit for one invoice, laid out like the
' switch-over letter but printed under different conditions. Write checks the invoice's SEPA data
' and either cancels this document or writes the recipient, edition date, tiers code and mandate
' reference fields. OnDocumentBeginWriteData marks the event handled whichever way Write went.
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

    Friend NotInheritable Class Doc_LettreDemarrageSEPA
        Inherits LordarenWordDocument(Of Facture)


        Public Sub New(ByVal nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub


        Public Overrides ReadOnly Property Description As String
            Get
                Return "Lettre d'information - Démarrage SEPA (TELBEVAN Elevage)"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)
            e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE_Lettre démarrage SEPA.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))

            MyBase.OnDocumentBeginWriteData(e)
            Write(e)
            e.Handled = True
        End Sub


        Private Shared Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            ' Récupération de la facture
            Dim factureCourante = e.DataEntity
            Dim sepa = factureCourante.Sepa


            ' Récupération des données à imprimer
            Dim codeTiers = factureCourante.Tiers.FormattedNumeroTiers

            ' Filled only when the tiers is of Cheptel type and casts to Cheptel; otherwise the
            ' address comes from the invoice.
            Dim cheptelTiers As Cheptel = Nothing
            ' Cheptel pour récupérer l'adresse
            If factureCourante.Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then cheptelTiers = TryCast(factureCourante.Tiers, Cheptel)

            ' Adresse pour la facture
            Dim adresse As IAdresse = If(cheptelTiers Is Nothing, DirectCast(factureCourante, IAdresse), cheptelTiers.AdresseCourrier)


            ' Controle des conditions de la facture
            If sepa Is Nothing OrElse (factureCourante.DateValeur <= DateTime.ParseExact("20141231", "yyyyMMdd", Nothing) AndAlso sepa.TypeInitialisationSepa <> TypeInitSepa.MandatSepa) OrElse sepa.IsFirst = False Then
                ' The letter prints only when SEPA data exists, IsFirst is true, and either the
                ' value date is after the cut-off or the initialisation is MandatSepa. A value
                ' date on or before the cut-off prints only for MandatSepa, while a later one
                ' prints for any initialisation type, including ReprisePrelNational.
                e.Cancel = True
            Else
                ' Génération du document Word
                Dim dtEdition = If(factureCourante.EditionAvisPrelevement Is Nothing, DateTime.Now, factureCourante.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

                ' The edition date comes from the initial print of the direct debit notice when
                ' that edition exists, so later runs show the same date.
                Dim wordDoc = e.Document
                wordDoc.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                wordDoc.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                wordDoc.FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                wordDoc.FormFieldSetValue("DtEdition", dtEdition.ToShortDateString())
                wordDoc.FormFieldSetValue("Cheptel", codeTiers)
                wordDoc.FormFieldSetValue("CodeOctave", factureCourante.Tiers.CodeBellemex)
                ' sepa cannot be Nothing in this branch, because the first test of the condition
                ' above cancels that case.
                wordDoc.FormFieldSetValue("NumRUM", sepa.ReferenceUniqueMandat)
            End If
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub
    End Class
End Namespace
