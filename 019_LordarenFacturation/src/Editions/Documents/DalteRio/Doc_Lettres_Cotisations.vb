Imports GallaTor.Core.Constantes
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Belterex.Core
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex


Namespace Editions.Documents.DalteRio

    Friend NotInheritable Class Doc_Lettre_Cotis_IPG_Rappel
        Inherits LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Chooses both the template file and the writer for the year.
        ''' </summary>
        Private ReadOnly _Annee As Annee

        ''' <summary>
        '''   Initialise une nouvelle instance de la classe <see cref="Doc_Lettre_Cotis_IPG_Rappel"/>.</summary>
        ''' <param name="nombreExemplaires">Nombre d'exemplaires des documents.</param>
        ''' <param name="annee">Année des notices.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <para><paramref name="annee"/> est a null (Nothing en Visual Basic).</para></exception>
        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            ' The base constructor runs before the year check, so a bad copy count is rejected by
            ' the base before a null year is seen.
            MyBase.New(nombreExemplaires)

            ' A null year is refused here because every method reads _Annee.
            If annee Is Nothing Then
                Throw New ArgumentNullException("annee")
            End If

            _Annee = annee
        End Sub

        ''' <summary>
        '''   Obtient une description des documents.</summary>
        Public Overrides ReadOnly Property Description As String
            Get
                ' The description carries the year, so each year's reminder run is named apart.
                Return "Lettre - Rappel Cotisation I.P.G - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
            End Get
        End Property

        ''' <summary>
        '''   Intervient lors du chargement du fichier modèle à utiliser pour les documents.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="LoadingDocumentsInteropEventArgs"/> contenant les données de l'événement.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="e"/> est a null (Nothing en Visual Basic).</exception>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnLoadingDocuments(e)

            ' For a year other than 2006 to 2008, ModeleFileName is not changed by this method.
            If _Annee = 2006 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2006\COTIS_EDE_Courrier 2006 Rappel.doc"

            ElseIf _Annee = 2007 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2007\COTIS_EDE_Courrier 2007 Rappel.doc"

            ElseIf _Annee = 2008 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2008\COTIS_EDE_Courrier 2008 Rappel.doc"
            End If
        End Sub

        ''' <summary>
        '''   Intervient lors du démarrage de l'écriture des données dans le document.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="DocumentWriteDataEventArgs(Of Cotisation, WordDocument)"/> contenant les données de l'événement.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="e"/> est a null (Nothing en Visual Basic).</exception>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            ' The base handler runs first; this class then decides Cancel and Handled.
            MyBase.OnDocumentBeginWriteData(e)

            ' l'écriture des données est annulée dans ce mode
            If e.ModeEdition = ModeEditionDocument.Existant Then
                e.Cancel = True ' annule l'écriture des données
                e.Handled = True ' considère l'écriture des données gérée

                ' délègue l'écriture des données en fonction de l'exercice
            ElseIf _Annee = 2006 Then
                Write2006(e)
                e.Handled = True

            ElseIf _Annee = 2007 Then
                Write2007(e)
                e.Handled = True

            ElseIf _Annee = 2008 Then
                Write2008(e)
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        '''   Ecrit les données pour l'année 2006.</summary>
        ''' <param name="e">Paramètres de l'événement.</param>
        Private Shared Sub Write2006(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' Shared: everything comes from e, so the same method serves any instance.
            Dim cotisation As Cotisation = e.DataEntity
            Dim facture As Facture = cotisation.Facture
            Dim dateEditionInitiale As Date
            Dim iterationLettres As Byte
            Dim dateLimitePaiement As Date
            ' The same herd number goes on both pages of the letter.
            Dim numeroCheptel1 As String = facture.Tiers.FormattedNumeroTiers
            Dim suivi As IEditHistoSuivi

            ' Both branches below read EditionAppelCotisation, so a missing edit history stops the
            ' letter here with the invoice ID in the message.
            If facture.EditionAppelCotisation Is Nothing Then
                Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(facture.IdFacture))
            End If

            ' Test si mode réédition
            If e.ModeEdition = ModeEditionDocument.Reedition Then
                ' On reprint, the reference date is the edit date of the letter being reprinted,
                ' not today, so the deadlines come out the same as on the original letter.
                dateLimitePaiement = e.EditHistoView.DateHeureEdition
                iterationLettres = e.EditHistoView.Rang
                ' Rang counts from one and GetSuivi takes an index from zero: reprinting the
                ' letter of rank 3 reads follow-up index 2, whose date is printed as the initial
                ' send date.
                suivi = facture.EditionAppelCotisation.GetSuivi(iterationLettres - 1)

                ' Throws when no follow-up exists at that index, so a reprint never prints an
                ' empty initial send date.
                If suivi Is Nothing Then
                    Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0} dans le cadre de la réédition.".ToFormatInvariant(facture.IdFacture))
                End If

                dateEditionInitiale = suivi.DateHeureEdition

            Else

                ' A new edition counts the deadlines from today and prints the latest follow-up's
                ' date as the date the contribution call was first sent.
                dateLimitePaiement = Date.Now
                dateEditionInitiale = facture.EditionAppelCotisation.DernierSuivi.DateHeureEdition
            End If

            With e.Document
                .FormFieldSetValue("DtEdition", dateLimitePaiement.ToShortDateString()) ' 1ère page
                .FormFieldSetValue("Cheptel1", numeroCheptel1) ' 1ère page

                ' Section --------------
                If Not String.IsNullOrEmpty(facture.SecteurCL) Then
                    ' The "Sect. : " prefix is written only when a sector exists; otherwise the
                    ' field is blanked.
                    .FormFieldSetValue("Secteur", "Sect. : " & facture.SecteurCL)
                Else
                    .FormFieldSetValue("Secteur", "")
                End If

                ' Fixed page count: the letter has two pages, the second repeating the herd number
                ' and name.
                .FormFieldSetValue("NbPages", "P: 2")

                ' Nom
                .FormFieldSetValue("NomEleveur", facture.Destinataire1)

                ' Adresse du facturé ...
                .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)

                ' CP VILLE
                .FormFieldSetValue("CPVille", facture.CodePostalCommune)
                '--------

                ' Catégorie
                .FormFieldSetValue("Categorie", cotisation.Categorie)

                ' Adhérent notification électronique ?
                If cotisation.AdherantNotificationElectronique Then
                    ' This line is added only for members on electronic notification.
                    .FormFieldSetValue("InfoNotif", "(En cas de problème sur Est-Elevage ou d’ordinateur)")
                Else
                    .FormFieldSetValue("InfoNotif", "")
                End If

                ' Année
                .FormFieldSetValue("Annee", facture.Annee.Notation4Chiffres)
                ' Date limite du 1er rappel
                .FormFieldSetValue("DtLimite1", dateLimitePaiement.AddDays(21).ToShortDateString())
                ' Date limite du 2ème rappel
                .FormFieldSetValue("DtLimite2", dateLimitePaiement.AddDays(21).ToShortDateString())
                ' DateEnvoi 1er Appel de cotisation
                .FormFieldSetValue("DtEnvoiInit1", dateEditionInitiale.ToShortDateString())
                ' DateEnvoi 1er Appel de cotisation
                .FormFieldSetValue("DtEnvoiInit2", dateEditionInitiale.ToShortDateString())
                ' Montant à payer
                .FormFieldSetValue("SommeAPayer", facture.RestePayer.ToCurrencyString())

                ' Category and cattle count joined by " - ": category X with 12 cattle prints "X -
                ' 12".
                .FormFieldSetValue("CatEtNb", "{0} - {1}".ToFormatInvariant(cotisation.Categorie, cotisation.NombreBovins))
                ' Informations 2ème page
                .FormFieldSetValue("Cheptel2", numeroCheptel1) ' 2ème page
                ' The second page repeats the recipient name from the first.
                .FormFieldSetValue("NomEleveur2", facture.Destinataire1) ' 2ème page

            End With

        End Sub

        ''' <summary>
        '''   Ecrit les données pour l'année 2007.</summary>
        ''' <param name="e">Paramètres de l'événement.</param>
        Private Shared Sub Write2007(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' Same steps as Write2006; only the book order fields differ.
            Dim cotisation As Cotisation = e.DataEntity
            Dim facture As Facture = cotisation.Facture
            Dim numeroCheptel1 As String = facture.Tiers.FormattedNumeroTiers
            Dim dateEditionInitiale As Date
            Dim iterationLettres As Byte
            Dim dateLimitePaiement As Date
            Dim suivi As GallaTor.Objets.Editions.IEditHistoSuivi

            If facture.EditionAppelCotisation Is Nothing Then
                Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(facture.IdFacture))
            End If

            ' Test si mode réédition
            If e.ModeEdition = ModeEditionDocument.Reedition Then
                dateLimitePaiement = e.EditHistoView.DateHeureEdition
                iterationLettres = e.EditHistoView.Rang
                suivi = facture.EditionAppelCotisation.GetSuivi(iterationLettres - 1)

                If suivi Is Nothing Then
                    Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0} dans le cadre de la réédition.".ToFormatInvariant(facture.IdFacture))
                End If

                dateEditionInitiale = suivi.DateHeureEdition

            Else

                dateLimitePaiement = Date.Now
                dateEditionInitiale = facture.EditionAppelCotisation.DernierSuivi.DateHeureEdition
            End If

            With e.Document
                .FormFieldSetValue("DtEdition", dateLimitePaiement.ToShortDateString()) ' 1ère page

                ' Cheptel
                .FormFieldSetValue("Cheptel1", numeroCheptel1) ' 1ère page

                ' Section --------------
                If Not String.IsNullOrEmpty(facture.SecteurCL) Then
                    .FormFieldSetValue("Secteur", "Sect. : " & facture.SecteurCL)
                Else
                    .FormFieldSetValue("Secteur", "")
                End If

                .FormFieldSetValue("NbPages", "P: 2")

                ' Nom
                .FormFieldSetValue("NomEleveur", facture.Destinataire1)

                ' Adresse du facturé ...
                .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)

                ' CP VILLE
                .FormFieldSetValue("CPVille", facture.CodePostalCommune)
                '--------

                ' Catégorie
                .FormFieldSetValue("Categorie", cotisation.Categorie)

                ' Adhérent notification électronique ?
                If cotisation.AdherantNotificationElectronique Then
                    .FormFieldSetValue("InfoNotif", "(En cas de problème sur Est-Elevage ou d’ordinateur)")
                    .FormFieldSetValue("CkLivre", "q")
                    ' Each letter offers the previous year's book: the 2007 reminder offers the
                    ' 2006 edition.
                    .FormFieldSetValue("CommandeLivre", "mon livre des bovins - 2006")
                Else
                    ' Each field is also written in the other branch, so every letter sets
                    ' InfoNotif, CkLivre and CommandeLivre.
                    .FormFieldSetValue("InfoNotif", "")
                    .FormFieldSetValue("CkLivre", "")
                    .FormFieldSetValue("CommandeLivre", "")
                End If

                ' Année
                .FormFieldSetValue("Annee", facture.Annee.Notation4Chiffres)
                ' Date limite du 1er rappel
                .FormFieldSetValue("DtLimite1", dateLimitePaiement.AddDays(21).ToShortDateString())
                ' Date limite du 2ème rappel
                .FormFieldSetValue("DtLimite2", dateLimitePaiement.AddDays(21).ToShortDateString())
                ' DateEnvoi 1er Appel de cotisation
                .FormFieldSetValue("DtEnvoiInit1", dateEditionInitiale.ToShortDateString())
                ' DateEnvoi 1er Appel de cotisation
                .FormFieldSetValue("DtEnvoiInit2", dateEditionInitiale.ToShortDateString())
                ' Montant à payer
                .FormFieldSetValue("SommeAPayer", facture.RestePayer.ToCurrencyString())

                .FormFieldSetValue("CatEtNb", "{0} - {1}".ToFormatInvariant(cotisation.Categorie, cotisation.NombreBovins))
                ' Informations 2ème page
                .FormFieldSetValue("Cheptel2", numeroCheptel1) ' 2ème page
                .FormFieldSetValue("NomEleveur2", facture.Destinataire1) ' 2ème page

            End With

        End Sub

        ''' <summary>
        '''   Ecrit les données pour l'année 2008.</summary>
        ''' <param name="e">Paramètres de l'événement.</param>
        Private Shared Sub Write2008(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' Same steps as Write2007; only the year of the offered book differs.
            Dim cotisation As Cotisation = e.DataEntity
            Dim facture As Facture = cotisation.Facture
            Dim numeroCheptel1 As String = facture.Tiers.FormattedNumeroTiers
            Dim dateEditionInitiale As Date
            Dim iterationLettres As Byte
            Dim dateLimitePaiement As Date
            Dim suivi As GallaTor.Objets.Editions.IEditHistoSuivi

            If facture.EditionAppelCotisation Is Nothing Then
                Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(facture.IdFacture))
            End If

            ' Test si mode réédition
            If e.ModeEdition = ModeEditionDocument.Reedition Then
                dateLimitePaiement = e.EditHistoView.DateHeureEdition
                iterationLettres = e.EditHistoView.Rang
                suivi = facture.EditionAppelCotisation.GetSuivi(iterationLettres - 1)

                If suivi Is Nothing Then
                    Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0} dans le cadre de la réédition.".ToFormatInvariant(facture.IdFacture))
                End If

                dateEditionInitiale = suivi.DateHeureEdition

            Else

                dateLimitePaiement = Date.Now
                dateEditionInitiale = facture.EditionAppelCotisation.DernierSuivi.DateHeureEdition
            End If

            With e.Document
                .FormFieldSetValue("DtEdition", dateLimitePaiement.ToShortDateString()) ' 1ère page

                ' Cheptel
                .FormFieldSetValue("Cheptel1", numeroCheptel1) ' 1ère page

                ' Section --------------
                If Not String.IsNullOrEmpty(facture.SecteurCL) Then
                    .FormFieldSetValue("Secteur", "Sect. : " & facture.SecteurCL)
                Else
                    .FormFieldSetValue("Secteur", "")
                End If

                .FormFieldSetValue("NbPages", "P: 2")

                ' Nom
                .FormFieldSetValue("NomEleveur", facture.Destinataire1)

                ' Adresse du facturé ...
                .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)

                ' CP VILLE
                .FormFieldSetValue("CPVille", facture.CodePostalCommune)
                '--------

                ' Catégorie
                .FormFieldSetValue("Categorie", cotisation.Categorie)
                ' Adhérent notification électronique ?
                If cotisation.AdherantNotificationElectronique Then
                    .FormFieldSetValue("InfoNotif", "(En cas de problème sur Est-Elevage ou d’ordinateur)")
                    .FormFieldSetValue("CkLivre", "q")
                    ' The 2008 reminder offers the 2007 edition of the book.
                    .FormFieldSetValue("CommandeLivre", "mon livre des bovins - 2007")
                Else
                    .FormFieldSetValue("InfoNotif", "")
                    .FormFieldSetValue("CkLivre", "")
                    .FormFieldSetValue("CommandeLivre", "")
                End If

                ' Année
                .FormFieldSetValue("Annee", facture.Annee.Notation4Chiffres)
                ' Date limite du 1er rappel
                .FormFieldSetValue("DtLimite1", dateLimitePaiement.AddDays(21).ToShortDateString())
                ' Date limite du 2ème rappel
                .FormFieldSetValue("DtLimite2", dateLimitePaiement.AddDays(21).ToShortDateString())
                ' DateEnvoi 1er Appel de cotisation
                .FormFieldSetValue("DtEnvoiInit1", dateEditionInitiale.ToShortDateString())
                ' DateEnvoi 1er Appel de cotisation
                .FormFieldSetValue("DtEnvoiInit2", dateEditionInitiale.ToShortDateString())
                ' Montant à payer
                .FormFieldSetValue("SommeAPayer", facture.RestePayer.ToCurrencyString())

                .FormFieldSetValue("CatEtNb", "{0} - {1}".ToFormatInvariant(cotisation.Categorie, cotisation.NombreBovins))
                ' Informations 2ème page
                .FormFieldSetValue("Cheptel2", numeroCheptel1) ' 2ème page
                .FormFieldSetValue("NomEleveur2", facture.Destinataire1) ' 2ème page

            End With

        End Sub

        ''' <summary>
        '''   Intervient lors de la réinitialisation des données.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="DocumentWriteDataEventArgs(Of Cotisation, WordDocument)"/> contenant les données de l'événement.</param>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            ' Nothing specific to undo, as the fields are overwritten on each write.
            e.Handled = True ' pas de réinitialisation spécifique

        End Sub

    End Class


    ''' <summary>
    '''   Modèle de document générant les Lettres de renvoi de chèque.</summary>
    Friend NotInheritable Class Doc_Lettre_Renvoi_Cheque
        Inherits LordarenWordDocument(Of Facture)

        ''' <summary>
        '''   Initialise une nouvelle instance de la classe <see cref="Doc_Lettre_Renvoi_Cheque"/>.</summary>
        ''' <param name="nombreExemplaires">Nombre d'exemplaires des documents.</param>
        ''' <exception cref="System.ArgumentOutOfRangeException">
        '''   <paramref name="nombreExemplaires"/> doit être strictement supérieur à 0.</exception>
        Public Sub New(nombreExemplaires As Integer)
            ' Only the copy count is needed; the template and the fields do not depend on a year.
            MyBase.New(nombreExemplaires)
            ' rien ici de spécifique
        End Sub

        ''' <summary>
        '''   Obtient une description des documents.</summary>
        Public Overrides ReadOnly Property Description As String
            Get
                ' Fixed description: the same letter is used whatever the year.
                Return "Renvoi chèque - Organisme Exemple"
            End Get
        End Property

        ''' <summary>
        '''   Intervient lors du chargement du fichier modèle à utiliser pour les documents.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="LoadingDocumentsInteropEventArgs"/> contenant les données de l'événement.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="e"/> est a null (Nothing en Visual Basic).</exception>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnLoadingDocuments(e)
            ' One template for every cheque return letter.
            e.ModeleFileName = ModeleDirectory & "\Facturation\EDE_Lettre renvoi cheque.doc"
        End Sub

        ''' <summary>
        '''   Intervient lors du démarrage de l'écriture des données dans le document.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="DocumentWriteDataEventArgs(Of Facture, WordDocument)"/> contenant les données de
        '''   l'événement.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="e"/> est a null (Nothing en Visual Basic).</exception>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnDocumentBeginWriteData(e)

            Dim facture As Facture = e.DataEntity
            Dim numeroCheptel As String = facture.Tiers.FormattedNumeroTiers
            Dim adresseEditee As IAdresse = facture.Tiers.AdresseCourrier
            Dim dateEdition As Date

            ' Without a mailing address the Tiers itself supplies the recipient, address and
            ' postal code.
            If adresseEditee Is Nothing Then
                adresseEditee = facture.Tiers
            End If

            ' Totals are recomputed before Net.Ttc is read, so the amount printed matches the
            ' invoice's current lines.
            facture.RecalculTotaux()

            ' ambigüité ici entre l'édition et l'édition initiale, la date d'édition doit forcément être la date d'édition du document de base.
            dateEdition = If(facture.EditionLettreAnomalie Is Nothing, Date.Now, facture.EditionLettreAnomalie.SuiviInitial.DateHeureEdition)

            With e.Document
                .FormFieldSetValue("NumRecu", facture.LibelleNumeroOrdreComplet)
                .FormFieldSetValue("NumTiers", numeroCheptel)

                Dim commande As Commande = facture.Commande
                If commande Is Nothing Then
                    ' An invoice with no order prints " - " so the field is never left with
                    ' template text.
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
                End If

                .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString)
                .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)

                .FormFieldSetValue("NomEleveur", adresseEditee.Destinataire1)
                .FormFieldSetValue("Adresse", adresseEditee.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresseEditee.CodePostalCommune)

                .FormFieldSetValue("Montant", facture.Net.Ttc.ToCurrencyString)
            End With

            ' Marks the write as done after all fields are set.
            e.Handled = True
        End Sub

        ''' <summary>
        '''   Intervient lors de la réinitialisation des données écrites dans le document.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="DocumentWriteDataEventArgs(Of Facture, WordDocument)"/> contenant les données de
        '''   l'événement.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="e"/> est a null (Nothing en Visual Basic).</exception>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnDocumentResetWrittenData(e)
            ' Nothing specific to undo for this letter.
            e.Handled = True ' pas de réinitialisation spécifique
        End Sub

    End Class

    ''' <summary>
    '''   Modèle de document générant les Notices d'Information I.P.G. de l'exercice 2006.</summary>
    Friend NotInheritable Class Doc_NoticeIPG_2006
        Inherits LordarenWordDocument(Of Cotisation)

        Private ReadOnly _Annee As Annee

        ''' <summary>
        '''   Initialise une nouvelle instance de la classe <see cref="Doc_NoticeIPG_2006"/>.</summary>
        ''' <param name="nombreExemplaires">Nombre d'exemplaires des documents.</param>
        ''' <param name="annee">Année des notices.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="annee"/> est a null (Nothing en Visual Basic).</exception>
        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            ' As for the reminder letter, the base checks the copy count before the year is
            ' checked.
            MyBase.New(nombreExemplaires)

            If annee Is Nothing Then
                Throw New ArgumentNullException("annee")
            End If

            _Annee = annee
        End Sub

        ''' <summary>
        '''   Obtient une description des documents.</summary>
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Notice d'information IPG - Année 2006"
            End Get
        End Property

        ''' <summary>
        '''   Intervient lors du chargement du fichier modèle à utiliser pour les documents.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="LoadingDocumentsInteropEventArgs"/> contenant les données de l'événement.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="e"/> est a null (Nothing en Visual Basic).</exception>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnLoadingDocuments(e)

            ' Only the 2006 notice has a template; other years leave ModeleFileName unchanged.
            If _Annee = 2006 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2006\COTIS_EDE_Notice 2006.doc"
            End If
        End Sub

        ''' <summary>
        '''   Intervient lors du démarrage de l'écriture des données dans le document.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="DocumentWriteDataEventArgs(Of Cotisation, WordDocument)"/> contenant les données de l'événement.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="e"/> est a null (Nothing en Visual Basic).</exception>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnDocumentBeginWriteData(e)

            ' The notice writes only the herd number; the rest of its content comes from the
            ' template and the two shapes.
            Dim cotisation As Cotisation = e.DataEntity
            Dim facture As Facture = cotisation.Facture
            Dim cheptel As Cheptel = TryCast(facture.Tiers, Cheptel)
            ' Zero when the Tiers is not a Cheptel or has no N98 stock list, so a missing list
            ' hides the shape like an empty one.
            Dim nbresBoucles As Int32 = If(cheptel Is Nothing OrElse cheptel.StockN98Disponible Is Nothing, 0, cheptel.StockN98Disponible.Count)

            With e.Document
                .FormFieldSetValue("Cheptel", facture.Tiers.FormattedNumeroTiers)
                If nbresBoucles = 0 Then
                    ' A factor of 0.01 shrinks shape 2 to 1% of its height to hide it when the
                    ' herd has no N98 stock; the reset applies 100, and 0.01 × 100 = 1 brings it
                    ' back.
                    .ShapeScaleHeight(2, 0.01F)
                End If
                If cotisation.AdherantNotificationElectronique Then
                    ' Shape 1 is hidden for members on electronic notification and restored by the
                    ' reset under the same test.
                    .ShapeScaleHeight(1, 0.01F)
                End If
            End With

            ' Marks the write as handled once the field and shapes are set.
            e.Handled = True
        End Sub

        ''' <summary>
        '''   Intervient lors de la réinitialisation des données.</summary>
        ''' <param name="e">
        '''   Instance de <see cref="DocumentWriteDataEventArgs(Of Cotisation, WordDocument)"/> contenant les données de l'événement.</param>
        ''' <exception cref="System.ArgumentNullException">
        '''   <paramref name="e"/> est a null (Nothing en Visual Basic).</exception>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            ' The base reset runs first, then the shapes hidden during the write are restored.
            MyBase.OnDocumentResetWrittenData(e)

            Dim cotisation As Cotisation = e.DataEntity
            Dim cheptel As Cheptel = TryCast(cotisation.Facture.Tiers, Cheptel)
            Dim nbresBoucles As Int32 = If(cheptel Is Nothing OrElse cheptel.StockN98Disponible Is Nothing, 0, cheptel.StockN98Disponible.Count)

            With e.Document
                ' These conditions must match those used when writing, or a shape that was never
                ' shrunk gets enlarged a hundredfold, or a shrunk one stays hidden.
                If nbresBoucles = 0 Then
                    .ShapeScaleHeight(2, 100.0F)
                End If
                If cotisation.AdherantNotificationElectronique Then
                    .ShapeScaleHeight(1, 100.0F)
                End If
            End With

            ' Marks the reset as handled after the shapes are restored.
            e.Handled = True
        End Sub

    End Class

End Namespace
