' Fills a reminder letter for an unpaid sheep/goat contribution invoice for the years 2013 to
' 2015. OnLoadingDocuments picks that year's RAPPEL template, while OnDocumentBeginWriteData sends
' all three years to the same writer, so only the template differs by year. The writer derives the
' reminder's rank and date from the invoice's edition history, lists the earlier mailings, and
' computes a new payment deadline from the rank.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

Imports WordDocument = GallaTor.Office.Interop.WordDocument

Namespace Editions.Documents.FenbeLor

    Friend NotInheritable Class Doc_Lettre_Cotis_OvineCaprine_FenbeLor_Rappel
        Inherits LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Year chosen at construction; it selects the template and gates writing to 2013, 2014 or
        ''' 2015.
        ''' </summary>
        Private ReadOnly _Annee As Annee

        Public Sub New(nombreExemplaires As Int32, annee As Annee)
            MyBase.New(nombreExemplaires)
            If annee Is Nothing Then Throw New ArgumentNullException(NameOf(annee))
            _Annee = annee
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Select Case _Annee
                    Case 2013, 2014, 2015
                        Return "Lettre - Rappel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee)
                End Select
                Return "!! ERROR !!"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If
            MyBase.OnLoadingDocuments(e)
            If _Annee = 2013 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2013\COTIS_CARAE_Courrier Ovins-Caprins 2013 RAPPEL.doc"
            ElseIf _Annee = 2014 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2014\COTIS_CARAE_Courrier Ovins-Caprins 2014 RAPPEL.doc"
            ElseIf _Annee = 2015 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2015\COTIS_CARAE_Courrier Ovins-Caprins 2015 RAPPEL.doc"
            End If
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)
            Select Case e.ModeEdition
                ' As with the call letter, Interactif and ErreurImprimante editions are cancelled
                ' and handled without writing anything.
                Case ModeEditionDocument.Interactif, ModeEditionDocument.ErreurImprimante
                    e.Cancel = True
                    e.Handled = True
                    Return
            End Select
            ' All three years share Write2013; the year-specific wording lives entirely in the
            ' template chosen in OnLoadingDocuments.
            If _Annee = 2013 Or _Annee = 2014 Or _Annee = 2015 Then
                Write2013(e)
                e.Handled = True
            End If
        End Sub

#Region " Rédaction du document de rappel "

        ''' <summary>
        ''' Writes the reminder for any of the three years. The payment deadline printed in
        ''' DtLimite1 is dateEdition plus Cotisation.DonneDelaiPaiementRappel(rang) days, and
        ''' SommeAPayer is the invoice's RestePayer, so both depend on the rank and on the payment
        ''' state at edition time.
        ''' </summary>
        Private Shared Sub Write2013(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' Entité de données pour laquelle est généré le document
            Dim cotis As Cotisation = e.DataEntity
            Dim facture As Facture = cotis.Facture
            Dim adresse As IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, IAdresse))
            Dim numeroTiers As String = facture.Tiers.FormattedNumeroTiers
            ' Date d'édition
            If facture.EditionAppelCotisation Is Nothing Then
                Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(facture.IdFacture))
            End If
            Dim dateEdition As Date
            Dim rang As Byte
            ' In Reedition mode the rank and date of the reprinted edition are reused. Otherwise
            ' this is a new reminder ranked one past the last follow-up, e.g. a last Rang of 1
            ' gives rang 2. CByte throws OverflowException if that sum exceeds 255.
            If e.ModeEdition = ModeEditionDocument.Reedition Then
                dateEdition = e.EditHistoView.DateHeureEdition
                rang = e.EditHistoView.Rang
            Else
                dateEdition = Date.Now
                rang = CByte(facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
            End If
            ' Ecriture dans le document Word
            With e.Document
                .FormFieldSetValue("Annee", facture.Annee.Notation4Chiffres)
                .FormFieldSetValue("Rang", "{0}".ToFormatInvariant(rang))
                ' Rank and suffix are separate fields: rang 1 prints "1" with "er", and any other
                ' rang, e.g. 2, prints "2" with "ème".
                If rang = 1 Then
                    .FormFieldSetValue("Indice", "er")
                Else
                    .FormFieldSetValue("Indice", "ème")
                End If
                .FormFieldSetValue("Cheptel", numeroTiers)
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
                .FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)
                ' Retranscription de l'historique des éditions
                Dim suivis As EditHistoSuiviFactCollection
                suivis = facture.EditionAppelCotisation.Suivis
                ' Follow-ups are sorted by Rang so the sentence is built in rank order whatever
                ' order the history collection holds.
                suivis = EditHistoSuiviFactCollection.NewInstance(suivis.OrderBy(Function(suiv) suiv.Rang))
                Dim sb As New System.Text.StringBuilder
                ' Rang 0 contributes the bare call date, Rang 1 adds " suivi d'un rappel le " and
                ' later ranks add " et le ". The loop stops after the follow-up just before the
                ' current reminder. Example: rang = 3 with history ranks 0, 1, 2 and 3 gives "d0
                ' suivi d'un rappel le d1 et le d2".
                For Each suivi As IEditHistoSuivi In suivis
                    If suivi.Rang = 0 Then
                        sb.Append(suivi.DateHeureEdition.ToShortDateString)
                    ElseIf suivi.Rang = 1 Then
                        sb.Append(" suivi d'un rappel le " & suivi.DateHeureEdition.ToShortDateString)
                    Else
                        sb.Append(" et le " & suivi.DateHeureEdition.ToShortDateString)
                    End If
                    If suivi.Rang = rang - 1 Then Exit For
                Next
                .FormFieldSetValue("ListeEnvois", sb.ToString)
                ' Date limite de paiement
                .FormFieldSetValue("DtLimite1", dateEdition.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString)
                ' Reste à payer
                .FormFieldSetValue("SommeAPayer", (facture.RestePayer).ToCurrencyString(2))
            End With
        End Sub

        ''' <summary>
        ''' Calls the base reset and then marks the event handled.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

#End Region

    End Class

End Namespace
