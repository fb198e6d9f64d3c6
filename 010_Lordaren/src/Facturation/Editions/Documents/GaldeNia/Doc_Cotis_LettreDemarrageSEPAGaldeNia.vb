Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

Namespace Facturation.Editions.Documents.GaldeNia
    ''' <summary>
    ''' Letter for a membership fee whose invoice carries a SEPA mandate used for the first time.
    ''' Any other invoice cancels the edition, so no letter is produced.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_LettreDemarrageSEPAGaldeNia
        Inherits LordarenWordDocument(Of Cotisation)

        ' Constructeurs.
        Public Sub New(ByVal nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Lettre d'information - Démarrage SEPA (SYROREN Elevage)"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnLoadingDocuments(e)

            ' The template path is relative to ModeleDirectory. It must name the form fields
            ' written in Write.
            e.ModeleFileName = Me.ModeleDirectory & "\Facturation\LANRANEX_Lettre démarrage SEPA.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))

            MyBase.OnDocumentBeginWriteData(e)

            ' Appel de la méthode d'écriture des données
            Write(e)

            ' Signalement de la prise en charge de cette phase du process.
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Fills the letter's fields. Only runs its field writes when the mandate exists and
        ''' IsFirst is set; otherwise it sets Cancel.
        ''' </summary>
        Private Shared Sub Write(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))

            Dim objCotisation As Cotisation = e.DataEntity
            Dim objFacture As Facture = objCotisation.Facture
            Dim recSepaMuse As SepaMuse = objFacture.Sepa
            Dim strNumeroCheptel As String = objFacture.Tiers.FormattedNumeroTiers
            Dim objCheptel As Elevage.Objets.Belterex.Cheptel = Nothing

            ' Only a herd tiers is looked at as a Cheptel. Any other type, or a failed cast, keeps
            ' the invoice's own address.
            If objFacture.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then objCheptel = TryCast(objFacture.Tiers, Elevage.Objets.Belterex.Cheptel)

            Dim adrTiers As GallaTor.Objets.Core.IAdresse
            If objCheptel Is Nothing Then
                adrTiers = objFacture
            Else
                adrTiers = objCheptel.AdresseCourrier
            End If

            ' Gestion du mandat SEPA.
            If (recSepaMuse IsNot Nothing) AndAlso recSepaMuse.IsFirst Then

                ' Détermination de la date d'édition.
                Dim datDateEdition As Date

                ' Reuses the date of the first direct-debit notice edition so that reprints carry
                ' the same date. Falls back to now when that notice was never edited.
                If objFacture.EditionAvisPrelevement Is Nothing Then
                    datDateEdition = Date.Now
                Else
                    datDateEdition = objFacture.EditionAvisPrelevement.SuiviInitial.DateHeureEdition
                End If

                With e.Document

                    ' Ecriture de l'adresse du propriétaire
                    .FormFieldSetValue("NomEleveur", adrTiers.Destinataire1)
                    .FormFieldSetValue("Adresse", adrTiers.AdresseSeuleFormatted.ToPrintString)
                    .FormFieldSetValue("CPVille", adrTiers.CodePostalCommune)

                    ' Ecriture de la date d'édition.
                    .FormFieldSetValue("DtEdition", datDateEdition.ToShortDateString)

                    .FormFieldSetValue("Cheptel", strNumeroCheptel)
                    .FormFieldSetValue("CodeOctave", objFacture.Tiers.CodeBellemex)

                    ' Ecriture du numéro interne de mandat SEPA.
                    .FormFieldSetValue("NumRUM", recSepaMuse.ReferenceUniqueMandat)

                End With

            Else
                ' Annulation de l'édition s'il n'y a pas de mandat SEPA associé.
                e.Cancel = True
            End If

        End Sub

        ''' <summary>
        ''' Nothing is cleared here. Each write sets every field again.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentResetWrittenData(e)

            e.Handled = True
        End Sub

    End Class
End Namespace
