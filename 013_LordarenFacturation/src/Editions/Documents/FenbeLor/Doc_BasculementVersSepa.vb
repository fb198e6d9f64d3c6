Imports GallaTor.Extensions
Imports Lordaren.Core.Editions

Namespace Editions.Documents.FenbeLor


    ''' <summary>
    ''' Information letter about switching to SEPA direct debit. Write produces it only for the
    ''' first SEPA debit, with a ReprisePrelNational initialisation and a value date on or before the
    ''' cut-off. Any other contribution cancels it.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_LettreBasculementSEPA
        Inherits LordarenWordDocument(Of Objets.Cotisation)


        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub


        Public Overrides ReadOnly Property Description As String
            Get
                Return "Lettre d'information basculement SEPA (TELBEVAN Elevage)"
            End Get
        End Property


        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnLoadingDocuments(e)

            ' Chargement du document
            e.ModeleFileName = Me.ModeleDirectory & "\Facturation\CARAE_Lettre basculement SEPA.doc"
        End Sub


        ''' <summary>
        ''' Handled is set whether or not Write cancelled the document.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Cotisation, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentBeginWriteData(e)

            ' Ecriture normale du document
            Write(e)

            ' On marque l'evènement comme traité
            e.Handled = True
        End Sub

        Private Shared Sub Write(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Cotisation, GallaTor.Office.Interop.WordDocument))
            Dim DataEntity = e.DataEntity
            Dim Facture = DataEntity.Facture
            Dim Sepa = Facture.Sepa
            Dim DtEdition As DateTime
            Dim Cheptel As Lordaren.Elevage.Objets.Belterex.Cheptel = Nothing
            Dim Adresse As GallaTor.Objets.Core.IAdresse
            Dim LibelleCheptel As String = Facture.Tiers.FormattedNumeroTiers

            ' Only a tiers typed Cheptel that is an Belterex.Cheptel supplies its mailing address.
            ' Any other tiers, including a failed TryCast, falls back to the address held on the
            ' invoice.
            If Facture.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
                Cheptel = TryCast(Facture.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel)
            End If
            Adresse = If(Cheptel Is Nothing, DirectCast(Facture, GallaTor.Objets.Core.IAdresse), Cheptel.AdresseCourrier)

            If Sepa IsNot Nothing Then
                If Sepa.TypeInitialisationSepa = Facturation.Objets.TypeInitSepa.ReprisePrelNational Then
                    ' This cut-off mirrors the one in Doc_Cotis_LettreDemarrageSEPA. A
                    ' ReprisePrelNational debit valued on or before it gets this letter, and a later
                    ' value date goes to the start letter instead.
                    If Facture.DateValeur <= New Date(2014, 12, 31) AndAlso Sepa.IsFirst Then

                        ' Date d'édition de l'avis (Initialisation)
                        DtEdition = If(Facture.EditionAvisPrelevement Is Nothing, Date.Now, Facture.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

                        ' Ecriture
                        With e.Document
                            ' DtEdition reuses the initial edition time of the debit notice when
                            ' one exists, so a reprint shows the first date. Without a notice the
                            ' current date is printed.
                            .FormFieldSetValue("NomEleveur", Adresse.Destinataire1)              ' Nom & Prénom de l'éleveur
                            .FormFieldSetValue("Adresse", Adresse.AdresseSeuleFormatted.ToPrintString)                    ' Adresse
                            .FormFieldSetValue("CPVille", Adresse.CodePostalCommune)             ' CP / Ville
                            .FormFieldSetValue("DtEdition", DtEdition.ToShortDateString)         ' Date d'édition de l'avis (Initialisation)
                            .FormFieldSetValue("Cheptel", LibelleCheptel)                        ' Numéro de décenteur
                            .FormFieldSetValue("CodeOctave", Facture.Tiers.CodeBellemex)          ' Code Bellemex
                            .FormFieldSetValue("NumRUM", Sepa.ReferenceUniqueMandat)             ' Numéro RUM
                        End With
                    Else
                        ' Either this is not the first SEPA debit or the value date is past the
                        ' cut-off, so there is no letter.
                        e.Cancel = True
                    End If
                Else
                    ' Only ReprisePrelNational initialisations get this letter.
                    e.Cancel = True

                End If
            Else
                ' The invoice has no SEPA data, so there is nothing to announce.
                e.Cancel = True
            End If
        End Sub

        ''' <summary>
        ''' Only form fields are written, so nothing beyond the base reset needs clearing.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Cotisation, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub


    End Class

    ''' <summary>
    ''' Start-of-SEPA letter for the first SEPA debit. It is produced when the value date is after
    ''' the cut-off, or at any date for a MandatSepa initialisation.
    ''' </summary>
    Friend NotInheritable Class Doc_Cotis_LettreDemarrageSEPA
        Inherits LordarenWordDocument(Of Objets.Cotisation)

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Lettre d'information - Démarrage SEPA (TELBEVAN Elevage)"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnLoadingDocuments(e)

            ' Chargement du document
            e.ModeleFileName = Me.ModeleDirectory & "\Facturation\CARAE_Lettre démarrage SEPA.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Cotisation, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentBeginWriteData(e)

            ' Ecriture
            Write(e)

            ' On marque l'evènement comme traité
            e.Handled = True
        End Sub

        Private Shared Sub Write(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Cotisation, GallaTor.Office.Interop.WordDocument))
            Dim DataEntity = e.DataEntity
            Dim Facture = DataEntity.Facture
            Dim Sepa = Facture.Sepa
            Dim DtEdition As DateTime
            Dim Cheptel As Lordaren.Elevage.Objets.Belterex.Cheptel = Nothing
            Dim Adresse As GallaTor.Objets.Core.IAdresse
            Dim LibelleCheptel As String = Facture.Tiers.FormattedNumeroTiers

            If Facture.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
                Cheptel = TryCast(Facture.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel)
            End If

            Adresse = If(Cheptel Is Nothing, DirectCast(Facture, GallaTor.Objets.Core.IAdresse), Cheptel.AdresseCourrier)

            If Sepa IsNot Nothing Then
                ' For a ReprisePrelNational initialisation this is the complement of the switch
                ' letter's test. Before the cut-off, only a MandatSepa initialisation qualifies here.
                If Facture.DateValeur > New Date(2014, 12, 31) OrElse Sepa.TypeInitialisationSepa = Facturation.Objets.TypeInitSepa.MandatSepa Then

                    ' Debits after the first get no letter. The edition date follows the same rule
                    ' as the switch letter.
                    If Sepa.IsFirst Then

                        ' Date d'édition de l'avis (Initialisation)
                        DtEdition = If(Facture.EditionAvisPrelevement Is Nothing, Date.Now, Facture.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

                        ' Ecriture
                        With e.Document
                            .FormFieldSetValue("NomEleveur", Adresse.Destinataire1)              ' Nom & Prénom de l'éleveur
                            .FormFieldSetValue("Adresse", Adresse.AdresseSeuleFormatted.ToPrintString)  ' Adresse
                            .FormFieldSetValue("CPVille", Adresse.CodePostalCommune)             ' CP / Ville
                            .FormFieldSetValue("DtEdition", DtEdition.ToShortDateString)         ' Date d'édition de l'avis (Initialisation)
                            .FormFieldSetValue("Cheptel", LibelleCheptel)                        ' Numéro de décenteur
                            .FormFieldSetValue("CodeOctave", Facture.Tiers.CodeBellemex)          ' Code Bellemex
                            .FormFieldSetValue("NumRUM", Sepa.ReferenceUniqueMandat)             ' Numéro RUM
                        End With
                    Else
                        e.Cancel = True
                    End If
                Else
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.Cotisation, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub
    End Class
End Namespace
