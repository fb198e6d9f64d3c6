' Builds the Word letter that goes with a bovine contribution (Cotisation) invoice or direct-debit
' notice, with a separate template and filling routine for each supported year value. The year
' given to the constructor drives everything: OnLoadingDocuments picks the template file, and
' OnDocumentBeginWriteData passes the event to Write2013, Write2014 or Write2015, whose Boolean
' result becomes e.Handled. Each Write routine reads the Cotisation, its invoice, the holder's
' mailing address, the previous year's UBE figures and the previous livre-bovin edition, then sets
' named form fields in the template. Optional paragraphs are queued as title/line/line triples and
' then read into fixed numbered Complement slots, and unused slots are set to empty text.
Imports GallaTor.Extensions
Imports Lordaren.Belterex.Objets.References
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports System.Windows.Forms

Namespace Editions.Documents.FenbeLor

    ''' <summary>
    ''' Sealed letter document bound to the Cotisation entity. Each instance serves one year value,
    ''' fixed at construction and read by every override.
    ''' </summary>
    Friend NotInheritable Class Doc_Lettre_Cotis_Bovine_FenbeLor
        Inherits LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Year that selects the template path, the wording and the Write routine. It is set once
        ''' in the constructor and is never Nothing afterwards.
        ''' </summary>
        Private ReadOnly _Annee As Annee

        ''' <summary>
        ''' The copy count goes straight to the base constructor. A null year is refused before the
        ''' field is set, so the overrides can compare _Annee without their own null check.
        ''' </summary>
        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            MyBase.New(nombreExemplaires)
            If annee Is Nothing Then
                Throw New ArgumentNullException(NameOf(annee))
            End If
            Me._Annee = annee
        End Sub

        ''' <summary>
        ''' The label comes from the year. 2013, 2014 and 2015 get the title with the year inserted
        ''' invariantly. Any other value gets the error marker text, which matches the years for
        ''' which no template path or Write routine exists.
        ''' </summary>
        Public Overrides ReadOnly Property [Description] As String
            Get
                Select Case Me._Annee
                    Case 2013, 2014, 2015
                        Return "Lettre - Appel Cotisation Bovine - Année {0}".ToFormatInvariant(Me._Annee)

                    Case Else
                        Return "!! ERROR !!"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' The base handling runs first, then ModeleFileName is replaced by the per-year template
        ''' under ModeleDirectory. For example, 2014 gives a path ending in \Cotisation\2014\
        ''' followed by the 2014 .doc name. For other years the file name left by the base is kept.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If
            MyBase.OnLoadingDocuments(e)
            If Me._Annee = 2013 Then
                e.ModeleFileName = MyBase.ModeleDirectory + "\Cotisation\2013\COTIS_RALLADOR_Courrier Bovins 2013.doc"
            ElseIf Me._Annee = 2014 Then
                e.ModeleFileName = MyBase.ModeleDirectory + "\Cotisation\2014\COTIS_RALLADOR_Courrier Bovins 2014.doc"
            ElseIf Me._Annee = 2015 Then
                e.ModeleFileName = MyBase.ModeleDirectory + "\Cotisation\2015\COTIS_RALLADOR_Courrier Bovins 2015.doc"
            End If
        End Sub

        ''' <summary>
        ''' Called before data is written for one Cotisation. In deletion mode nothing is written,
        ''' and both Cancel and Handled are set. Otherwise the Write routine for the year fills the
        ''' document and its result marks the event handled. An unsupported year leaves Handled as
        ''' the base set it.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If
            MyBase.OnDocumentBeginWriteData(e)
            ' Deletion is tested before the year, so a deletion is cancelled whatever the year
            ' value.
            If e.ModeEdition = ModeEditionDocument.Suppression Then
                e.Cancel = True
                e.Handled = True
            ElseIf Me._Annee = 2013 Then
                e.Handled = Write2013(e)
            ElseIf Me._Annee = 2014 Then
                e.Handled = Write2014(e)
            ElseIf Me._Annee = 2015 Then
                e.Handled = Write2015(e)
            End If
        End Sub

        ''' <summary>
        ''' Fills the 2013 template for the Cotisation in e.DataEntity and returns True once every
        ''' field is set. When the previous-year UBE data is missing, it shows a critical message
        ''' and returns Nothing, which a Boolean reads as False. By then the fields up to the
        ''' electronic-notification contact have already been written.
        ''' </summary>
        Private Shared Function Write2013(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
            Dim model = e.DataEntity
            Dim fact = model.Facture
            Dim typeCotis = model.TypeCotisation
            ' UBE figures are loaded for the year before the contribution year, keyed by the
            ' holder number wrapped as a cheptel identifier. The result can be Nothing and is
            ' checked later, just before its first use.
            Dim ube = CalculUbe.Load(New IdentifiantCheptel(model.NumeroTiers), model.Annee - 1)

            ' Here If() is null-coalescing: the holder's own mailing address is used when it is
            ' set, otherwise the holder itself is read as an IAdresse.
            Dim adrCourrier = If(model.Tiers.AdresseCourrier, DirectCast(model.Tiers, IAdresse))
            Dim cheptel As String = fact.Tiers.FormattedNumeroTiers
            ' The invoice holder is cast to Cheptel to reach its Belterex editions. The last
            ' livre-bovin edition for the previous year, or Nothing when there is none, decides
            ' both the envelope note and the livre-bovin paragraph.
            Dim prevEdit As HistoBelterexEdit = CType(fact.Tiers, Cheptel).EditionsBelterex.GetLastEditionLivreBovin(model.Annee - 1, True)

            ' Department derived from the holder number. It is only used to choose the
            ' electronic-notification contact text below.
            Dim dept = model.NumeroTiers.ToDepartement
            Dim infoRemise As String
            Dim idTxMin As Integer
            Dim numTel As String
            Dim infoMiseSousPli As String = String.Empty
            Dim infoCotis As String = String.Empty
            Dim phrases As Queue(Of String)
            Dim IPGOk As Boolean
            Dim complement As String

            Dim document As WordDocument = e.Document

            ' Phone number reused later in the livre-bovin paragraph text.
            numTel = "01.02.03.04.05"

            ' The envelope note is built from parts joined by " - ". An invoice whose 2012 livre
            ' bovin has 12 pages gives "Env.Ret. - LB 2012 (pg: 12)". Without a previous edition
            ' only "Env.Ret." remains, and the note is empty when neither part applies.
            If fact.EstFacture Then
                infoMiseSousPli = "Env.Ret."
            End If
            If prevEdit IsNot Nothing Then
                If Not String.IsNullOrEmpty(infoMiseSousPli) Then infoMiseSousPli &= " - "
                infoMiseSousPli &= "LB {0} (pg: {1})".ToFormatInvariant(model.Annee - 1, prevEdit.NombrePages)
            End If
            document.FormFieldSetValue("InfoMiseSousPli", infoMiseSousPli)

            ' On a reprint the date of the original edition is printed, so the copy matches the
            ' letter first sent. Any other mode prints today's date.
            If e.ModeEdition = ModeEditionDocument.Reedition Then
                document.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
            Else
                document.FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString)
            End If

            document.FormFieldSetValue("Cheptel", cheptel)
            document.FormFieldSetValue("NomEleveur", adrCourrier.Destinataire1)
            document.FormFieldSetValue("Adresse", adrCourrier.AdresseSeuleFormatted.ToPrintString)
            document.FormFieldSetValue("CPVille", adrCourrier.CodePostalCommune)

            ' Type "F" gets the payment-due wording with the invoice deadline. Type "P" gets the
            ' direct-debit wording with the debit date taken from the billing request. Any other
            ' type leaves the label as empty text.
            If model.TypeFacture = "F" Then
                infoCotis = "L’appel de cotisation bovine 2013, à régler avant le {0}, incluant :".ToFormatInvariant(fact.DateLimitePaiement.ToShortDateString)
            ElseIf model.TypeFacture = "P" Then
                infoCotis = "L'avis de prélèvement de votre cotisation bovine 2013, dont la somme sera prélevée sur votre compte le {0} et composé des éléments suivants :".ToFormatInvariant(fact.DemandeFacturation.DateReglement.ToShortDateString)
            End If
            document.FormFieldSetValue("LibelleAppelCotis", infoCotis)

            infoRemise = String.Empty
            document.FormFieldSetValue("NbPapier", model.NombreMouvementPapier.ToNumberString)
            document.FormFieldSetValue("NbElectronique", model.NombreMouvementElectronique.ToNumberString)
            ' Ignored purchases are mentioned only when the count is above zero. Otherwise the
            ' field is set to empty so no placeholder text stays in the letter.
            If model.NombreMouvementIgnore > 0 Then
                document.FormFieldSetValue("InfoNbIgnore", "+ {0} achats d’animaux étrangers ignorés dans le calcul du taux.".ToFormatInvariant(model.NombreMouvementIgnore))
            Else
                document.FormFieldSetValue("InfoNbIgnore", "")
            End If
            document.FormFieldSetValue("TxPapier", model.LibelleTauxMouvementPapier)
            document.FormFieldSetValue("TxElec", model.LibelleTauxMouvementElectronique)
            ' The discount message is chosen from the electronic-movement rate. The minimum is a
            ' percentage while the rate is a fraction, hence the division by 100. VB's / always
            ' divides in floating point, so 40 becomes 0.4 and not 0. With a minimum of 40, a rate
            ' of 0 gets a refusal worded by enrolment, 0.25 goes to the below-minimum branch, and
            ' 0.55 goes to the granted branch.
            If model.TauxMouvementElectronique = 0 Then
                If model.AdherantNotificationElectronique Then
                    infoRemise = "Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin.".ToFormat(model.LibelleTauxMouvementElectronique)
                Else
                    infoRemise = "N'étant pas inscrit à un service de déclaration par voie électronique, vous ne bénéficiez pas de la remise de 0,20 € HT par bovin."
                End If
            ElseIf model.TauxMouvementElectronique > 0 And Convert.ToDouble(model.TauxMouvementElectronique) < typeCotis.TauxMinRemiseNotifElectronique / 100 Then
                ' Si pour un cheptel le taux d'utilisation élec est inférieur au taux d'utilisation min pour bénéficier de la réduc sur cotisation, on fait un PF au cheptel
                If model.AvecRemiseNotifElectronique Then
                    ' Below the minimum, the discount is still granted when
                    ' AvecRemiseNotifElectronique is set. The amount is 0.20 per animal, so 120
                    ' bovins give 24.00, shown by the C2 currency format with two decimals.
                    infoRemise = "Malgré seulement {0} de notifications saisies par internet, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormat(model.LibelleTauxMouvementElectronique, model.NombreBovins * 0.2D)
                Else
                    infoRemise = "Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin cette année.".ToFormat(model.LibelleTauxMouvementElectronique)
                End If
            ElseIf Convert.ToDouble(model.TauxMouvementElectronique) >= typeCotis.TauxMinRemiseNotifElectronique / 100 Then
                ' Rate at or above the minimum: the same 0.20-per-animal amount is shown. A
                ' negative rate matches none of the three branches and leaves the text empty.
                infoRemise = "Avec {0} de notifications saisies par internet, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormat(model.LibelleTauxMouvementElectronique, model.NombreBovins * 0.2D)
            End If
            document.FormFieldSetValue("InfoRemise", infoRemise)

            ' The contact offer appears only when no movement was electronic. Its phone number
            ' depends on the department. For departments other than 67 and 68 the field is not
            ' written at all in this branch.
            If model.NombreMouvementElectronique = 0 Then
                If dept = 67 Then
                    document.FormFieldSetValue("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.02.03.04.06 pour plus de renseignements.")
                ElseIf dept = 68 Then
                    document.FormFieldSetValue("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.02.03.04.07 pour plus de renseignements.")
                End If
            Else
                document.FormFieldSetValue("InfoContactNotifElec", "")
            End If

            ' Stops before any UBE field is touched. Fields set above stay in the document.
            If ube Is Nothing Then
                UserMessage.MessageCritical("Erreur chargement C.V.O", "Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}.", cheptel)
                Return Nothing
            End If

            document.FormFieldSetValue("NbJVache", ube.NombreJoursVache.ToNumberString)
            document.FormFieldSetValue("NbJGenisse", ube.NombreJoursGenisse.ToNumberString)
            document.FormFieldSetValue("NbJMale", ube.NombreJoursMale.ToNumberString)
            ' Day counts become average head counts over a 365.25-day year, so 730.5 cow days show
            ' as 2.00. The total UBE is the sum of cow UBE and other-bovine UBE, each printed with
            ' two decimals.
            document.FormFieldSetValue("MoyVache", (ube.NombreJoursVache / 365.25).ToNumberString(2))
            document.FormFieldSetValue("MoyGenisse", (ube.NombreJoursGenisse / 365.25).ToNumberString(2))
            document.FormFieldSetValue("MoyMale", (ube.NombreJoursMale / 365.25).ToNumberString(2))
            document.FormFieldSetValue("UbeVache", ube.UbeVache.ToNumberString(2))
            document.FormFieldSetValue("UbeAutre", ube.UbeAutresBovins.ToNumberString(2))
            document.FormFieldSetValue("UbeTotal", (ube.UbeVache + ube.UbeAutresBovins).ToNumberString(2))

            ' Optional paragraph numbering starts at 3 and rises by one for each paragraph added.
            ' The titles therefore read 3., 4., 5. in order, whatever subset appears.
            idTxMin = 3

            ' Each optional paragraph adds exactly three strings, in order: numbered title, line
            ' A, line B. The queue is later read three strings at a time into the Complement
            ' slots, so when one paragraph is absent the following ones move up a slot.
            phrases = New Queue(Of String)
            If prevEdit IsNot Nothing Then
                ' Livre-bovin paragraph, added only when a previous-year edition exists. It is the
                ' only paragraph that uses numTel.
                phrases.Enqueue(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2012.").ToFormatInvariant(idTxMin))
                phrases.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour l'année 2012 (01/01 au 31/12).")
                phrases.Enqueue("Depuis 2011, nous vous proposons de vous envoyer ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous contacter au " + numTel + ".")
                idTxMin += 1
            End If

            ' The direct-debit paragraph is only considered when the invoice is not already paid
            ' by direct debit. IPGOk stays True unless the holder has an active adhesion with the
            ' same organisme code. With such an adhesion, the letter invites the holder to extend
            ' it.
            IPGOk = True
            If Not fact.EstPrelevement Then
                'Contrôle si des prélèvements sont déjà actif pour le cheptel / IPG ; Si des prélèvmment existent, tout bon.
                Dim listePrelevemements = AdhesionPrelAutoCollection.Load(model.Tiers)
                If listePrelevemements IsNot Nothing OrElse listePrelevemements.Count > 0 Then
                    ' The loop stops at the first match, since one active matching adhesion is
                    ' enough to switch the wording.
                    For Each adhPrelAuto As AdhesionPrelAuto In listePrelevemements
                        If adhPrelAuto.EstActif And adhPrelAuto.CodeOrganisme = model.CodeOrganisme Then
                            IPGOk = False
                            Exit For
                        End If
                    Next
                End If
                If IPGOk Then
                    ' With no matching adhesion, the new-payment-mode offer is added only when the
                    ' invoice net total including tax is 100 or more. Below that, no paragraph is
                    ' added and the counter does not move.
                    If fact.Net.Ttc >= 100 Then
                        phrases.Enqueue(("{0}." & vbTab & "Un nouveau mode de paiement : le prélèvement automatique.").ToFormatInvariant(idTxMin))
                        phrases.Enqueue("Pour payer cette cotisation, nous vous proposons depuis 2010 de souscrire au prélèvement automatique et de bénéficier d'une remise de 3 % sur cette somme.")
                        ' The reply deadline is the payment limit date minus seven days. A limit
                        ' on the 20th, for example, gives the 13th.
                        phrases.Enqueue("Si vous êtes intéressé, vous pouvez nous contacter au 01.02.03.04.05 avant le {0}. Vous recevrez ensuite les documents nécessaires à la mise en place de ce prélèvement automatique.".ToFormatInvariant(fact.DateLimitePaiement.AddDays(-7).ToShortDateString))
                        idTxMin += 1
                    End If
                Else
                    ' Existing-adhesion wording, added whatever the invoice amount.
                    phrases.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est encore possible !").ToFormatInvariant(idTxMin))
                    phrases.Enqueue("Vous avez souscrit au prélèvement automatique pour d'autres prestations de la Société Exemple.")
                    phrases.Enqueue("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous contacter au 01.02.03.04.05 avant le {0}.".ToFormatInvariant(fact.DateLimitePaiement.AddDays(-7).ToShortDateString))
                    idTxMin += 1
                End If
            End If

            ' The loop-tag paragraph is added when either tag invoicing flag is set. It is the
            ' last paragraph, so the counter is not incremented afterwards.
            If model.AvecFactBouclesN10 Or model.AvecFactBouclesR2Elec Then
                phrases.Enqueue(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2012.").ToFormatInvariant(idTxMin))
                phrases.Enqueue("Comme prévu, l'appel de cotisation 2013 comporte cette année la refacturation du surcoût des boucles éléctroniques que vous avez commandé en 2012.")
                phrases.Enqueue("Vous trouverez ci-joint une liste détaillant l'ensemble des boucles qui vous sont refacturées au titre de 2012.")
            End If

            ' Three slots of three fields each. For example, a livre-bovin paragraph plus a loop
            ' paragraph gives six strings, which fill slots 1 and 2, and every slot 3 field gets
            ' empty text. Every field is set even when empty, so template placeholders are
            ' cleared. At most three paragraphs can be queued here, exactly filling the nine
            ' fields.
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1B", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2B", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3B", complement)

            ' The closing phrase follows the invoice type, like the opening label. Any other type
            ' leaves Salutations unset.
            If model.TypeFacture = "F" Then
                document.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
            ElseIf model.TypeFacture = "P" Then
                document.FormFieldSetValue("Salutations", "Restant")
            End If

            ' Contact number field for the closing block, set for every letter of this year.
            document.FormFieldSetValue("TelIPG", "01.02.03.04.05")

            ' Only clears the local reference. e.Document itself is not affected.
            document = Nothing

            Return True

        End Function

        ''' <summary>
        ''' Fills the 2014 template in the same order as Write2013. Differences: the discount is
        ''' 0.10 per animal, there are four Complement slots, the envelope note can carry an
        ''' internet mention, there is an I.P.G dashboard paragraph, and earlier editions of the
        ''' cotisation can suppress some paragraphs. It returns True on completion and Nothing
        ''' (False) when the UBE data is missing.
        ''' </summary>
        Private Shared Function Write2014(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
            Dim model = e.DataEntity
            Dim fact = model.Facture
            Dim typeCotis = model.TypeCotisation
            ' Previous-year UBE, loaded as in 2013 and checked only just before the UBE fields.
            Dim ube = CalculUbe.Load(New IdentifiantCheptel(model.NumeroTiers), model.Annee - 1)
            Dim adrCourrier = If(model.Tiers.AdresseCourrier, DirectCast(model.Tiers, IAdresse))
            Dim cheptel As String = fact.Tiers.FormattedNumeroTiers
            Dim prevEdit As HistoBelterexEdit = CType(fact.Tiers, Cheptel).EditionsBelterex.GetLastEditionLivreBovin(model.Annee - 1, True)

            Dim dept = model.NumeroTiers.ToDepartement

            Dim infoRemise As String
            Dim minIdPhaseTx As Integer
            Dim numTel As String
            Dim infoMiseSousPli As String = String.Empty
            Dim infoCotis As String = String.Empty
            Dim phrases As Queue(Of String)
            Dim IPGOk As Boolean
            Dim complement As String
            Dim isEditioned As Boolean = False

            Dim document As WordDocument = e.Document

            ' isEditioned becomes True when any recorded edition of this cotisation used model
            ' code 40108. In that case the dashboard and livre-bovin paragraphs are left out
            ' below.
            For Each editHVFact As EditHistoViewFact In model.Editions
                If editHVFact.EditHisto.CodeModele = 40108 Then
                    isEditioned = True
                End If
            Next

            ' Phone number for the livre-bovin paragraph. Department 67, or any run on or after a
            ' fixed cutoff date, gets the first number, and all other cases get the second. Both
            ' sides of Or are evaluated.
            numTel = If(dept = 67 Or Date.Now >= #2014/02/10#, "01.02.03.04.05", "01.02.03.04.08")

            If fact.EstFacture Then
                infoMiseSousPli = "Env.Ret."
            End If
            If prevEdit IsNot Nothing Then
                If Not String.IsNullOrEmpty(infoMiseSousPli) Then infoMiseSousPli &= " - "
                infoMiseSousPli &= "LB {0} (pg: {1})".ToFormatInvariant(model.Annee - 1, prevEdit.NombrePages)
            End If
            ' Holders not enrolled for electronic notification get an extra part in the envelope
            ' note, e.g. "Env.Ret. - LB 2013 (pg: 8) - Info. Internet". A holder who meets none of
            ' the three conditions gets an empty note.
            If Not model.AdherantNotificationElectronique Then
                If Not String.IsNullOrEmpty(infoMiseSousPli) Then infoMiseSousPli &= " - "
                infoMiseSousPli &= "Info. Internet"
            End If
            document.FormFieldSetValue("InfoMiseSousPli", infoMiseSousPli)

            ' A reprint keeps the original edition date, as in 2013.
            If e.ModeEdition = ModeEditionDocument.Reedition Then
                document.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
            Else
                document.FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString)
            End If

            document.FormFieldSetValue("Cheptel", cheptel)
            document.FormFieldSetValue("NomEleveur", adrCourrier.Destinataire1)
            document.FormFieldSetValue("Adresse", adrCourrier.AdresseSeuleFormatted.ToPrintString)
            document.FormFieldSetValue("CPVille", adrCourrier.CodePostalCommune)
            ' Opening label chosen by invoice type "F" or "P". Other types print an empty label.
            If model.TypeFacture = "F" Then
                infoCotis = "L’appel de cotisation bovine 2014, à régler avant le {0}, incluant :".ToFormatInvariant(fact.DateLimitePaiement.ToShortDateString)
            ElseIf model.TypeFacture = "P" Then
                infoCotis = "L'avis de prélèvement de votre cotisation bovine 2014, dont la somme sera prélevée sur votre compte le {0} et composé des éléments suivants :".ToFormatInvariant(fact.DemandeFacturation.DateReglement.ToShortDateString)
            End If
            document.FormFieldSetValue("LibelleAppelCotis", infoCotis)

            infoRemise = String.Empty
            document.FormFieldSetValue("NbPapier", model.NombreMouvementPapier.ToNumberString)
            document.FormFieldSetValue("NbElectronique", model.NombreMouvementElectronique.ToNumberString)
            If model.NombreMouvementIgnore > 0 Then
                document.FormFieldSetValue("InfoNbIgnore", "+ {0} achats d’animaux étrangers ignorés dans le calcul du taux.".ToFormatInvariant(model.NombreMouvementIgnore))
            Else
                document.FormFieldSetValue("InfoNbIgnore", "")
            End If
            document.FormFieldSetValue("TxPapier", model.LibelleTauxMouvementPapier)
            document.FormFieldSetValue("TxElec", model.LibelleTauxMouvementElectronique)
            ' Same three-way test against the percentage minimum divided by 100 as in 2013, with
            ' the 0.10 amount in every message.
            If model.TauxMouvementElectronique = 0 Then
                If model.AdherantNotificationElectronique Then
                    infoRemise = "Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,10 € HT par bovin.".ToFormat(model.LibelleTauxMouvementElectronique)
                Else
                    infoRemise = "N'étant pas inscrit à un service de déclaration par voie électronique, vous ne bénéficiez pas de la remise de 0,10 € HT par bovin."
                End If
            ElseIf model.TauxMouvementElectronique > 0 And Convert.ToDouble(model.TauxMouvementElectronique) < typeCotis.TauxMinRemiseNotifElectronique / 100 Then
                ' Si pour un cheptel le taux d'utilisation élec est inférieur au taux d'utilisation min pour bénéficier de la réduc sur cotisation, on fait un PF au cheptel
                If model.AvecRemiseNotifElectronique Then
                    ' The exceptional discount is 0.10 per animal, so 120 bovins give 12.00 in C2
                    ' currency format.
                    infoRemise = "Malgré seulement {0} de notifications saisies par internet, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormat(model.LibelleTauxMouvementElectronique, model.NombreBovins * 0.1D)
                Else
                    infoRemise = "Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,10 € HT par bovin cette année.".ToFormat(model.LibelleTauxMouvementElectronique)
                End If
            ElseIf Convert.ToDouble(model.TauxMouvementElectronique) >= typeCotis.TauxMinRemiseNotifElectronique / 100 Then
                ' Granted discount: the same 0.10-per-animal amount. A negative rate still leaves
                ' the text empty.
                infoRemise = "Avec {0} de notifications saisies par internet, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormat(model.LibelleTauxMouvementElectronique, model.NombreBovins * 0.1D)
            End If
            document.FormFieldSetValue("InfoRemise", infoRemise)

            ' Unlike 2013, the contact text here does not depend on the department. It is written
            ' whenever no movement was electronic.
            If model.NombreMouvementElectronique = 0 Then
                document.FormFieldSetValue("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.02.03.04.06 pour plus de renseignements.")
            Else
                document.FormFieldSetValue("InfoContactNotifElec", "")
            End If

            ' If the UBE data is missing, the run stops here and the earlier fields stay written.
            If ube Is Nothing Then
                UserMessage.MessageCritical("Erreur chargement C.V.O", "Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}.", cheptel)
                Return Nothing
            End If

            ' Same UBE output as 2013: raw day counts, day counts divided by 365.25 with two
            ' decimals, and the summed UBE total.
            document.FormFieldSetValue("NbJVache", ube.NombreJoursVache.ToNumberString)
            document.FormFieldSetValue("NbJGenisse", ube.NombreJoursGenisse.ToNumberString)
            document.FormFieldSetValue("NbJMale", ube.NombreJoursMale.ToNumberString)
            document.FormFieldSetValue("MoyVache", (ube.NombreJoursVache / 365.25).ToNumberString(2))
            document.FormFieldSetValue("MoyGenisse", (ube.NombreJoursGenisse / 365.25).ToNumberString(2))
            document.FormFieldSetValue("MoyMale", (ube.NombreJoursMale / 365.25).ToNumberString(2))
            document.FormFieldSetValue("UbeVache", ube.UbeVache.ToNumberString(2))
            document.FormFieldSetValue("UbeAutre", ube.UbeAutresBovins.ToNumberString(2))
            document.FormFieldSetValue("UbeTotal", (ube.UbeVache + ube.UbeAutresBovins).ToNumberString(2))

            ' Paragraph numbering starts at 2 for this year.
            minIdPhaseTx = 2
            phrases = New Queue(Of String)
            ' The dashboard paragraph needs no earlier edition of model 40108 and a creation date
            ' in January to March. A cotisation created in April or later has no dashboard
            ' paragraph, so the next paragraph takes number 2.
            If Not isEditioned And model.DateCreation.Month <= 3 Then
                phrases.Enqueue(("{0}." & vbTab & "Votre tableau de bord I.P.G pour l’année 2013.").ToFormatInvariant(minIdPhaseTx))
                phrases.Enqueue("Ce document reprend les principaux critères qualité I.P.G calculés pour votre cheptel.")
                phrases.Enqueue("Nous vous rappelons qu’une identification déficiente peut avoir des conséquences financières importantes dans le cadre de la conditionnalité des aides PAC, en cas de contrôle.")
                minIdPhaseTx += 1
            End If
            ' The livre-bovin paragraph needs both a previous-year edition and no earlier 40108
            ' edition. And evaluates both operands.
            If prevEdit IsNot Nothing And Not isEditioned Then
                phrases.Enqueue(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2013.").ToFormatInvariant(minIdPhaseTx))
                phrases.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour l'année 2013 (01/01 au 31/12).")
                phrases.Enqueue("Depuis 2011, nous vous proposons de vous envoyer ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous contacter au " + numTel + ".")
                minIdPhaseTx += 1
            End If

            ' Direct-debit paragraph, under the same rules as 2013.
            IPGOk = True
            If Not fact.EstPrelevement Then
                'Contrôle si des prélèvements sont déjà actif pour le cheptel / IPG ; Si des prélèvmment existent, tout bon.
                Dim listePrelevemements = AdhesionPrelAutoCollection.Load(model.Tiers)
                If listePrelevemements IsNot Nothing OrElse listePrelevemements.Count > 0 Then
                    For Each adhPrelAuto As AdhesionPrelAuto In listePrelevemements
                        ' Besides being active and having the same organisme code, the adhesion
                        ' must carry the holder's own NumeroDetenteur. An adhesion for another
                        ' detenteur therefore does not switch the wording.
                        If adhPrelAuto.EstActif And adhPrelAuto.CodeOrganisme = model.CodeOrganisme And adhPrelAuto.NumeroDetenteur = model.NumeroTiers.NumeroDetenteur Then
                            IPGOk = False
                            Exit For
                        End If
                    Next
                End If
                If IPGOk Then
                    If fact.Net.Ttc >= 100 Then
                        phrases.Enqueue(("{0}." & vbTab & "Un nouveau mode de paiement : le prélèvement automatique.").ToFormatInvariant(minIdPhaseTx))
                        phrases.Enqueue("Pour payer cette cotisation, nous vous proposons depuis 2010 de souscrire au prélèvement automatique et de bénéficier d'une remise de 3 % sur cette somme.")
                        phrases.Enqueue("Si vous êtes intéressé, vous pouvez nous contacter au 01.02.03.04.05 avant le {0}. Vous recevrez ensuite les documents nécessaires à la mise en place de ce prélèvement automatique.".ToFormatInvariant(fact.DateLimitePaiement.AddDays(-7).ToShortDateString))
                        minIdPhaseTx += 1
                    End If
                Else
                    phrases.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est encore possible !").ToFormatInvariant(minIdPhaseTx))
                    phrases.Enqueue("Vous avez souscrit au prélèvement automatique pour d'autres prestations de la Société Exemple.")
                    phrases.Enqueue("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous contacter au 01.02.03.04.05 avant le {0}.".ToFormatInvariant(fact.DateLimitePaiement.AddDays(-7).ToShortDateString))
                    minIdPhaseTx += 1
                End If
            End If

            ' The loop-tag paragraph closes the list. Its number is whatever the counter reached
            ' after the earlier paragraphs.
            If model.AvecFactBouclesN10 Or model.AvecFactBouclesR2Elec Then
                phrases.Enqueue(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2013.").ToFormatInvariant(minIdPhaseTx))
                phrases.Enqueue("Comme prévu, l'appel de cotisation 2014 comporte cette année la refacturation du surcoût des boucles éléctroniques que vous avez commandé en 2013.")
                phrases.Enqueue("Vous trouverez ci-joint une liste détaillant l'ensemble des boucles qui vous sont refacturées au titre de 2013.")
            End If

            ' Four slots of three fields. Dashboard, livre bovin, direct debit and loop paragraphs
            ' together give twelve strings, which fill every field. Fewer paragraphs leave the
            ' trailing slots as empty text.
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1B", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2B", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3B", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement4Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement4A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement4B", complement)

            ' Closing phrase by invoice type, as in the other years.
            If model.TypeFacture = "F" Then
                document.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
            ElseIf model.TypeFacture = "P" Then
                document.FormFieldSetValue("Salutations", "Restant")
            End If

            ' Closing contact field, set for every 2014 letter.
            document.FormFieldSetValue("TelIPG", "01.02.03.04.05")

            document = Nothing

            Return True

        End Function

        ''' <summary>
        ''' Fills the 2015 template. It follows Write2014 without the edition-history test or the
        ''' phone-number choice: the dashboard paragraph is always first, the livre-bovin paragraph
        ''' depends only on a previous-year edition, and no TelIPG field is set. It returns True on
        ''' completion and Nothing (False) when the UBE data is missing.
        ''' </summary>
        Private Shared Function Write2015(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
            Dim model = e.DataEntity
            Dim fact = model.Facture
            Dim typeCotis = model.TypeCotisation
            ' Previous-year UBE and livre-bovin edition are loaded as in the other years. Both can
            ' be Nothing.
            Dim ube = CalculUbe.Load(New IdentifiantCheptel(model.NumeroTiers), model.Annee - 1)
            Dim adrCourrier = If(model.Tiers.AdresseCourrier, DirectCast(model.Tiers, IAdresse))
            Dim cheptel As String = fact.Tiers.FormattedNumeroTiers
            Dim prevEdit As HistoBelterexEdit = CType(fact.Tiers, Cheptel).EditionsBelterex.GetLastEditionLivreBovin(model.Annee - 1, True)

            Dim infoRemise As String
            Dim minIdPhaseTx As Integer
            Dim infoMiseSousPli As String = String.Empty
            Dim infoCotis As String
            Dim phrases As Queue(Of String)
            Dim IPGOk As Boolean
            Dim complement As String

            Dim document As WordDocument = e.Document


            If fact.EstFacture Then
                infoMiseSousPli = "Env.Ret."
            End If
            If prevEdit IsNot Nothing Then
                If Not String.IsNullOrEmpty(infoMiseSousPli) Then infoMiseSousPli &= " - "
                infoMiseSousPli &= "LB {0} (pg: {1})".ToFormatInvariant(model.Annee - 1, prevEdit.NombrePages)
            End If
            ' The internet mention is appended to the envelope note under the same rule as 2014.
            If Not model.AdherantNotificationElectronique Then
                If Not String.IsNullOrEmpty(infoMiseSousPli) Then infoMiseSousPli &= " - "
                infoMiseSousPli &= "Info. Internet"
            End If
            document.FormFieldSetValue("InfoMiseSousPli", infoMiseSousPli)

            ' The printed date is the original edition date on a reprint, and today otherwise.
            If e.ModeEdition = ModeEditionDocument.Reedition Then
                document.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
            Else
                document.FormFieldSetValue("DtEdition", DateTime.Now.ToShortDateString)
            End If

            document.FormFieldSetValue("Cheptel", cheptel)
            document.FormFieldSetValue("NomEleveur", adrCourrier.Destinataire1)
            document.FormFieldSetValue("Adresse", adrCourrier.AdresseSeuleFormatted.ToPrintString)
            document.FormFieldSetValue("CPVille", adrCourrier.CodePostalCommune)
            ' The label starts empty, so a type other than "F" or "P" prints nothing.
            infoCotis = String.Empty
            If model.TypeFacture = "F" Then
                infoCotis = "L’appel de cotisation bovine 2015, à régler avant le {0}, incluant :".ToFormatInvariant(fact.DateLimitePaiement.ToShortDateString)
            ElseIf model.TypeFacture = "P" Then
                infoCotis = "L'avis de prélèvement de votre cotisation bovine 2015, dont la somme sera prélevée sur votre compte le {0} et composé des éléments suivants :".ToFormatInvariant(fact.DemandeFacturation.DateReglement.ToShortDateString)
            End If
            document.FormFieldSetValue("LibelleAppelCotis", infoCotis)

            infoRemise = String.Empty
            document.FormFieldSetValue("NbPapier", model.NombreMouvementPapier.ToNumberString)
            document.FormFieldSetValue("NbElectronique", model.NombreMouvementElectronique.ToNumberString)
            If model.NombreMouvementIgnore > 0 Then
                document.FormFieldSetValue("InfoNbIgnore", "+ {0} achats d’animaux étrangers ignorés dans le calcul du taux.".ToFormatInvariant(model.NombreMouvementIgnore))
            Else
                document.FormFieldSetValue("InfoNbIgnore", "")
            End If
            document.FormFieldSetValue("TxPapier", model.LibelleTauxMouvementPapier)
            document.FormFieldSetValue("TxElec", model.LibelleTauxMouvementElectronique)
            ' Discount message from the rate compared with the minimum divided by 100, using 0.10
            ' per animal.
            If model.TauxMouvementElectronique = 0 Then
                If model.AdherantNotificationElectronique Then
                    infoRemise = "Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,10 € HT par bovin.".ToFormat(model.LibelleTauxMouvementElectronique)
                Else
                    infoRemise = "N'étant pas inscrit à un service de déclaration par voie électronique, vous ne bénéficiez pas de la remise de 0,10 € HT par bovin."
                End If
            ElseIf model.TauxMouvementElectronique > 0 And Convert.ToDouble(model.TauxMouvementElectronique) < typeCotis.TauxMinRemiseNotifElectronique / 100 Then
                ' Si pour un cheptel le taux d'utilisation élec est inférieur au taux d'utilisation min pour bénéficier de la réduc sur cotisation, on fait un PF au cheptel
                If model.AvecRemiseNotifElectronique Then
                    infoRemise = "Malgré seulement {0} de notifications saisies par internet, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormat(model.LibelleTauxMouvementElectronique, model.NombreBovins * 0.1D)
                Else
                    infoRemise = "Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,10 € HT par bovin cette année.".ToFormat(model.LibelleTauxMouvementElectronique)
                End If
            ElseIf Convert.ToDouble(model.TauxMouvementElectronique) >= typeCotis.TauxMinRemiseNotifElectronique / 100 Then
                infoRemise = "Avec {0} de notifications saisies par internet, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormat(model.LibelleTauxMouvementElectronique, model.NombreBovins * 0.1D)
            End If
            document.FormFieldSetValue("InfoRemise", infoRemise)

            ' The contact offer is given whenever no movement was electronic, regardless of
            ' department.
            If model.NombreMouvementElectronique = 0 Then
                document.FormFieldSetValue("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.02.03.04.05 pour plus de renseignements.")
            Else
                document.FormFieldSetValue("InfoContactNotifElec", "")
            End If

            ' Stops before the UBE fields when the data is missing. Everything above is already
            ' written.
            If ube Is Nothing Then
                UserMessage.MessageCritical("Erreur chargement C.V.O", "Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}.", cheptel)
                Return Nothing
            End If

            ' UBE fields are written as in the other years: 365.25 days per head-year and a summed
            ' total.
            document.FormFieldSetValue("NbJVache", ube.NombreJoursVache.ToNumberString)
            document.FormFieldSetValue("NbJGenisse", ube.NombreJoursGenisse.ToNumberString)
            document.FormFieldSetValue("NbJMale", ube.NombreJoursMale.ToNumberString)
            document.FormFieldSetValue("MoyVache", (ube.NombreJoursVache / 365.25).ToNumberString(2))
            document.FormFieldSetValue("MoyGenisse", (ube.NombreJoursGenisse / 365.25).ToNumberString(2))
            document.FormFieldSetValue("MoyMale", (ube.NombreJoursMale / 365.25).ToNumberString(2))
            document.FormFieldSetValue("UbeVache", ube.UbeVache.ToNumberString(2))
            document.FormFieldSetValue("UbeAutre", ube.UbeAutresBovins.ToNumberString(2))
            document.FormFieldSetValue("UbeTotal", (ube.UbeVache + ube.UbeAutresBovins).ToNumberString(2))

            minIdPhaseTx = 2
            phrases = New Queue(Of String)
            ' The dashboard paragraph is always queued first with number 2. The counter then moves
            ' to 3, so any livre-bovin paragraph is numbered 3 or more.
            phrases.Enqueue(("{0}." & vbTab & "Votre tableau de bord I.P.G pour l’année 2014.").ToFormatInvariant(minIdPhaseTx))
            phrases.Enqueue("Ce document reprend les principaux critères qualité I.P.G calculés pour votre cheptel.")
            phrases.Enqueue("Nous vous rappelons qu’une identification déficiente peut avoir des conséquences financières importantes dans le cadre de la conditionnalité des aides PAC, en cas de contrôle.")
            minIdPhaseTx += 1
            ' The livre-bovin paragraph depends only on a previous-year edition. Its text carries
            ' its own phone number instead of a computed one.
            If prevEdit IsNot Nothing Then
                phrases.Enqueue(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2014.").ToFormatInvariant(minIdPhaseTx))
                phrases.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour l'année 2014 (01/01 au 31/12).")
                phrases.Enqueue("Depuis 2011, nous vous proposons de vous envoyer ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous contacter au 01.02.03.04.05.")
                minIdPhaseTx += 1
            End If

            IPGOk = True
            ' Direct-debit paragraph for invoices not already paid by direct debit. The adhesion
            ' must match the organisme code and the holder's NumeroDetenteur, as in 2014.
            If Not fact.EstPrelevement Then
                'Contrôle si des prélèvements sont déjà actif pour le cheptel / IPG ; Si des prélèvmment existent, tout bon.
                Dim listePrelevemements = AdhesionPrelAutoCollection.Load(model.Tiers)
                If listePrelevemements IsNot Nothing OrElse listePrelevemements.Count > 0 Then
                    For Each adhPrelAuto As AdhesionPrelAuto In listePrelevemements
                        If adhPrelAuto.EstActif And adhPrelAuto.CodeOrganisme = model.CodeOrganisme And adhPrelAuto.NumeroDetenteur = model.NumeroTiers.NumeroDetenteur Then
                            IPGOk = False
                            Exit For
                        End If
                    Next
                End If
                If IPGOk Then
                    ' The new-payment-mode offer appears only for a net total including tax of 100
                    ' or more. The reply deadline is seven days before the payment limit.
                    If fact.Net.Ttc >= 100 Then
                        phrases.Enqueue(("{0}." & vbTab & "Un nouveau mode de paiement : le prélèvement automatique.").ToFormatInvariant(minIdPhaseTx))
                        phrases.Enqueue("Pour payer cette cotisation, nous vous proposons depuis 2010 de souscrire au prélèvement automatique et de bénéficier d'une remise de 3 % sur cette somme.")
                        phrases.Enqueue("Si vous êtes intéressé, vous pouvez nous contacter au 01.02.03.04.05 avant le {0}. Vous recevrez ensuite les documents nécessaires à la mise en place de ce prélèvement automatique.".ToFormatInvariant(fact.DateLimitePaiement.AddDays(-7).ToShortDateString))
                        minIdPhaseTx += 1
                    End If
                Else
                    phrases.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est encore possible !").ToFormatInvariant(minIdPhaseTx))
                    phrases.Enqueue("Vous avez souscrit au prélèvement automatique pour d'autres prestations de la Société Exemple.")
                    phrases.Enqueue("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous contacter au 01.02.03.04.05 avant le {0}.".ToFormatInvariant(fact.DateLimitePaiement.AddDays(-7).ToShortDateString))
                    minIdPhaseTx += 1
                End If
            End If

            ' The loop-tag paragraph is last and does not move the counter.
            If model.AvecFactBouclesN10 Or model.AvecFactBouclesR2Elec Then
                phrases.Enqueue(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2014.").ToFormatInvariant(minIdPhaseTx))
                phrases.Enqueue("Comme prévu, l'appel de cotisation 2015 comporte cette année la refacturation du surcoût des boucles éléctroniques que vous avez commandé en 2014.")
                phrases.Enqueue("Vous trouverez ci-joint une liste détaillant l'ensemble des boucles qui vous sont refacturées au titre de 2014.")
            End If

            ' The queue holds between three and twelve strings here, because the dashboard
            ' paragraph is always present. Slot 1 is therefore always the dashboard, and the
            ' remaining paragraphs fill slots 2 to 4 in order, with unused fields set to empty
            ' text.
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement1B", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement2B", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement3B", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement4Titre", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement4A", complement)
            complement = String.Empty
            If phrases.Count > 0 Then complement = phrases.Dequeue
            document.FormFieldSetValue("Complement4B", complement)

            ' Closing phrase by invoice type. No TelIPG field is written for this year.
            If model.TypeFacture = "F" Then
                document.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
            ElseIf model.TypeFacture = "P" Then
                document.FormFieldSetValue("Salutations", "Restant")
            End If

            ' Only drops the local reference to the document.
            document = Nothing

            Return True

        End Function

        ''' <summary>
        ''' After the base reset runs, the event is marked handled for every year and every edition
        ''' mode.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class

End Namespace
