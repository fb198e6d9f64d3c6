' Fills a Word reminder letter for a sheep and goat contribution, supported only for the years
' 2016 to 2020 given at construction. OnLoadingDocuments picks the year's template.
' OnDocumentBeginWriteData then hands each Cotisation to the shared Write method, unless the
' edition mode is a cancellation. Write takes the reminder rank and issue date either from the
' history entry being viewed again or from the invoice's last follow-up. It then fills the form
' fields, including a sentence listing earlier mailings. The stored year is the only state, and it
' decides the description, the template and whether anything is written.
Imports GallaTor
Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports GallaTor.Objets
Imports Lordaren.Core.Editions
Imports GallaTor.Outils
Imports System.Text

Namespace Facturation.Editions.Documents.GaldeNia

    Friend NotInheritable Class Doc_Lettre_Cotis_OvineCaprine_GaldeNia_Rappel
        Inherits LordarenWordDocument(Of Cotisation)

#Region " Constructeur(s) "

        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            MyBase.New(nombreExemplaires)

            If annee Is Nothing Then Throw New ArgumentNullException(NameOf(annee))

            _Annee = annee
        End Sub

#End Region

#Region " DATA-SPECIFICS "

#Region " Propriétés "

        ''' <summary>
        ''' Year chosen at construction and never Nothing.
        ''' </summary>
        Private ReadOnly _Annee As Annee

#End Region

#End Region

#Region " SPECIFICS to Lordaren Document "

#Region " Propriétés "

        Public Overrides ReadOnly Property Description As String
            Get
                ' Any year outside 2016 to 2020 falls to the error label rather than raising an
                ' exception.
                Select Case _Annee
                    Case 2016,
                         2017,
                         2018,
                         2019,
                         2020

                        Return "Lettre - Rappel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)

                    Case Else
                        Return "!! ERROR !!"
                End Select
            End Get
        End Property

#End Region

#Region " Méthodes "

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnLoadingDocuments(e)

            ' With no Case Else, an unsupported year leaves ModeleFileName at whatever value the
            ' base call set.
            Select Case _Annee
                Case 2016
                    e.ModeleFileName =
                        ModeleDirectory & "\Cotisation\2016\COTIS_CAIAE_Courrier Ovins-Caprins 2016 RAPPEL.doc"

                Case 2017
                    e.ModeleFileName =
                        ModeleDirectory & "\Cotisation\2017\COTIS_CAIAE_Courrier Ovins-Caprins 2017 RAPPEL.doc"

                Case 2018
                    e.ModeleFileName =
                        ModeleDirectory & "\Cotisation\2018\COTIS_CAIAE_Courrier Ovins-Caprins 2018 RAPPEL.doc"

                Case 2019
                    e.ModeleFileName =
                        ModeleDirectory & "\Cotisation\2019\COTIS_CAIAE_Courrier Ovins-Caprins 2019 RAPPEL.doc"

                Case 2020
                    e.ModeleFileName =
                        ModeleDirectory & "\Cotisation\2020\COTIS_CAIAE_Courrier Ovins-Caprins 2020 RAPPEL.doc"

            End Select
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))

            MyBase.OnDocumentBeginWriteData(e)

            ' In cancellation mode nothing is written, whatever the year: Cancel and Handled are
            ' both set and the method returns.
            If e.ModeEdition = ModeEditionDocument.Annulation Then
                ' L'annulation d'un courrier est à gérer par l'utilisateur.

                e.Cancel = True
                e.Handled = True

                Return
            End If

            ' For an unsupported year Write is skipped and Handled stays as the base call left it.
            Select Case _Annee
                Case 2016,
                     2017,
                     2018,
                     2019,
                     2020

                    Write(e)
                    e.Handled = True

            End Select
        End Sub

        Private Shared Sub Write(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            Dim cotis = e.DataEntity
            Dim facture = cotis.Facture

            Dim adresse As IAdresse = cotis.Tiers.AdresseCourrier

            ' Date de l'édition si re-visualisation historique
            Dim dateEmission As Date

            ' Rang de l'édition actuelle (0 => non édité / 1 => 1er rappel / 2 ...)
            Dim rangRappel As Byte

            Dim cheptel = facture.Tiers.FormattedNumeroTiers

            ' The follow-up list below reads this history, and so does the new rank outside
            ' consultation mode, so a missing history stops the letter before any field is set.
            If facture.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException(
                "Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(facture.IdFacture))

            ' Viewing an earlier edition again reproduces its stored date and rank. Any other mode
            ' builds the next reminder: for example, last follow-up rank 1 gives rank 2 dated
            ' today. CByte throws OverflowException if the incremented rank exceeds 255.
            If e.ModeEdition = ModeEditionDocument.Consultation Then
                dateEmission = e.EditHistoView.DateHeureEdition
                rangRappel = e.EditHistoView.Rang
            Else
                dateEmission = Date.Now
                rangRappel = CByte(facture.EditionAppelCotisation.DernierSuivi.Rang + 1)
            End If
            With e.Document
                .FormFieldSetValue("Annee", facture.Annee.Notation4Chiffres)
                .FormFieldSetValue("Rang", "{0}".ToFormatInvariant(rangRappel))

                ' Ordinal suffix for the rank: "er" only for rank 1, giving 1er, and "ème" for
                ' every other value, so rank 2 prints 2ème.
                If rangRappel = 1 Then
                    .FormFieldSetValue("Indice", "er")
                Else
                    .FormFieldSetValue("Indice", "ème")
                End If
                .FormFieldSetValue("Cheptel", cheptel)
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dateEmission.ToShortDateString())
                .FormFieldSetValue("Annee1", facture.Annee.Notation4Chiffres)

                ' Follow-ups sorted by rank build a sentence of mailing dates: rank 0 gives the
                ' bare date, rank 1 appends " suivi d'un rappel le" and higher ranks append " et
                ' le".
                Dim ListeSuivis = facture.EditionAppelCotisation.Suivis.OrderBy(Function(suiv) suiv.Rang)
                Dim ListeEnvois = EditHistoSuiviFactCollection.NewInstance(ListeSuivis)
                Dim strEnvois As New StringBuilder

                For Each item As IEditHistoSuivi In ListeEnvois
                    If item.Rang = 0 Then
                        strEnvois.Append(item.DateHeureEdition.ToShortDateString)

                    ElseIf item.Rang = 1 Then
                        strEnvois.Append(" suivi d'un rappel le " & item.DateHeureEdition.ToShortDateString)

                    Else
                        strEnvois.Append(" et le " & item.DateHeureEdition.ToShortDateString)

                    End If

                    ' Stops after the rank just before the current reminder. For rank 2 the
                    ' sentence holds the initial mailing and the first reminder, and any later
                    ' follow-ups are left out.
                    If item.Rang = rangRappel - 1 Then Exit For
                Next

                .FormFieldSetValue("ListeEnvois", strEnvois.ToString)
                ' The deadline is the issue date plus the delay
                ' Cotisation.DonneDelaiPaiementRappel returns for this rank, so a reviewed edition
                ' counts from its stored date.
                .FormFieldSetValue("DtLimite1", dateEmission.AddDays(Cotisation.DonneDelaiPaiementRappel(rangRappel)).ToShortDateString)

                .FormFieldSetValue("SommeAPayer", facture.RestePayer.ToCurrencyString)
            End With
        End Sub

        ''' <summary>
        ''' Reset adds nothing to the base behaviour except marking the event handled.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(
                e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            MyBase.OnDocumentResetWrittenData(e)

            e.Handled = True
        End Sub

#End Region

#End Region

    End Class

End Namespace
