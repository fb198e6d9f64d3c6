' Fills a Word order form for pig identification supplies for a cheptel, using the year passed to
' the constructor. That year chooses both the template and the writer. Only years 2009 to 2013 are
' handled, and all of them share one template and Write2009. For any other year, no template name
' is set here, and the write hook neither writes nor sets Handled. Write2009 requires a cheptel
' with an active site of type "P". It prints the site's marking code and the quantity of each
' known article code.
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop

Namespace Editions.Documents.Quarelia

    Friend NotInheritable Class Doc_BonCommandePorcsChevillot
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Commande)

        ''' <summary>
        ''' The year is required by the constructor and read by the description, the template choice
        ''' and the write dispatch.
        ''' </summary>
        Private ReadOnly _Annee As Annee

        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            MyBase.New(nombreExemplaires)

            If annee Is Nothing Then Throw New ArgumentNullException("annee")

            _Annee = annee
        End Sub

        Public Overloads Overrides ReadOnly Property Description() As String
            Get
                Return "Bon de commande CHEVILLOT - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)

            'Modele document
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' Years outside the listed cases fall through, and ModeleFileName stays as the base
            ' class left it.
            Select Case _Annee
                Case 2009, 2010, 2011, 2012, 2013
                    e.ModeleFileName = Me.ModeleDirectory & "\Porcins\DALROLOR - Bon de commande Chevillot 2009.doc"
            End Select
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Commande, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)

            Select Case _Annee
                Case 2009, 2010, 2011, 2012, 2013
                    Write2009(e)
                    e.Handled = True

            End Select

        End Sub

        Private Shared Sub Write2009(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Commande, WordDocument))
            Dim commande As Commande = e.DataEntity
            Dim doc As WordDocument = e.Document

            Dim cheptel As Cheptel

            Dim dt As Date
            ' In history mode the recorded edition date is printed; any other mode prints today's
            ' date.
            If e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.Historique Then
                dt = e.EditHistoView.DateHeureEdition
            Else
                dt = Date.Now
            End If
            doc.FormFieldSetValue("DtEdition", dt.ToShortDateString)


            'Le cheptel
            cheptel = TryCast(commande.Tiers, Cheptel)
            If cheptel Is Nothing Then Throw New InvalidOperationException("Aucun cheptel n'a été trouvé pour la commande {0}.".ToFormatInvariant(commande.LibelleNumeroCommande))
            'Le site porcin
            If cheptel.GetEntitesActives("P").Count = 0 Then Throw New InvalidOperationException("Aucun site porcin actif n'a été trouvé pour le cheptel {0}.".ToFormatInvariant(cheptel.FormattedNumeroTiers))

            ' When several porcine sites are active, only the first one returned is used.
            Dim sitePorcin As EntiteTracabilite = cheptel.GetEntitesActives("P")(0)

            If sitePorcin Is Nothing Then Throw New InvalidOperationException("Aucun site porcin actif n'a été trouvé pour le cheptel {0}.".ToFormatInvariant(cheptel.FormattedNumeroTiers))


            'Adresse
            Dim adresse As GallaTor.Objets.Core.IAdresse


            'Indicatif
            Dim indicatif As String = sitePorcin.PaysEntite & " " & sitePorcin.NumEntite


            With doc
                .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)

                .FormFieldSetValue("Cheptel", cheptel.FormattedNumeroTiers)

                adresse = cheptel.AdresseCourrier
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune)

                .FormFieldSetValue("IndMarquage", indicatif)
                .FormFieldSetValue("IndMarquage2", indicatif)
                .FormFieldSetValue("IndMarquage3", indicatif)
                .FormFieldSetValue("IndMarquage4", indicatif)

                'On réinitialise tous les articles
                .FormFieldSetValue("BOUCLE_100", "")
                .FormFieldSetValue("BOUCLC_100", "")
                .FormFieldSetValue("PINCE_TAGG", "")
                .FormFieldSetValue("MART_TATOU", "")
                .FormFieldSetValue("BOITE_ENCR", "")
                .FormFieldSetValue("ENCRE_50CL", "")
                .FormFieldSetValue("ENCRE_1L", "")

                Dim articleCheville As TarifArticle
                For Each article As CdeArticle In commande.Articles
                    articleCheville = article.TarifArticle
                    ' Each form field is named after its article reference code, so the code
                    ' itself selects the field. Codes outside this list are ignored, and a
                    ' repeated code keeps the quantity of its last line.
                    If articleCheville.CodeReference = "BOUCLE_100" _
                        Or articleCheville.CodeReference = "BOUCLC_100" _
                        Or articleCheville.CodeReference = "PINCE_TAGG" _
                         Or articleCheville.CodeReference = "MART_TATOU" _
                        Or articleCheville.CodeReference = "BOITE_ENCR" _
                        Or articleCheville.CodeReference = "ENCRE_50CL" _
                        Or articleCheville.CodeReference = "ENCRE_1L" Then
                        ' Quantities are printed with no decimals in the invariant culture, so
                        ' 1200 prints as "1,200".
                        e.Document.FormFieldSetValue(articleCheville.CodeReference, "{0:N0}".ToFormatInvariant(article.NombreElement))
                    End If
                    articleCheville = Nothing
                Next
            End With


        End Sub

        ''' <summary>
        ''' There are no tables to trim here; the reset only marks the event as handled.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Commande, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            e.Handled = True
        End Sub

    End Class

End Namespace
