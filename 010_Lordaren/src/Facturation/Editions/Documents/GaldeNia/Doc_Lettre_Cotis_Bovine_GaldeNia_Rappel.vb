' Produces a bovine contribution reminder letter as a Word document for each Cotisation, for the
' years 2016 to 2020. The year given to the constructor drives the description, the template path
' chosen in OnLoadingDocuments, and whether OnDocumentBeginWriteData fills the form fields through
' Write2016. Write2016 takes the reminder rank and date from the stored edition history, or else
' from the last follow-up plus one, then fills the address, amount, deadline and a sentence
' listing earlier mailings.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

Namespace Facturation.Editions.Documents.GaldeNia
    Friend NotInheritable Class Doc_Lettre_Cotis_Bovine_GaldeNia_Rappel
        Inherits LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Set once in the constructor, which rejects Nothing, so later members can compare it
        ''' without a null check.
        ''' </summary>
        Private ReadOnly _Annee As GallaTor.Objets.References.Annee

        Public Sub New(ByVal nombreExemplaires As Integer,
                       ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(nombreExemplaires)

            If annee Is Nothing Then Throw New ArgumentNullException("annee")

            _Annee = annee
        End Sub

        ''' <summary>
        ''' Only the years 2016 to 2020 produce a formatted title; any other year returns the error
        ''' marker text.
        ''' </summary>
        Public Overrides ReadOnly Property Description As String
            Get
                Select Case _Annee
                    Case 2016, 2017, 2018, 2019, 2020
                        Return "Lettre - Rappel Cotisation Bovine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                    Case Else
                        Return "!! ERROR !!"
                End Select
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)

            ' For any year outside 2016–2020 no branch matches, so ModeleFileName keeps whatever
            ' the base call set.
            If _Annee = 2016 Then
                e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2016\COTIS_CAIAE_Courrier Bovins 2016 RAPPEL.doc"
            ElseIf _Annee = 2017 Then
                e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2017\COTIS_CAIAE_Courrier Bovins 2017 RAPPEL.doc"
            ElseIf _Annee = 2018 Then
                e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2018\COTIS_CAIAE_Courrier Bovins 2018 RAPPEL.doc"
            ElseIf _Annee = 2019 Then
                e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2019\COTIS_CAIAE_Courrier Bovins 2019 RAPPEL.doc"
            ElseIf _Annee = 2020 Then
                e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2020\COTIS_CAIAE_Courrier Bovins 2020 RAPPEL.doc"
            End If
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentBeginWriteData(e)

            ' When the tag is being reinitialised, writing is cancelled and marked handled, so no
            ' field is filled; for unsupported years Handled is left unchanged.
            If e.ModeEdition = ModeEditionDocument.ReInitialiserTagDocumentEdite Then
                e.Cancel = True
                e.Handled = True
            Else
                Select Case _Annee
                    Case 2016, 2017, 2018, 2019, 2020
                        Write2016(e)
                        e.Handled = True
                End Select
            End If
        End Sub

        ''' <summary>
        ''' All five supported years go through this writer with the same field names.
        ''' </summary>
        Private Shared Sub Write2016(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            Dim cotis = e.DataEntity
            Dim fact = cotis.Facture
            Dim adr = cotis.Tiers.AdresseCourrier
            Dim cheptel = fact.Tiers.FormattedNumeroTiers

            ' The invoice must have an appeal edition history, because its follow-ups supply both
            ' the next rank and the list of earlier mailings.
            If fact.EditionAppelCotisation Is Nothing Then Throw New InvalidOperationException( _
             "Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(fact.IdFacture))

            Dim rang As Byte
            Dim dateHisto As DateTime
            ' A reprint in history mode reuses the stored date and rank; a new letter uses today
            ' and the last follow-up rank plus one, so a last rank of 1 gives rank 2.
            If e.ModeEdition = ModeEditionDocument.Historique Then
                dateHisto = e.EditHistoView.DateHeureEdition
                rang = e.EditHistoView.Rang
            Else
                dateHisto = DateTime.Now
                rang = fact.EditionAppelCotisation.DernierSuivi.Rang + 1
            End If

            With e.Document

                .FormFieldSetValue("Annee", fact.Annee.Notation4Chiffres)
                .FormFieldSetValue("Rang", "{0}".ToFormatInvariant(rang))
                ' The ordinal suffix is "er" for rank 1 and "ème" for any other rank.
                If rang = 1 Then
                    .FormFieldSetValue("Indice", "er")
                Else
                    .FormFieldSetValue("Indice", "ème")
                End If
                .FormFieldSetValue("Cheptel", cheptel)

                .FormFieldSetValue("NomEleveur", adr.Destinataire1)
                .FormFieldSetValue("Adresse", adr.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adr.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dateHisto.ToShortDateString)
                .FormFieldSetValue("Annee1", fact.Annee.Notation4Chiffres)

                ' Follow-ups are sorted by rank to build the sentence: rank 0 gives the first
                ' date, rank 1 adds "suivi d'un rappel le" and higher ranks add "et le". The loop
                ' stops at rank rang−1, so rank 2 lists ranks 0 and 1 and leaves out the current
                ' letter. If no follow-up has that rank, every follow-up is listed.
                Dim ordonneSuivis = EditHistoSuiviFactCollection.NewInstance( _
                 fact.EditionAppelCotisation.Suivis.OrderBy(Function(suiv) suiv.Rang))
                Dim sb As New Text.StringBuilder
                For Each suiv In ordonneSuivis
                    If suiv.Rang = 0 Then
                        sb.Append(suiv.DateHeureEdition.ToShortDateString)
                    ElseIf suiv.Rang = 1 Then
                        sb.Append(" suivi d'un rappel le " & suiv.DateHeureEdition.ToShortDateString)
                    Else
                        sb.Append(" et le " & suiv.DateHeureEdition.ToShortDateString)
                    End If
                    If suiv.Rang = rang - 1 Then Exit For
                Next
                .FormFieldSetValue("ListeEnvois", sb.ToString)
                ' The deadline is the edition date plus the delay that DonneDelaiPaiementRappel
                ' returns for this rank, and the same value is written to both DtLimite1 and
                ' DtLimite2.
                .FormFieldSetValue("DtLimite1",
                                   dateHisto.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString)
                ' The amount is the invoice's remaining balance, with two decimals.
                .FormFieldSetValue("SommeAPayer", fact.RestePayer.ToCurrencyString(2))
                .FormFieldSetValue("DtLimite2",
                                   dateHisto.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString)
            End With
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(
         ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            MyBase.OnDocumentResetWrittenData(e)

            ' The reset is marked handled after the base call, and no field is cleared here.
            e.Handled = True
        End Sub

    End Class
End Namespace
