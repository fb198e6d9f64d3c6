' Fills a single, year-independent Word letter returning a cheque for an invoice.
' OnLoadingDocuments sets the fixed template path, and OnDocumentBeginWriteData writes the
' receipt, herd, order, date, address and amount fields, then marks the write handled. Unlike the
' contribution letters, it writes in every edition mode.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions

Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

Imports WordDocument = GallaTor.Office.Interop.WordDocument

Namespace Editions.Documents.FenbeLor

    Friend NotInheritable Class Doc_Lettre_Renvoi_ChequeFenbeLor
        Inherits LordarenWordDocument(Of Facture)

        Public Sub New(nombreExemplaires As Int32)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Renvoi chèque - Organisme Valmont"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If
            MyBase.OnLoadingDocuments(e)
            e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE_Lettre renvoi cheque.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)
            ' Entité de données pour laquelle est généré le document
            Dim facture As Facture = e.DataEntity
            ' Le numéro de cheptel
            Dim numeroTiers As String = facture.Tiers.FormattedNumeroTiers
            ' Coordonnées d'envoi
            Dim adresse As IAdresse = facture.Tiers.AdresseCourrier
            ' Falls back to the Tiers itself when no mailing address is set.
            If adresse Is Nothing Then adresse = facture.Tiers
            ' Totalisation de la facture
            facture.RecalculTotaux()
            ' Date d'édition
            Dim dateEdition As Date
            ' A letter already recorded in EditionLettreAnomalie keeps its first edition date on
            ' reprint; only an invoice with no such record gets today's date.
            If facture.EditionLettreAnomalie Is Nothing Then
                dateEdition = Date.Now
            Else
                dateEdition = facture.EditionLettreAnomalie.SuiviInitial.DateHeureEdition
            End If
            ' Ecriture dans le document Word
            With e.Document
                .FormFieldSetValue("NumRecu", facture.LibelleNumeroOrdreComplet)
                .FormFieldSetValue("NumTiers", numeroTiers)
                Dim commande As Commande = facture.Commande
                ' An invoice without an order prints " - " in NumCommande.
                If commande Is Nothing Then
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                End If
                .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString)
                .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                ' Net.Ttc is read after the RecalculTotaux call above, so the printed amount
                ' reflects freshly recalculated totals.
                .FormFieldSetValue("Montant", facture.Net.Ttc.ToCurrencyString(2))
            End With
            ' On considère le document traité
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Calls the base reset and then marks the event handled.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class

End Namespace
