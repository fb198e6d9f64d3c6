' Fills a Word letter returning a cheque for an invoice tied to an order, from a single fixed
' template. OnDocumentBeginWriteData cancels invoices without an order. Otherwise it recalculates
' the totals and writes the piece and order numbers, dates, the mailing address and the net amount
' including tax. Handled is set in both cases, and the reset step only adds that flag to the base
' class.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions

Namespace Facturation.Editions.Documents.GaldeNia

    Friend NotInheritable Class Doc_Lettre_Renvoi_ChequeGaldeNia_Commande
        Inherits LordarenWordDocument(Of Facture)

#Region " Constructeur(s) "

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

#End Region

#Region " SPECIFICS to Lordaren Document "

#Region " Propriétés "

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Renvoi chèque - Organisme Exemple"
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
                ModeleDirectory & "\Facturation\CAIAE_Lettre renvoi cheque - Commande.doc"
        End Sub

        ''' <summary>
        ''' The base call comes first. The order check then decides between cancelling and filling
        ''' the fields.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)

            Dim facture = e.DataEntity

            ' An invoice without an order is cancelled, yet it still reaches Handled = True below.
            If Not facture.HasCommande Then
                ' !! PAS DE COMMANDE !!

                e.Cancel = True

            Else
                Dim cheptel = facture.Tiers.FormattedNumeroTiers
                Dim coordEleveur As IAdresse = facture.Tiers.AdresseCourrier
                ' With no mailing address, the tiers itself supplies the name and address fields.
                If coordEleveur Is Nothing Then coordEleveur = facture.Tiers

                ' Totaux à jour
                facture.RecalculTotaux()

                ' Edition lettre anomalie
                Dim dateEdit As Date = If(
                    facture.EditionLettreAnomalie Is Nothing,
                    Date.Now,
                    facture.EditionLettreAnomalie.SuiviInitial.DateHeureEdition)

                ' ORDRE DES AFFECTIONS IMPORTANT

                With e.Document
                    ' --- Numero piece
                    .FormFieldSetValue("NumPiece", facture.LibelleNumeroOrdreComplet())

                    ' --- Numero Cheptel
                    .FormFieldSetValue("NumTiers", cheptel)

                    ' --- Numero Commande
                    Dim commande = facture.Commande

                    ' A Nothing order prints " - " instead of reading its label.
                    If commande Is Nothing Then
                        .FormFieldSetValue("NumCommande", " - ")
                    Else
                        .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                    End If

                    ' --- Date saisie
                    .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString())

                    ' --- Libelle prestation
                    .FormFieldSetValue("LibPrestation", facture.LibelleTypePrestation())

                    ' --- Date de l'edition
                    .FormFieldSetValue("DtEdition", dateEdit.ToShortDateString)

                    ' --- Coordonnées
                    .FormFieldSetValue("NomEleveur", coordEleveur.Destinataire1)
                    .FormFieldSetValue("Adresse", coordEleveur.AdresseSeuleFormatted.ToPrintString)
                    .FormFieldSetValue("CPVille", coordEleveur.CodePostalCommune)

                    ' --- Montants concernes
                    .FormFieldSetValue("Montant", facture.Net.Ttc.ToCurrencyString)
                    ' Both amount fields get the same net amount including tax, read after the
                    ' RecalculTotaux call above.
                    .FormFieldSetValue("Montant2", facture.Net.Ttc.ToCurrencyString)
                End With
            End If

            e.Handled = True
        End Sub

        ''' <summary>
        ''' Reset only marks the event handled after the base call.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)

            e.Handled = True
        End Sub

#End Region

#End Region

    End Class

End Namespace
