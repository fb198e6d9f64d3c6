' Fills one Word letter per bovine contribution (Cotisation) for the 2016 to 2020 campaigns. The
' year given to the constructor drives three switches together: the Description label, the
' template file chosen in OnLoadingDocuments, and the WriteYYYY method that
' OnDocumentBeginWriteData calls. Each writer reads the contribution, its invoice, the herd, the
' previous year's UBE figures and the herd's subscriptions. It then sets named form fields and
' builds a right-hand column in a queue, which it pours into twelve fixed slots. A writer's
' Boolean result becomes e.Handled, and empty-document editions are cancelled before any writer
' runs.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Belterex.Core
Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.Facturation.Objets
Imports GallaTor.Office.Interop

Namespace Facturation.Editions.Documents.GaldeNia
	''' <summary>
	''' The class is sealed and Friend, so only this assembly can create it. The base class takes
	''' Cotisation as its data entity, which is why every write event carries a Cotisation in
	''' e.DataEntity and a WordDocument in e.Document.
	''' </summary>
	Friend NotInheritable Class Doc_Lettre_Cotis_Bovine_GaldeNia
		Inherits LordarenWordDocument(Of Cotisation)

		''' <summary>
		''' Campaign year, set once in the constructor and never reassigned. Every year switch in
		''' the class compares against it, so a year outside 2016 to 2020 gets the error label, no
		''' template choice and no writer call.
		''' </summary>
		Private ReadOnly _Annee As GallaTor.Objets.References.Annee

#Region "INIT"

		''' <summary>
		''' The number of copies goes straight to the base constructor. The year is stored only
		''' after the null check, so no later switch can meet Nothing.
		''' </summary>
		Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee)
			MyBase.New(nombreExemplaires)
			' The check runs after the base constructor has already run, so a null year fails with
			' ArgumentNullException naming annee, and the object is never used.
			If annee Is Nothing Then Throw New ArgumentNullException("annee")
			Me._Annee = annee
		End Sub

#End Region

#Region "COMPUTED"

		''' <summary>
		''' Label of this edition as the rest of the application displays it.
		''' </summary>
		Public Overrides ReadOnly Property Description() As String
			Get
				' Only the five supported years get the real title, with the year written through
				' Notation4Chiffres; for example, 2018 gives the title ending in 2018. Any other
				' year returns the fixed error marker, which makes an unsupported year visible
				' wherever the description is listed.
				Select Case Me._Annee
					Case 2016, 2017, 2018, 2019, 2020
						Return "Lettre - Appel Cotisation Bovine - Année {0}".ToFormatInvariant(Me._Annee.Notation4Chiffres)
					Case Else
						Return "!! ERROR !!"
				End Select
			End Get
		End Property

#End Region

#Region "LOADING"

		''' <summary>
		''' Chooses the Word template for the campaign. The base handler runs first, so a path set
		''' here replaces the one it left in e.ModeleFileName; a year with no branch keeps the base
		''' value. To add a campaign you need its .doc file under
		''' ModeleDirectory\Cotisation\&lt;year&gt;, a branch here, a case in Description and a
		''' writer branch in OnDocumentBeginWriteData.
		''' </summary>
		Protected Overrides Sub OnLoadingDocuments(ByVal e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
			If e Is Nothing Then Throw New ArgumentNullException("e")
			MyBase.OnLoadingDocuments(e)

			' Each path is ModeleDirectory plus the Cotisation folder, the year folder and a file
			' whose name ends with the same year. Only one branch can match, because the year is
			' fixed for the object.
			If Me._Annee = (2016) Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2016\COTIS_LANRANEX_Courrier Bovins 2016.doc"
			ElseIf Me._Annee = (2017) Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2017\COTIS_LANRANEX_Courrier Bovins 2017.doc"
			ElseIf Me._Annee = (2018) Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2018\COTIS_LANRANEX_Courrier Bovins 2018.doc"
			ElseIf Me._Annee = (2019) Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2019\COTIS_LANRANEX_Courrier Bovins 2019.doc"
			ElseIf Me._Annee = (2020) Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2020\COTIS_LANRANEX_Courrier Bovins 2020.doc"
			End If
		End Sub

#End Region

#Region "DOCUMENTS"

		''' <summary>
		''' Entry point for writing one letter. The base handler runs first, then the edition mode
		''' decides what happens. Blank-document editions are cancelled and marked handled, so no
		''' field is filled. Otherwise the campaign year picks a writer and its return value is
		''' stored in e.Handled. A writer returns False only when the UBE data cannot be loaded. A
		''' year without a branch leaves e.Handled as the base set it.
		''' </summary>
		Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			If e Is Nothing Then Throw New ArgumentNullException("e")
			MyBase.OnDocumentBeginWriteData(e)

			' DocumentsVides produces the template without data. Setting both Cancel and Handled
			' keeps any writer from running for that document.
			If e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.DocumentsVides Then
				e.Cancel = True
				e.Handled = True
			Else
				' Year dispatch. It mirrors the branches in OnLoadingDocuments, so the writer
				' always matches the template whose form fields it fills.
				If Me._Annee = (2016) Then
					e.Handled = Write2016(e)
				ElseIf Me._Annee = (2017) Then
					e.Handled = Write2017(e)
				ElseIf Me._Annee = (2018) Then
					e.Handled = Write2018(e)
				ElseIf Me._Annee = (2019) Then
					e.Handled = Write2019(e)
				ElseIf Me._Annee = (2020) Then
					e.Handled = Write2020(e)
				End If
			End If
		End Sub

		''' <summary>
		''' Fills every form field of the 2016 letter and returns True. It returns False, after
		''' showing a critical message, when the UBE data is missing. Herd activity figures refer to
		''' cotisation.Annee - 1 (2015 for this letter), which is why CalculUbe.Load and
		''' GetLastEditionLivreBovin both receive that year. Order matters: the header, address,
		''' call text, movement counts and discount text are written before the UBE check, so they
		''' are already in the document if the method returns False.
		''' </summary>
		Private Shared Function Write2016(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
			Dim cotisation As Cotisation = e.DataEntity
			Dim facture As Facture = cotisation.Facture
			Dim typeCotisation As TypeCotisation = cotisation.TypeCotisation
			' The UBE figures are loaded here but only tested for Nothing further down, after the
			' earlier fields are written. The herd identifier is built from the contribution's
			' third-party number.
			Dim cvo As CalculUbe = CalculUbe.Load(New IdentifiantCheptel(cotisation.NumeroTiers), cotisation.Annee - 1)
			Dim adresseFacture As GallaTor.Objets.Core.IAdresse = cotisation.Tiers.AdresseCourrier

			Dim numeroCheptel As String = facture.Tiers.FormattedNumeroTiers
			' CType throws InvalidCastException when the invoice's third party is not a Cheptel.
			' The letter therefore requires the invoice to be billed to a herd, since the Livre
			' Bovin history, subscriptions and herd info all come from this cast.
			Dim cheptel As Cheptel = CType(facture.Tiers, Cheptel)
			' Last Livre Bovin edition for the previous year, or Nothing. When one exists, it adds
			' an LB tag with its page count to the packing note and a numbered block to the right
			' column.
			Dim dernierEditionLivreBovin As HistoBelterexEdit = cheptel.EditionsBelterex.GetLastEditionLivreBovin(cotisation.Annee - 1, True)

			Dim objDoc As WordDocument = e.Document
			' Historical re-editions use the recorded edition date instead of the current time.
			' The printed date and the active-subscription lookup then both reflect the moment the
			' letter was first produced, so a re-edition matches the original.
			Dim dteEdition As DateTime = If(e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.DocumentHistorique, e.EditHistoView.DateHeureEdition, Date.Now)
			' Subscriptions active on dteEdition. The count decides both the Internet-info tag and
			' the contact line, and the same collection answers the pack check used for the
			' EstElev. tag.
			Dim aboActifs As AboNotifElecCollection = AboNotifElecCollection.LoadActif(cheptel, dteEdition)
			Dim actifEnregistrementElectronique As Boolean = aboActifs.Count > 0
			' Packing note for the InfoMiseSousPli field, made of up to four tags joined by " - ".
			' Each append adds the separator only when the text is already non-empty, so the note
			' never starts with a dash. Example: a bill, a 4-page 2015 Livre Bovin and no
			' subscription give "Env.Ret. - LB 2015 (pg: 4) - Info. Internet".
			Dim infoMiseSousPli As String = String.Empty
			' The first tag is assigned rather than appended, so when EstFacture is False the note
			' starts empty and the next tag becomes the first.
			If facture.EstFacture Then infoMiseSousPli = "Env.Ret."

			If dernierEditionLivreBovin IsNot Nothing Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "LB {0} (pg: {1})".ToFormatInvariant(cotisation.Annee - 1, dernierEditionLivreBovin.NombrePages)
			End If
			' Herds with no active subscription get the Internet-info tag. The same flag later
			' either clears InfoContactNotifElec or fills it with the invitation text.
			If Not actifEnregistrementElectronique Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "Info. Internet"
			End If
			Dim dteAnniversaireLivreBovins As DateTime = cheptel.InfoCheptel.DateAnniversaireLivreBovins
			' The EstElev. tag needs two things: the Livre Bovin anniversary date must be 31
			' December, and the herd must hold the pack that EstAbonneEstElevageBovinPackEssentiel
			' reports. Only the day and month are tested, so the year stored in the date never
			' matters.
			If dteAnniversaireLivreBovins.Day = 31 And dteAnniversaireLivreBovins.Month = 12 AndAlso aboActifs.EstAbonneEstElevageBovinPackEssentiel Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "EstElev."
			End If
			' Header fields: the packing note, the edition date in the current culture's short
			' date format, and the formatted herd number taken from the invoice's third party.
			objDoc.FormFieldSetValue("InfoMiseSousPli", infoMiseSousPli)
			objDoc.FormFieldSetValue("DtEdition", dteEdition.ToShortDateString())
			objDoc.FormFieldSetValue("Cheptel", numeroCheptel)

			' The recipient name, the address lines and the postal code with town all come from
			' the contribution's mailing address. ToPrintString turns the formatted address block
			' into the text placed in the form field.
			objDoc.FormFieldSetValue("NomEleveur", adresseFacture.Destinataire1)
			objDoc.FormFieldSetValue("Adresse", adresseFacture.AdresseSeuleFormatted.ToPrintString)
			objDoc.FormFieldSetValue("CPVille", adresseFacture.CodePostalCommune)

			Dim libelleAppelCotis As String = String.Empty
			' TypeFacture "F" gives a call for payment that quotes the invoice's payment deadline.
			' "P" gives a direct-debit notice that quotes the debit date from the billing request.
			' Any other code leaves the text empty, and the field is still written with that empty
			' string.
			If cotisation.TypeFacture = "F" Then
				libelleAppelCotis = "L’appel de cotisation bovine 2016, à régler avant le {0}, incluant :".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
			ElseIf cotisation.TypeFacture = "P" Then
				libelleAppelCotis = "L'avis de prélèvement de votre cotisation bovine 2016, dont la somme sera prélevée sur votre compte le {0} et composé des éléments suivants :".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
			End If
			objDoc.FormFieldSetValue("LibelleAppelCotis", libelleAppelCotis)

			' The reference year for the discount messages is the campaign minus one; for example,
			' campaign 2016 gives 2015. It is printed through Notation4Chiffres inside the texts
			' below.
			Dim anneRef As GallaTor.Objets.References.Annee = cotisation.Campagne - 1
			Dim infoRemise As String = String.Empty

			' Paper and electronic movement counts are printed as numbers. Their rates come from
			' ready-made label properties, so the percentages appear exactly as Cotisation formats
			' them.
			objDoc.FormFieldSetValue("NbPapier", cotisation.NombreMouvementPapier.ToNumberString)
			objDoc.FormFieldSetValue("NbElectronique", cotisation.NombreMouvementElectronique.ToNumberString)
			' The ignored-purchases line appears only when at least one movement was left out of
			' the rate. With zero, the field is explicitly set to an empty string.
			If cotisation.NombreMouvementIgnore > 0 Then
				objDoc.FormFieldSetValue("InfoNbIgnore", "+ {0} achats d’animaux étrangers ignorés dans le calcul du taux.".ToFormatInvariant(cotisation.NombreMouvementIgnore))
			Else
				objDoc.FormFieldSetValue("InfoNbIgnore", "")
			End If
			' These are the labels of the rates, not the raw values. The raw electronic rate,
			' TauxMouvementElectronique, drives the discount message below.
			objDoc.FormFieldSetValue("TxPapier", cotisation.LibelleTauxMouvementPapier)
			objDoc.FormFieldSetValue("TxElec", cotisation.LibelleTauxMouvementElectronique)

			' Discount message with three exclusive cases on the electronic notification rate. At
			' rate 0, the wording depends on whether the herd is registered for electronic
			' notification. Above 0 but below the threshold, the herd gets either an exceptional
			' discount or none, as AvecRemiseNotifElectronique says. At or above the threshold, it
			' gets the discount. The threshold is TauxMinRemiseNotifElectronique divided by 100,
			' so the rate is compared as a fraction: with a threshold of 80, a rate of 0.75 falls
			' in the middle case and 0.80 in the last.
			If cotisation.TauxMouvementElectronique = 0D Then
				infoRemise = If(cotisation.AdherantNotificationElectronique, _
								"Avec {0} de notifications saisies par internet en {2}, vous ne bénéficiez pas de la réduction de cotisation de {1:C2} HT par bovin.".ToFormat(cotisation.LibelleTauxMouvementElectronique, 0.08D, anneRef.Notation4Chiffres), _
								"N'étant pas inscrit à un service de déclaration par voie électronique en {1}, vous ne bénéficiez pas de la remise de {0:C2} HT par bovin.".ToFormat(0.08D, anneRef.Notation4Chiffres))
			ElseIf cotisation.TauxMouvementElectronique > 0D And CDbl(cotisation.TauxMouvementElectronique) < typeCotisation.TauxMinRemiseNotifElectronique / 100 Then
				' The exceptional discount total is NombreBovins times 0.08; for example, 50
				' bovines give 4.00. It is printed with the C2 currency format, while the refusal
				' text quotes the 0.08 per-bovine amount instead.
				infoRemise = If(cotisation.AvecRemiseNotifElectronique, _
								"Malgré seulement {0} de notifications saisies par internet en {2}, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormat(cotisation.LibelleTauxMouvementElectronique, cotisation.NombreBovins * 0.08D, anneRef.Notation4Chiffres), _
								"Avec {0} de notifications saisies par internet en {2}, vous ne bénéficiez pas de la réduction de cotisation de {1:C2} HT par bovin cette année.".ToFormat(cotisation.LibelleTauxMouvementElectronique, 0.08D, anneRef.Notation4Chiffres))
			ElseIf CDbl(cotisation.TauxMouvementElectronique) >= typeCotisation.TauxMinRemiseNotifElectronique / 100 Then
				' Same total as the exceptional case. Only the wording changes, because here the
				' rate itself reaches the threshold.
				infoRemise = "Avec {0} de notifications saisies par internet en {2}, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormat(cotisation.LibelleTauxMouvementElectronique, cotisation.NombreBovins * 0.08D, anneRef.Notation4Chiffres)
			End If
			objDoc.FormFieldSetValue("InfoRemise", infoRemise)

			' A herd with an active subscription gets an empty contact line. Any other herd gets
			' the invitation to get in touch about electronic notification.
			If actifEnregistrementElectronique Then
				objDoc.FormFieldSetValue("InfoContactNotifElec", "")
			Else
				objDoc.FormFieldSetValue("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.89 pour plus de renseignements.")
			End If

			' Missing UBE data stops the letter. The user sees a critical message naming the herd,
			' and the writer returns False, which OnDocumentBeginWriteData stores in e.Handled.
			' The UBE table, the right column and the closing phrase are then never written.
			If cvo Is Nothing Then
				UserMessage.MessageCritical("Erreur chargement C.V.O", "Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}.", numeroCheptel)
				Return False
			End If
			' Number of days in the UBE year, taken from its Annee. Each average is animal-days
			' divided by this count, shown with two decimals; for example, 7300 cow-days over a
			' 365-day year gives 20.00.
			Dim nbJourAnnee As Int32 = cvo.Annee.NombreJours
			objDoc.FormFieldSetValue("NbJVache", cvo.NombreJoursVache.ToNumberString)
			objDoc.FormFieldSetValue("NbJGenisse", cvo.NombreJoursGenisse.ToNumberString)
			objDoc.FormFieldSetValue("NbJMale", cvo.NombreJoursMale.ToNumberString)
			' CDbl forces floating-point division, so the averages keep their fractional part
			' before being rounded to two decimals for display.
			objDoc.FormFieldSetValue("MoyVache", (cvo.NombreJoursVache / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyGenisse", (cvo.NombreJoursGenisse / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyMale", (cvo.NombreJoursMale / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("UbeVache", cvo.UbeVache.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeAutre", cvo.UbeAutresBovins.ToNumberString(2))
			' The UBE total is the sum of the cow and other-bovine figures, with two decimals. The
			' day count is printed last, so the letter shows the divisor used for the averages.
			objDoc.FormFieldSetValue("UbeTotal", (cvo.UbeVache + cvo.UbeAutresBovins).ToNumberString(2))
			objDoc.FormFieldSetValue("CvoNbJours", nbJourAnnee.ToNumberString)

			' Variables pour la colonne de droite, liées à la CVO, la boucle électronique etc.
			Dim i As Int32 = 2
			' Right-column text is queued in blocks of exactly three strings: a numbered title,
			' then two paragraphs. The slots below take them in order as Titre, A and B for groups
			' 1 to 4, so keeping every block at three strings keeps each title in a title slot.
			' The counter i starts at 2 and rises after each numbered block, so a skipped block
			' leaves no gap in the numbering.
			Dim lDroite As New Queue(Of String)
			' In 2016 the IPG dashboard block is always queued first, so it is always numbered 2.
			' The number and the title text are joined by a tab.
			lDroite.Enqueue(("{0}." & vbTab & "Votre tableau de bord I.P.G pour l’année 2015.").ToFormatInvariant(i))
			lDroite.Enqueue("Ce document reprend les principaux critères qualité I.P.G calculés pour votre cheptel.")
			lDroite.Enqueue("Nous vous rappelons qu’une identification déficiente peut avoir des conséquences financières importantes dans le cadre de la conditionnalité des aides PAC, en cas de contrôle.")
			i += 1
			' Same condition as the LB packing tag, so the Livre Bovin block appears exactly when
			' the packing note mentions the book.
			If dernierEditionLivreBovin IsNot Nothing Then
				lDroite.Enqueue(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2015.").ToFormatInvariant(i))
				lDroite.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour l'année 2015 (01/01 au 31/12).")
				lDroite.Enqueue("Depuis 2011, nous vous proposons de vous envoyer ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous contacter au 01.23.45.67.89.")
				i += 1
			End If

			' permAdhPrelev stays True unless an active direct-debit adhesion exists with the same
			' organisation code and holder number as the contribution. Adhesions are loaded only
			' when the invoice is not already paid by direct debit, so in that case no payment
			' block is queued.
			Dim permAdhPrelev As Boolean = True
			If Not facture.EstPrelevement Then
				Dim col As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.Load(cotisation.Tiers)
				If col IsNot Nothing AndAlso col.Count > 0 Then
					' One matching adhesion is enough, so the loop exits on the first match. An
					' empty or Nothing collection leaves the flag True.
					For Each p As AdhesionPrelAuto In col
						If p.EstActif And p.CodeOrganisme = cotisation.CodeOrganisme And p.NumeroDetenteur = cotisation.NumeroTiers.NumeroDetenteur Then
							permAdhPrelev = False
							Exit For
						End If
					Next
				End If
				If permAdhPrelev Then
					' Without an adhesion, the offer to switch to direct debit appears only when
					' the net amount including tax is at least 50. For example, 49.99 gives no
					' block, and i is not advanced.
					If facture.Net.Ttc >= 50 Then
						lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est possible !").ToFormatInvariant(i))
						lDroite.Enqueue("Pour payer cette cotisation, nous vous proposons depuis 2010 de souscrire au prélèvement automatique et de bénéficier d'une remise de 3 % sur cette somme.")
						' The reply deadline printed is seven days before the invoice's payment
						' deadline, in the current culture's short date format.
						lDroite.Enqueue("Si vous êtes intéressé, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}. Vous recevrez ensuite les documents nécessaires à la mise en place de ce prélèvement automatique.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
						i += 1
					End If
				Else
					' When an adhesion already exists for other services, the block instead
					' invites adding this contribution to it. No amount threshold applies in this
					' case.
					lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est encore possible !").ToFormatInvariant(i))
					lDroite.Enqueue("Vous avez souscrit au prélèvement automatique pour d'autres prestations de la Maison Rurale Exemple.")
					lDroite.Enqueue("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
					i += 1
				End If
			End If


			' The electronic tag block is queued when either the N10 or the R2Elec tag-billing
			' flag is set. With all four blocks queued, the queue holds twelve strings, exactly
			' the number of slots below.
			If cotisation.AvecFactBouclesN10 Or cotisation.AvecFactBouclesR2Elec Then
				lDroite.Enqueue(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2015.").ToFormatInvariant(i))
				lDroite.Enqueue("Comme prévu, l'appel de cotisation 2016 comporte cette année la refacturation du surcoût des boucles éléctroniques que vous avez commandé en 2015.")
				lDroite.Enqueue("Vous trouverez ci-joint une liste détaillant l'ensemble des boucles qui vous sont refacturées au titre de 2015.")
			End If

			Dim texte As String = String.Empty
			' Drains the queue into the twelve slots. texte is reset to empty before each slot, so
			' once the queue runs out every remaining slot gets an empty string instead of
			' repeating the previous text. Example: with only the IPG and payment blocks, groups 1
			' and 2 are filled and groups 3 and 4 are blanked.
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1B", texte)

			' Group 2 continues where group 1 stopped. Because every block is three strings, it
			' holds whichever block was queued second, whatever its number.
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4B", texte)
			' The closing phrase matches the letter type: a waiting-for-payment phrase for "F" and
			' a shorter one for "P". Any other code leaves the Salutations field as the template
			' has it.
			If cotisation.TypeFacture = "F" Then objDoc.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
			If cotisation.TypeFacture = "P" Then objDoc.FormFieldSetValue("Salutations", "Restant")

			' This only drops the local reference. The document stays reachable through e.Document
			' for the calling code.
			objDoc = Nothing

			Return True
		End Function

		''' <summary>
		''' Follows the same sequence as Write2016 with every year moved on by one. The call text
		''' names 2017, while the dashboard, Livre Bovin and electronic tag titles name 2016. The
		''' return contract is the same: True once all fields are written, False when the UBE data
		''' is missing.
		''' </summary>
		Private Shared Function Write2017(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
			Dim cotisation As Cotisation = e.DataEntity
			Dim facture As Facture = cotisation.Facture
			Dim typeCotisation As TypeCotisation = cotisation.TypeCotisation
			' For this letter cotisation.Annee - 1 is 2016, the year whose UBE day counts fill the
			' table.
			Dim cvo As CalculUbe = CalculUbe.Load(New IdentifiantCheptel(cotisation.NumeroTiers), cotisation.Annee - 1)
			Dim adresseFacture As GallaTor.Objets.Core.IAdresse = cotisation.Tiers.AdresseCourrier

			Dim numeroCheptel As String = facture.Tiers.FormattedNumeroTiers
			Dim cheptel As Cheptel = CType(facture.Tiers, Cheptel)
			Dim dernierEditionLivreBovin As HistoBelterexEdit = cheptel.EditionsBelterex.GetLastEditionLivreBovin(cotisation.Annee - 1, True)

			Dim objDoc As WordDocument = e.Document
			' The edition date again follows the historical record when re-editing, so the
			' subscription count below matches the original printing.
			Dim dteEdition As DateTime = If(e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.DocumentHistorique, e.EditHistoView.DateHeureEdition, Date.Now)
			Dim aboActifs As AboNotifElecCollection = AboNotifElecCollection.LoadActif(cheptel, dteEdition)
			Dim actifEnregistrementElectronique As Boolean = aboActifs.Count > 0
			Dim infoMiseSousPli As String = String.Empty
			If facture.EstFacture Then infoMiseSousPli = "Env.Ret."

			If dernierEditionLivreBovin IsNot Nothing Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "LB {0} (pg: {1})".ToFormatInvariant(cotisation.Annee - 1, dernierEditionLivreBovin.NombrePages)
			End If
			If Not actifEnregistrementElectronique Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "Info. Internet"
			End If
			Dim dteAnniversaireLivreBovins As DateTime = cheptel.InfoCheptel.DateAnniversaireLivreBovins
			' As in 2016, the EstElev. tag needs a 31 December anniversary date and the pack
			' subscription. It is the last tag appended to the packing note.
			If dteAnniversaireLivreBovins.Day = 31 And dteAnniversaireLivreBovins.Month = 12 AndAlso aboActifs.EstAbonneEstElevageBovinPackEssentiel Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "EstElev."
			End If
			objDoc.FormFieldSetValue("InfoMiseSousPli", infoMiseSousPli)
			objDoc.FormFieldSetValue("DtEdition", dteEdition.ToShortDateString())
			objDoc.FormFieldSetValue("Cheptel", numeroCheptel)

			objDoc.FormFieldSetValue("NomEleveur", adresseFacture.Destinataire1)
			objDoc.FormFieldSetValue("Adresse", adresseFacture.AdresseSeuleFormatted.ToPrintString)
			objDoc.FormFieldSetValue("CPVille", adresseFacture.CodePostalCommune)

			Dim libelleAppelCotis As String = String.Empty
			If cotisation.TypeFacture = "F" Then
				libelleAppelCotis = "L’appel de cotisation bovine 2017, à régler avant le {0}, incluant :".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
			ElseIf cotisation.TypeFacture = "P" Then
				libelleAppelCotis = "L'avis de prélèvement de votre cotisation bovine 2017, dont la somme sera prélevée sur votre compte le {0} et composé des éléments suivants :".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
			End If
			objDoc.FormFieldSetValue("LibelleAppelCotis", libelleAppelCotis)

			' Same reference year rule: campaign 2017 gives 2016, the year named in the discount
			' messages below.
			Dim anneRef As GallaTor.Objets.References.Annee = cotisation.Campagne - 1
			Dim infoRemise As String = String.Empty

			objDoc.FormFieldSetValue("NbPapier", cotisation.NombreMouvementPapier.ToNumberString)
			objDoc.FormFieldSetValue("NbElectronique", cotisation.NombreMouvementElectronique.ToNumberString)
			If cotisation.NombreMouvementIgnore > 0 Then
				objDoc.FormFieldSetValue("InfoNbIgnore", "+ {0} achats d’animaux étrangers ignorés dans le calcul du taux.".ToFormatInvariant(cotisation.NombreMouvementIgnore))
			Else
				objDoc.FormFieldSetValue("InfoNbIgnore", "")
			End If
			objDoc.FormFieldSetValue("TxPapier", cotisation.LibelleTauxMouvementPapier)
			objDoc.FormFieldSetValue("TxElec", cotisation.LibelleTauxMouvementElectronique)

			' Same three-way split on the electronic rate against TauxMinRemiseNotifElectronique /
			' 100. The amounts use NombreBovins times 0.08 in the discount cases and the bare 0.08
			' per bovine in the refusal cases.
			If cotisation.TauxMouvementElectronique = 0D Then
				infoRemise = If(cotisation.AdherantNotificationElectronique, _
								"Avec {0} de notifications saisies par internet en {2}, vous ne bénéficiez pas de la réduction de cotisation de {1:C2} HT par bovin.".ToFormatInvariant(cotisation.LibelleTauxMouvementElectronique, 0.08D, anneRef.Notation4Chiffres), _
								"N'étant pas inscrit à un service de déclaration par voie électronique en {1}, vous ne bénéficiez pas de la remise de {0:C2} HT par bovin.".ToFormatInvariant(0.08D, anneRef.Notation4Chiffres))
			ElseIf cotisation.TauxMouvementElectronique > 0D And CDbl(cotisation.TauxMouvementElectronique) < typeCotisation.TauxMinRemiseNotifElectronique / 100 Then
				infoRemise = If(cotisation.AvecRemiseNotifElectronique, _
								"Malgré seulement {0} de notifications saisies par internet en {2}, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormatInvariant(cotisation.LibelleTauxMouvementElectronique, cotisation.NombreBovins * 0.08D, anneRef.Notation4Chiffres), _
								"Avec {0} de notifications saisies par internet en {2}, vous ne bénéficiez pas de la réduction de cotisation de {1:C2} HT par bovin cette année.".ToFormatInvariant(cotisation.LibelleTauxMouvementElectronique, 0.08D, anneRef.Notation4Chiffres))
			ElseIf CDbl(cotisation.TauxMouvementElectronique) >= typeCotisation.TauxMinRemiseNotifElectronique / 100 Then
				infoRemise = "Avec {0} de notifications saisies par internet en {2}, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormatInvariant(cotisation.LibelleTauxMouvementElectronique, cotisation.NombreBovins * 0.08D, anneRef.Notation4Chiffres)
			End If
			objDoc.FormFieldSetValue("InfoRemise", infoRemise)

			If actifEnregistrementElectronique Then
				objDoc.FormFieldSetValue("InfoContactNotifElec", "")
			Else
				objDoc.FormFieldSetValue("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.89 pour plus de renseignements.")
			End If

			' From here on nothing is written if the UBE data is missing, and the method returns
			' False for OnDocumentBeginWriteData to store.
			If cvo Is Nothing Then
				UserMessage.MessageCritical("Erreur chargement C.V.O", "Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}.", numeroCheptel)
				Return False
			End If
			Dim nbJourAnnee As Int32 = cvo.Annee.NombreJours
			objDoc.FormFieldSetValue("NbJVache", cvo.NombreJoursVache.ToNumberString)
			objDoc.FormFieldSetValue("NbJGenisse", cvo.NombreJoursGenisse.ToNumberString)
			objDoc.FormFieldSetValue("NbJMale", cvo.NombreJoursMale.ToNumberString)
			objDoc.FormFieldSetValue("MoyVache", (cvo.NombreJoursVache / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyGenisse", (cvo.NombreJoursGenisse / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyMale", (cvo.NombreJoursMale / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("UbeVache", cvo.UbeVache.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeAutre", cvo.UbeAutresBovins.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeTotal", (cvo.UbeVache + cvo.UbeAutresBovins).ToNumberString(2))
			objDoc.FormFieldSetValue("CvoNbJours", nbJourAnnee.ToNumberString)

			' Variables pour la colonne de droite, liées à la CVO, la boucle électronique etc.
			Dim i As Int32 = 2
			' In 2017 the IPG dashboard block is again unconditional and numbered 2; the Livre
			' Bovin and payment blocks follow in that order when their conditions hold.
			Dim lDroite As New Queue(Of String)
			lDroite.Enqueue(("{0}." & vbTab & "Votre tableau de bord I.P.G pour l’année 2016.").ToFormatInvariant(i))
			lDroite.Enqueue("Ce document reprend les principaux critères qualité I.P.G calculés pour votre cheptel.")
			lDroite.Enqueue("Nous vous rappelons qu’une identification déficiente peut avoir des conséquences financières importantes dans le cadre de la conditionnalité des aides PAC, en cas de contrôle.")
			i += 1
			If dernierEditionLivreBovin IsNot Nothing Then
				lDroite.Enqueue(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2016.").ToFormatInvariant(i))
				lDroite.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour l'année 2016 (01/01 au 31/12).")
				lDroite.Enqueue("Depuis 2011, nous vous proposons de vous envoyer ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous contacter au 01.23.45.67.89.")
				i += 1
			End If

			Dim permAdhPrelev As Boolean = True
			' Payment offers are built only for invoices that are not direct debits. The adhesion
			' lookup and the 50 threshold work as in the 2016 letter.
			If Not facture.EstPrelevement Then
				Dim col As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.Load(cotisation.Tiers)
				If col IsNot Nothing AndAlso col.Count > 0 Then
					For Each p As AdhesionPrelAuto In col
						If p.EstActif And p.CodeOrganisme = cotisation.CodeOrganisme And p.NumeroDetenteur = cotisation.NumeroTiers.NumeroDetenteur Then
							permAdhPrelev = False
							Exit For
						End If
					Next
				End If
				If permAdhPrelev Then
					If facture.Net.Ttc >= 50 Then
						lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est possible !").ToFormatInvariant(i))
						lDroite.Enqueue("Pour payer cette cotisation, nous vous proposons depuis 2010 de souscrire au prélèvement automatique et de bénéficier d'une remise de 3 % sur cette somme.")
						lDroite.Enqueue("Si vous êtes intéressé, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}. Vous recevrez ensuite les documents nécessaires à la mise en place de ce prélèvement automatique.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
						i += 1
					End If
				Else
					lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est encore possible !").ToFormatInvariant(i))
					lDroite.Enqueue("Vous avez souscrit au prélèvement automatique pour d'autres prestations de la Maison Rurale Exemple.")
					lDroite.Enqueue("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
					i += 1
				End If
			End If


			' The last block refers to tags ordered in 2016 and billed with the 2017 campaign.
			If cotisation.AvecFactBouclesN10 Or cotisation.AvecFactBouclesR2Elec Then
				lDroite.Enqueue(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2016.").ToFormatInvariant(i))
				lDroite.Enqueue("Comme prévu, l'appel de cotisation 2017 comporte cette année la refacturation du surcoût des boucles éléctroniques que vous avez commandées en 2016.")
				lDroite.Enqueue("Vous trouverez ci-joint une liste détaillant l'ensemble des boucles qui vous sont refacturées au titre de 2016.")
			End If

			' The twelve slots are filled in queue order, and empty strings go wherever the queue
			' has run out.
			Dim texte As String = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4B", texte)
			If cotisation.TypeFacture = "F" Then objDoc.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
			If cotisation.TypeFacture = "P" Then objDoc.FormFieldSetValue("Salutations", "Restant")

			objDoc = Nothing

			Return True
		End Function

		''' <summary>
		''' Same sequence as Write2017 for the 2018 campaign, with a shorter packing note. The
		''' EstElev. tag is gone, so the subscription collection is only counted and never kept. The
		''' Livre Bovin and payment texts drop their starting-year references.
		''' </summary>
		Private Shared Function Write2018(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
			Dim cotisation As Cotisation = e.DataEntity
			Dim facture As Facture = cotisation.Facture
			Dim typeCotisation As TypeCotisation = cotisation.TypeCotisation
			Dim cvo As CalculUbe = CalculUbe.Load(New IdentifiantCheptel(cotisation.NumeroTiers), cotisation.Annee - 1)
			Dim adresseFacture As GallaTor.Objets.Core.IAdresse = cotisation.Tiers.AdresseCourrier

			Dim numeroCheptel As String = facture.Tiers.FormattedNumeroTiers
			Dim cheptel As Cheptel = CType(facture.Tiers, Cheptel)
			Dim dernierEditionLivreBovin As HistoBelterexEdit = cheptel.EditionsBelterex.GetLastEditionLivreBovin(cotisation.Annee - 1, True)

			Dim objDoc As WordDocument = e.Document
			Dim dteEdition As DateTime = If(e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.DocumentHistorique, e.EditHistoView.DateHeureEdition, Date.Now)
			' Only the count matters in this writer: it decides the Internet-info handling of the
			' contact line. Unlike earlier years, no pack check follows.
			Dim actifEnregistrementElectronique As Boolean = AboNotifElecCollection.LoadActif(cheptel, dteEdition).Count > 0
			Dim infoMiseSousPli As String = String.Empty
			If facture.EstFacture Then infoMiseSousPli = "Env.Ret."

			' The packing note can hold only Env.Ret. and the LB tag here. For example, a bill
			' with a 3-page 2017 Livre Bovin gives "Env.Ret. - LB 2017 (pg: 3)".
			If dernierEditionLivreBovin IsNot Nothing Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "LB {0} (pg: {1})".ToFormatInvariant(cotisation.Annee - 1, dernierEditionLivreBovin.NombrePages)
			End If
			objDoc.FormFieldSetValue("InfoMiseSousPli", infoMiseSousPli)
			objDoc.FormFieldSetValue("DtEdition", dteEdition.ToShortDateString())
			objDoc.FormFieldSetValue("Cheptel", numeroCheptel)

			objDoc.FormFieldSetValue("NomEleveur", adresseFacture.Destinataire1)
			objDoc.FormFieldSetValue("Adresse", adresseFacture.AdresseSeuleFormatted.ToPrintString)
			objDoc.FormFieldSetValue("CPVille", adresseFacture.CodePostalCommune)

			Dim libelleAppelCotis As String = String.Empty
			If cotisation.TypeFacture = "F" Then
				libelleAppelCotis = "L’appel de cotisation bovine 2018, à régler avant le {0}, incluant :".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
			ElseIf cotisation.TypeFacture = "P" Then
				libelleAppelCotis = "L'avis de prélèvement de votre cotisation bovine 2018, dont la somme sera prélevée sur votre compte le {0} et composé des éléments suivants :".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
			End If
			objDoc.FormFieldSetValue("LibelleAppelCotis", libelleAppelCotis)

			Dim anneRef As GallaTor.Objets.References.Annee = cotisation.Campagne - 1
			Dim infoRemise As String = String.Empty

			objDoc.FormFieldSetValue("NbPapier", cotisation.NombreMouvementPapier.ToNumberString)
			objDoc.FormFieldSetValue("NbElectronique", cotisation.NombreMouvementElectronique.ToNumberString)
			If cotisation.NombreMouvementIgnore > 0 Then
				objDoc.FormFieldSetValue("InfoNbIgnore", "+ {0} achats d’animaux étrangers ignorés dans le calcul du taux.".ToFormatInvariant(cotisation.NombreMouvementIgnore))
			Else
				objDoc.FormFieldSetValue("InfoNbIgnore", "")
			End If
			objDoc.FormFieldSetValue("TxPapier", cotisation.LibelleTauxMouvementPapier)
			objDoc.FormFieldSetValue("TxElec", cotisation.LibelleTauxMouvementElectronique)

			' Discount message logic unchanged: rate 0, rate between 0 and the threshold, or at or
			' above the threshold, the threshold being TauxMinRemiseNotifElectronique / 100.
			If cotisation.TauxMouvementElectronique = 0D Then
				infoRemise = If(cotisation.AdherantNotificationElectronique, _
								"Avec {0} de notifications saisies par internet en {2}, vous ne bénéficiez pas de la réduction de cotisation de {1:C2} HT par bovin.".ToFormatInvariant(cotisation.LibelleTauxMouvementElectronique, 0.08D, anneRef.Notation4Chiffres), _
								"N'étant pas inscrit à un service de déclaration par voie électronique en {1}, vous ne bénéficiez pas de la remise de {0:C2} HT par bovin.".ToFormatInvariant(0.08D, anneRef.Notation4Chiffres))
			ElseIf cotisation.TauxMouvementElectronique > 0D And CDbl(cotisation.TauxMouvementElectronique) < typeCotisation.TauxMinRemiseNotifElectronique / 100 Then
				infoRemise = If(cotisation.AvecRemiseNotifElectronique, _
								"Malgré seulement {0} de notifications saisies par internet en {2}, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormatInvariant(cotisation.LibelleTauxMouvementElectronique, cotisation.NombreBovins * 0.08D, anneRef.Notation4Chiffres), _
								"Avec {0} de notifications saisies par internet en {2}, vous ne bénéficiez pas de la réduction de cotisation de {1:C2} HT par bovin cette année.".ToFormatInvariant(cotisation.LibelleTauxMouvementElectronique, 0.08D, anneRef.Notation4Chiffres))
			ElseIf CDbl(cotisation.TauxMouvementElectronique) >= typeCotisation.TauxMinRemiseNotifElectronique / 100 Then
				infoRemise = "Avec {0} de notifications saisies par internet en {2}, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année.".ToFormatInvariant(cotisation.LibelleTauxMouvementElectronique, cotisation.NombreBovins * 0.08D, anneRef.Notation4Chiffres)
			End If
			objDoc.FormFieldSetValue("InfoRemise", infoRemise)

			If actifEnregistrementElectronique Then
				objDoc.FormFieldSetValue("InfoContactNotifElec", "")
			Else
				objDoc.FormFieldSetValue("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.89 pour plus de renseignements.")
			End If

			' If the UBE load for 2017 found nothing, the letter stops here with a critical
			' message and False.
			If cvo Is Nothing Then
				UserMessage.MessageCritical("Erreur chargement C.V.O", "Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}.", numeroCheptel)
				Return False
			End If
			Dim nbJourAnnee As Int32 = cvo.Annee.NombreJours
			objDoc.FormFieldSetValue("NbJVache", cvo.NombreJoursVache.ToNumberString)
			objDoc.FormFieldSetValue("NbJGenisse", cvo.NombreJoursGenisse.ToNumberString)
			objDoc.FormFieldSetValue("NbJMale", cvo.NombreJoursMale.ToNumberString)
			objDoc.FormFieldSetValue("MoyVache", (cvo.NombreJoursVache / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyGenisse", (cvo.NombreJoursGenisse / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyMale", (cvo.NombreJoursMale / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("UbeVache", cvo.UbeVache.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeAutre", cvo.UbeAutresBovins.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeTotal", (cvo.UbeVache + cvo.UbeAutresBovins).ToNumberString(2))
			objDoc.FormFieldSetValue("CvoNbJours", nbJourAnnee.ToNumberString)

			' Variables pour la colonne de droite, liées à la CVO, la boucle électronique etc.
			Dim i As Int32 = 2
			Dim lDroite As New Queue(Of String)
			lDroite.Enqueue(("{0}." & vbTab & "Votre tableau de bord I.P.G pour l’année 2017.").ToFormatInvariant(i))
			lDroite.Enqueue("Ce document reprend les principaux critères qualité I.P.G calculés pour votre cheptel.")
			lDroite.Enqueue("Nous vous rappelons qu’une identification déficiente peut avoir des conséquences financières importantes dans le cadre de la conditionnalité des aides PAC, en cas de contrôle.")
			i += 1
			' Livre Bovin block for 2017, queued only when the last edition for that year exists.
			' Its third line offers other sending dates without citing a starting year.
			If dernierEditionLivreBovin IsNot Nothing Then
				lDroite.Enqueue(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2017.").ToFormatInvariant(i))
				lDroite.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour l'année 2017 (01/01 au 31/12).")
				' The wording changes but the block is still three strings, which keeps the slot
				' alignment below intact.
				lDroite.Enqueue("Nous vous proposons également de vous envoyer ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous contacter au 01.23.45.67.89.")
				i += 1
			End If

			Dim permAdhPrelev As Boolean = True
			If Not facture.EstPrelevement Then
				Dim col As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.Load(cotisation.Tiers)
				If col IsNot Nothing AndAlso col.Count > 0 Then
					For Each p As AdhesionPrelAuto In col
						If p.EstActif And p.CodeOrganisme = cotisation.CodeOrganisme And p.NumeroDetenteur = cotisation.NumeroTiers.NumeroDetenteur Then
							permAdhPrelev = False
							Exit For
						End If
					Next
				End If
				If permAdhPrelev Then
					If facture.Net.Ttc >= 50 Then
						lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est possible !").ToFormatInvariant(i))
						lDroite.Enqueue("Pour payer cette cotisation, nous vous proposons de souscrire au prélèvement automatique et de bénéficier d'une remise de 3 % sur cette somme.")
						lDroite.Enqueue("Si vous êtes intéressé, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}. Vous recevrez ensuite les documents nécessaires à la mise en place de ce prélèvement automatique.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
						i += 1
					End If
				Else
					lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est encore possible !").ToFormatInvariant(i))
					lDroite.Enqueue("Vous avez souscrit au prélèvement automatique pour d'autres prestations de la Maison Rurale Exemple.")
					lDroite.Enqueue("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
					i += 1
				End If
			End If


			' The tag refacturation block names 2017 orders billed in the 2018 campaign. As the
			' final block, it can take group 4 at most.
			If cotisation.AvecFactBouclesN10 Or cotisation.AvecFactBouclesR2Elec Then
				lDroite.Enqueue(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2017.").ToFormatInvariant(i))
				lDroite.Enqueue("Comme prévu, l'appel de cotisation 2018 comporte cette année la refacturation du surcoût des boucles éléctroniques que vous avez commandées en 2017.")
				lDroite.Enqueue("Vous trouverez ci-joint une liste détaillant l'ensemble des boucles qui vous sont refacturées au titre de 2017.")
			End If

			Dim texte As String = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4B", texte)
			If cotisation.TypeFacture = "F" Then objDoc.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
			If cotisation.TypeFacture = "P" Then objDoc.FormFieldSetValue("Salutations", "Restant")

			objDoc = Nothing

			Return True
		End Function

		''' <summary>
		''' 2019 writer. It drops the discount message entirely, so TypeCotisation is not read and
		''' InfoRemise is never set. The ignored-purchases line now says those purchases are left
		''' out of billing. The contact line invites declaring movements online. The right column
		''' keeps the IPG, Livre Bovin, payment and tag blocks.
		''' </summary>
		Private Shared Function Write2019(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
			Dim cotisation As Cotisation = e.DataEntity
			Dim facture As Facture = cotisation.Facture
			' UBE figures for 2018, the year before the 2019 campaign, loaded for the day-count
			' table.
			Dim cvo As CalculUbe = CalculUbe.Load(New IdentifiantCheptel(cotisation.NumeroTiers), cotisation.Annee - 1)
			Dim adresseFacture As GallaTor.Objets.Core.IAdresse = cotisation.Tiers.AdresseCourrier

			Dim numeroCheptel As String = facture.Tiers.FormattedNumeroTiers
			Dim cheptel As Cheptel = CType(facture.Tiers, Cheptel)
			Dim dernierEditionLivreBovin As HistoBelterexEdit = cheptel.EditionsBelterex.GetLastEditionLivreBovin(cotisation.Annee - 1, True)

			Dim objDoc As WordDocument = e.Document
			Dim dteEdition As DateTime = If(e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.DocumentHistorique, e.EditHistoView.DateHeureEdition, Date.Now)
			' As in 2018, only the number of active subscriptions at the edition date is used:
			' zero means the online-declaration invitation is printed.
			Dim actifEnregistrementElectronique As Boolean = AboNotifElecCollection.LoadActif(cheptel, dteEdition).Count > 0
			Dim infoMiseSousPli As String = String.Empty
			If facture.EstFacture Then infoMiseSousPli = "Env.Ret."

			If dernierEditionLivreBovin IsNot Nothing Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "LB {0} (pg: {1})".ToFormatInvariant(cotisation.Annee - 1, dernierEditionLivreBovin.NombrePages)
			End If
			objDoc.FormFieldSetValue("InfoMiseSousPli", infoMiseSousPli)
			objDoc.FormFieldSetValue("DtEdition", dteEdition.ToShortDateString())
			objDoc.FormFieldSetValue("Cheptel", numeroCheptel)

			objDoc.FormFieldSetValue("NomEleveur", adresseFacture.Destinataire1)
			objDoc.FormFieldSetValue("Adresse", adresseFacture.AdresseSeuleFormatted.ToPrintString)
			objDoc.FormFieldSetValue("CPVille", adresseFacture.CodePostalCommune)

			Dim libelleAppelCotis As String = String.Empty
			If cotisation.TypeFacture = "F" Then
				libelleAppelCotis = "L’appel de cotisation bovine 2019, à régler avant le {0}, incluant :".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
			ElseIf cotisation.TypeFacture = "P" Then
				libelleAppelCotis = "L'avis de prélèvement de votre cotisation bovine 2019, dont la somme sera prélevée sur votre compte le {0} et composé des éléments suivants :".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
			End If
			objDoc.FormFieldSetValue("LibelleAppelCotis", libelleAppelCotis)

			' Movement counts and rate labels are written as in earlier years, with no discount
			' text after them.
			objDoc.FormFieldSetValue("NbPapier", cotisation.NombreMouvementPapier.ToNumberString)
			objDoc.FormFieldSetValue("NbElectronique", cotisation.NombreMouvementElectronique.ToNumberString)
			If cotisation.NombreMouvementIgnore > 0 Then
				' Shown only for a positive ignored count. With zero, the field is set to an empty
				' string.
				objDoc.FormFieldSetValue("InfoNbIgnore", "+ {0} achats d’animaux étrangers non pris en compte dans la facturation.".ToFormatInvariant(cotisation.NombreMouvementIgnore))
			Else
				objDoc.FormFieldSetValue("InfoNbIgnore", "")
			End If
			objDoc.FormFieldSetValue("TxPapier", cotisation.LibelleTauxMouvementPapier)
			objDoc.FormFieldSetValue("TxElec", cotisation.LibelleTauxMouvementElectronique)

			' A herd with an active subscription gets an empty line. Any other herd is invited to
			' declare its movements online.
			If actifEnregistrementElectronique Then
				objDoc.FormFieldSetValue("InfoContactNotifElec", "")
			Else
				objDoc.FormFieldSetValue("InfoContactNotifElec", "Si vous souhaitez déclarer vos mouvements par internet, vous pouvez nous contacter au 01.23.45.67.89 pour plus de renseignements.")
			End If

			' Missing UBE data still returns False after the message, leaving the table and right
			' column unwritten.
			If cvo Is Nothing Then
				UserMessage.MessageCritical("Erreur chargement C.V.O", "Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}.", numeroCheptel)
				Return False
			End If
			Dim nbJourAnnee As Int32 = cvo.Annee.NombreJours
			objDoc.FormFieldSetValue("NbJVache", cvo.NombreJoursVache.ToNumberString)
			objDoc.FormFieldSetValue("NbJGenisse", cvo.NombreJoursGenisse.ToNumberString)
			objDoc.FormFieldSetValue("NbJMale", cvo.NombreJoursMale.ToNumberString)
			objDoc.FormFieldSetValue("MoyVache", (cvo.NombreJoursVache / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyGenisse", (cvo.NombreJoursGenisse / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyMale", (cvo.NombreJoursMale / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("UbeVache", cvo.UbeVache.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeAutre", cvo.UbeAutresBovins.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeTotal", (cvo.UbeVache + cvo.UbeAutresBovins).ToNumberString(2))
			objDoc.FormFieldSetValue("CvoNbJours", nbJourAnnee.ToNumberString)

			' Variables pour la colonne de droite, liées à la CVO, la boucle électronique etc.
			Dim i As Int32 = 2
			Dim lDroite As New Queue(Of String)
			lDroite.Enqueue(("{0}." & vbTab & "Votre tableau de bord I.P.G pour l’année 2018.").ToFormatInvariant(i))
			lDroite.Enqueue("Ce document reprend les principaux critères qualité I.P.G calculés pour votre cheptel.")
			lDroite.Enqueue("Nous vous rappelons qu’une identification déficiente peut avoir des conséquences financières importantes dans le cadre de la conditionnalité des aides PAC, en cas de contrôle.")
			i += 1
			' Livre Bovin block for 2018. With the dashboard block already numbered 2, this one is
			' numbered 3 when present.
			If dernierEditionLivreBovin IsNot Nothing Then
				lDroite.Enqueue(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2018.").ToFormatInvariant(i))
				lDroite.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour l'année 2018 (01/01 au 31/12).")
				lDroite.Enqueue("Nous vous proposons également de vous envoyer ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous contacter au 01.23.45.67.89.")
				i += 1
			End If

			Dim permAdhPrelev As Boolean = True
			If Not facture.EstPrelevement Then
				Dim col As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.Load(cotisation.Tiers)
				If col IsNot Nothing AndAlso col.Count > 0 Then
					For Each p As AdhesionPrelAuto In col
						If p.EstActif And p.CodeOrganisme = cotisation.CodeOrganisme And p.NumeroDetenteur = cotisation.NumeroTiers.NumeroDetenteur Then
							permAdhPrelev = False
							Exit For
						End If
					Next
				End If
				If permAdhPrelev Then
					If facture.Net.Ttc >= 50 Then
						lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est possible !").ToFormatInvariant(i))
						' In this year the direct-debit offer still mentions the 3 % reduction,
						' and it appears only for a net amount of at least 50 with no adhesion
						' found.
						lDroite.Enqueue("Pour payer cette cotisation, nous vous proposons de souscrire au prélèvement automatique et de bénéficier d'une remise de 3 % sur cette somme.")
						lDroite.Enqueue("Si vous êtes intéressé, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}. Vous recevrez ensuite les documents nécessaires à la mise en place de ce prélèvement automatique.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
						i += 1
					End If
				Else
					lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est encore possible !").ToFormatInvariant(i))
					lDroite.Enqueue("Vous avez souscrit au prélèvement automatique pour d'autres prestations de la Maison Rurale Exemple.")
					lDroite.Enqueue("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
					i += 1
				End If
			End If


			' The tag block names 2018 orders billed in the 2019 campaign and closes the queue.
			If cotisation.AvecFactBouclesN10 Or cotisation.AvecFactBouclesR2Elec Then
				lDroite.Enqueue(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2018.").ToFormatInvariant(i))
				lDroite.Enqueue("L'appel de cotisation 2019 comporte également la refacturation du surcoût des boucles éléctroniques que vous avez commandées en 2018.")
				lDroite.Enqueue("Vous trouverez ci-joint une liste détaillant l'ensemble des boucles qui vous sont refacturées au titre de 2018.")
			End If

			' Same twelve-slot drain: each slot takes the next queued string or an empty string.
			Dim texte As String = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4B", texte)
			If cotisation.TypeFacture = "F" Then objDoc.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
			If cotisation.TypeFacture = "P" Then objDoc.FormFieldSetValue("Salutations", "Restant")

			objDoc = Nothing

			Return True
		End Function

		''' <summary>
		''' 2020 writer, built like Write2019 but with no IPG dashboard block. The right column
		''' therefore starts with the Livre Bovin block when it exists, and the payment texts no
		''' longer mention a percentage reduction. At most three blocks, nine strings, are queued,
		''' so group 4 is always set to empty strings.
		''' </summary>
		Private Shared Function Write2020(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean
			Dim cotisation As Cotisation = e.DataEntity
			Dim facture As Facture = cotisation.Facture
			' UBE figures for 2019, the year before the 2020 campaign.
			Dim cvo As CalculUbe = CalculUbe.Load(New IdentifiantCheptel(cotisation.NumeroTiers), cotisation.Annee - 1)
			Dim adresseFacture As GallaTor.Objets.Core.IAdresse = cotisation.Tiers.AdresseCourrier

			Dim numeroCheptel As String = facture.Tiers.FormattedNumeroTiers
			Dim cheptel As Cheptel = CType(facture.Tiers, Cheptel)
			Dim dernierEditionLivreBovin As HistoBelterexEdit = cheptel.EditionsBelterex.GetLastEditionLivreBovin(cotisation.Annee - 1, True)

			Dim objDoc As WordDocument = e.Document
			Dim dteEdition As DateTime = If(e.ModeEdition = GallaTor.Objets.Editions.ModeEditionDocument.DocumentHistorique, e.EditHistoView.DateHeureEdition, Date.Now)
			' The active-subscription count at the edition date only decides the contact line in
			' this writer.
			Dim actifEnregistrementElectronique As Boolean = AboNotifElecCollection.LoadActif(cheptel, dteEdition).Count > 0
			Dim infoMiseSousPli As String = String.Empty
			If facture.EstFacture Then infoMiseSousPli = "Env.Ret."

			If dernierEditionLivreBovin IsNot Nothing Then
				If Not String.IsNullOrEmpty(infoMiseSousPli) Then
					infoMiseSousPli &= " - "
				End If
				infoMiseSousPli &= "LB {0} (pg: {1})".ToFormatInvariant(cotisation.Annee - 1, dernierEditionLivreBovin.NombrePages)
			End If
			objDoc.FormFieldSetValue("InfoMiseSousPli", infoMiseSousPli)
			objDoc.FormFieldSetValue("DtEdition", dteEdition.ToShortDateString())
			objDoc.FormFieldSetValue("Cheptel", numeroCheptel)

			objDoc.FormFieldSetValue("NomEleveur", adresseFacture.Destinataire1)
			objDoc.FormFieldSetValue("Adresse", adresseFacture.AdresseSeuleFormatted.ToPrintString)
			objDoc.FormFieldSetValue("CPVille", adresseFacture.CodePostalCommune)

			Dim libelleAppelCotis As String = String.Empty
			If cotisation.TypeFacture = "F" Then
				libelleAppelCotis = "L’appel de cotisation bovine 2020, à régler avant le {0}, incluant :".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
			ElseIf cotisation.TypeFacture = "P" Then
				libelleAppelCotis = "L'avis de prélèvement de votre cotisation bovine 2020, dont la somme sera prélevée sur votre compte le {0} et composé des éléments suivants :".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
			End If
			objDoc.FormFieldSetValue("LibelleAppelCotis", libelleAppelCotis)

			' Counts and rate labels as in 2019; no discount message is built for this campaign
			' either.
			objDoc.FormFieldSetValue("NbPapier", cotisation.NombreMouvementPapier.ToNumberString)
			objDoc.FormFieldSetValue("NbElectronique", cotisation.NombreMouvementElectronique.ToNumberString)
			If cotisation.NombreMouvementIgnore > 0 Then
				objDoc.FormFieldSetValue("InfoNbIgnore", "+ {0} achats d’animaux étrangers non pris en compte dans la facturation.".ToFormatInvariant(cotisation.NombreMouvementIgnore))
			Else
				objDoc.FormFieldSetValue("InfoNbIgnore", "")
			End If
			objDoc.FormFieldSetValue("TxPapier", cotisation.LibelleTauxMouvementPapier)
			objDoc.FormFieldSetValue("TxElec", cotisation.LibelleTauxMouvementElectronique)

			' Same rule as 2019: a subscribed herd gets an empty line, and others get the
			' online-declaration invitation.
			If actifEnregistrementElectronique Then
				objDoc.FormFieldSetValue("InfoContactNotifElec", "")
			Else
				objDoc.FormFieldSetValue("InfoContactNotifElec", "Si vous souhaitez déclarer vos mouvements par internet, vous pouvez nous contacter au 01.23.45.67.89 pour plus de renseignements.")
			End If

			' Without UBE data the method shows the critical message and returns False before any
			' right-column slot is touched.
			If cvo Is Nothing Then
				UserMessage.MessageCritical("Erreur chargement C.V.O", "Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}.", numeroCheptel)
				Return False
			End If
			Dim nbJourAnnee As Int32 = cvo.Annee.NombreJours
			objDoc.FormFieldSetValue("NbJVache", cvo.NombreJoursVache.ToNumberString)
			objDoc.FormFieldSetValue("NbJGenisse", cvo.NombreJoursGenisse.ToNumberString)
			objDoc.FormFieldSetValue("NbJMale", cvo.NombreJoursMale.ToNumberString)
			objDoc.FormFieldSetValue("MoyVache", (cvo.NombreJoursVache / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyGenisse", (cvo.NombreJoursGenisse / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("MoyMale", (cvo.NombreJoursMale / CDbl(nbJourAnnee)).ToNumberString(2))
			objDoc.FormFieldSetValue("UbeVache", cvo.UbeVache.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeAutre", cvo.UbeAutresBovins.ToNumberString(2))
			objDoc.FormFieldSetValue("UbeTotal", (cvo.UbeVache + cvo.UbeAutresBovins).ToNumberString(2))
			objDoc.FormFieldSetValue("CvoNbJours", nbJourAnnee.ToNumberString)

			' Variables pour la colonne de droite, liées à la CVO, la boucle électronique etc.
			Dim i As Int32 = 2
			' Since the dashboard block is gone, i is still 2 when the first block is queued, so
			' whichever block comes first is numbered 2.
			Dim lDroite As New Queue(Of String)
			' Livre Bovin block for 2019, present only when that year's edition exists; it is the
			' only block that can precede the payment block.
			If dernierEditionLivreBovin IsNot Nothing Then
				lDroite.Enqueue(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2019.").ToFormatInvariant(i))
				lDroite.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour l'année 2019 (01/01 au 31/12).")
				lDroite.Enqueue("Nous vous proposons également de vous envoyer ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous contacter au 01.23.45.67.89.")
				i += 1
			End If

			Dim permAdhPrelev As Boolean = True
			If Not facture.EstPrelevement Then
				Dim col As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.Load(cotisation.Tiers)
				If col IsNot Nothing AndAlso col.Count > 0 Then
					For Each p As AdhesionPrelAuto In col
						If p.EstActif And p.CodeOrganisme = cotisation.CodeOrganisme And p.NumeroDetenteur = cotisation.NumeroTiers.NumeroDetenteur Then
							permAdhPrelev = False
							Exit For
						End If
					Next
				End If
				If permAdhPrelev Then
					' Offer shown for a net amount including tax of at least 50 when no matching
					' active adhesion was found.
					If facture.Net.Ttc >= 50 Then
						lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est possible !").ToFormatInvariant(i))
						' The paragraph offers direct debit without any reduction figure.
						lDroite.Enqueue("Pour payer cette cotisation, nous vous proposons de souscrire au prélèvement automatique.")
						lDroite.Enqueue("Si vous êtes intéressé, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}. Vous recevrez ensuite les documents nécessaires à la mise en place de ce prélèvement automatique.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
						i += 1
					End If
				Else
					lDroite.Enqueue(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est encore possible !").ToFormatInvariant(i))
					lDroite.Enqueue("Vous avez souscrit au prélèvement automatique pour d'autres prestations de la Maison Rurale Exemple.")
					' The existing-adhesion variant also omits the reduction. Its deadline is
					' still seven days before the payment deadline.
					lDroite.Enqueue("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation de prélèvement, vous pouvez nous contacter au 01.23.45.67.89 avant le {0}.".ToFormatInvariant(facture.DateLimitePaiement.AddDays(-7).ToShortDateString))
					i += 1
				End If
			End If


			' The tag block names 2019 orders billed in the 2020 campaign. Queued after at most
			' two other blocks, it lands no later than group 3.
			If cotisation.AvecFactBouclesN10 Or cotisation.AvecFactBouclesR2Elec Then
				lDroite.Enqueue(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2019.").ToFormatInvariant(i))
				lDroite.Enqueue("L'appel de cotisation 2020 comporte également la refacturation du surcoût des boucles éléctroniques que vous avez commandées en 2019.")
				lDroite.Enqueue("Vous trouverez ci-joint une liste détaillant l'ensemble des boucles qui vous sont refacturées au titre de 2019.")
			End If

			' The drain is unchanged, so slots beyond the queued strings, including all of group 4
			' in this year, receive empty strings.
			Dim texte As String = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement1B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement2B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement3B", texte)

			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4Titre", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4A", texte)
			texte = String.Empty
			If lDroite.Count > 0 Then texte = lDroite.Dequeue
			objDoc.FormFieldSetValue("Complement4B", texte)
			If cotisation.TypeFacture = "F" Then objDoc.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
			If cotisation.TypeFacture = "P" Then objDoc.FormFieldSetValue("Salutations", "Restant")

			objDoc = Nothing

			Return True
		End Function

		''' <summary>
		''' Runs the base reset, then marks the event handled. No field is reset by this method
		''' itself, for any campaign year.
		''' </summary>
		Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			MyBase.OnDocumentResetWrittenData(e)
			e.Handled = True
		End Sub

#End Region

	End Class
End Namespace
