Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Objets

Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions
Imports System.Linq

Namespace Editions.Documents.Quarelia

	''' <summary>
	''' Fills one Word cover letter per Cotisation. The year picks both the template and the write
	''' routine. 2009 also needs a template variant, and any letter not matching that variant is
	''' cancelled.
	''' </summary>
	Friend NotInheritable Class Doc_Lettre_Cotis_Bovine_Quarelia
		Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Cotisation)

		''' <summary>
		''' Leaves the variant unset. Only the 2009 paths read the variant.
		''' </summary>
		Public Sub New( _
			ByVal nombreExemplaires As Integer, _
			ByVal annee As References.Annee)

			' Delegates to the three-argument constructor, so the ArgumentNullException on a
			' missing year applies here as well. The variant passed is Nothing, and every 2009
			' decision in this class compares it against the four Modele values.
			Me.New(nombreExemplaires, annee, Nothing)
		End Sub

		Public Sub New( _
			ByVal nombreExemplaires As Integer, _
			ByVal annee As References.Annee, _
			ByVal numModele As NumeroModeleDocument)

			' Visual Basic requires the base constructor call to be the first statement. The base
			' object is therefore built before the year is checked, and a Nothing year throws only
			' afterwards.
			MyBase.New(nombreExemplaires)

			' The template, the description and the write routine all depend on the year.
			If (annee Is Nothing) Then Throw New ArgumentNullException("annee")

			' Both fields are ReadOnly and are assigned only here. The year and variant stay fixed
			' for the instance's lifetime, so a run for another year or another 2009 variant needs
			' a new instance.
			Me._Annee = annee
			Me._NumModele = numModele
		End Sub

#Region "Private Variables"

		''' <summary>
		''' Every member compares this value directly with Integer literals, using =, &gt;= and
		''' &lt;= and Select Case. The class depends on References.Annee supporting those
		''' comparisons against plain year numbers.
		''' </summary>
		Private ReadOnly _Annee As References.Annee
		''' <summary>
		''' This field is read only on the 2009 paths: Description, OnLoadingDocuments and
		''' Write2009. For 2010 to 2013 its value has no effect.
		''' </summary>
		Private ReadOnly _NumModele As NumeroModeleDocument

#End Region '/Private Variables

#Region "Properties"
		''' <summary>
		''' The 2009 text depends on the variant, 2010–2013 share one text, and any other year gives
		''' the error string.
		''' </summary>
		Public Overrides ReadOnly Property Description() As String
			Get
				' The label is formatted from the year's Notation4Chiffres. With 2009 and Modele3
				' the result is "68 - Lettre - Appel Cotisation Bovine - Année 2009". The 67 or 68
				' prefix matches the department number in the file name of the template chosen for
				' that variant.
				If (Me._Annee = 2009) Then
					If (Me._NumModele = NumeroModeleDocument.Modele1) Then
						Return _
							("67 - Lettre - Appel Cotisation Bovine - Année {0} (Avec remise N98)" _
								).ToFormatInvariant(Me._Annee.Notation4Chiffres)

					ElseIf (Me._NumModele = NumeroModeleDocument.Modele2) Then
						Return _
							("67 - Lettre - Appel Cotisation Bovine - Année {0} (Sans remise N98)" _
								).ToFormatInvariant(Me._Annee.Notation4Chiffres)

					ElseIf (Me._NumModele = NumeroModeleDocument.Modele3) Then
						Return _
							("68 - Lettre - Appel Cotisation Bovine - Année {0}" _
								).ToFormatInvariant(Me._Annee.Notation4Chiffres)

					ElseIf (Me._NumModele = NumeroModeleDocument.Modele4) Then
						Return _
							("68 - Lettre - Appel Cotisation Bovine - Année {0} (Spécial Veaux de boucherie)" _
								).ToFormatInvariant(Me._Annee.Notation4Chiffres)

					Else
						Return "!! ERROR !!"
					End If

				ElseIf (Me._Annee >= 2010 And Me._Annee <= 2013) Then
					Return _
						("Lettre - Appel Cotisation Bovine - Année {0}" _
							).ToFormatInvariant(Me._Annee.Notation4Chiffres)

				Else
					Return "!! ERROR !!"
				End If
			End Get
		End Property
#End Region '/Properties

#Region "Overrides"

		''' <summary>
		''' Runs before any data is written and only chooses the template file. The path is
		''' ModeleDirectory followed by a fixed relative part that starts with a backslash, so a
		''' ModeleDirectory ending in a separator would give a doubled backslash.
		''' </summary>
		Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)

			If (e Is Nothing) Then Throw New ArgumentNullException("e")

			' Templates sit under ModeleDirectory\Cotisation\<year>\. For a year outside
			' 2009–2013, or for 2009 without one of the four variants, ModeleFileName is not set
			' here.
			If (Me._Annee = 2009) Then
				' The four 2009 templates pair one-to-one with the four slices that Write2009
				' keeps. Modele1 and Modele2 are the two DalteRio files, with and without the N98
				' discount. Modele3 and Modele4 are the two 68 files, standard and the veal-calf
				' edition.
				If (Me._NumModele = NumeroModeleDocument.Modele1) Then
					e.ModeleFileName = MyBase.ModeleDirectory _
						 & "\Cotisation\2009\" _
						 & "COTIS_DALROLOR_67_Courrier 2009.doc"

				ElseIf (Me._NumModele = NumeroModeleDocument.Modele2) Then
					e.ModeleFileName = MyBase.ModeleDirectory _
						 & "\Cotisation\2009\" _
						 & "COTIS_DALROLOR_67_Courrier 2009 sans remise N98.doc"

				ElseIf (Me._NumModele = NumeroModeleDocument.Modele3) Then
					e.ModeleFileName = MyBase.ModeleDirectory _
						 & "\Cotisation\2009\" _
						 & "COTIS_DALROLOR_68_Courrier 2009.doc"

				ElseIf (Me._NumModele = NumeroModeleDocument.Modele4) Then
					e.ModeleFileName = MyBase.ModeleDirectory _
						 & "\Cotisation\2009\" _
						 & "COTIS_DALROLOR_68_Courrier 2009 - Veaux boucherie.doc"
				End If

			Else
				' Each year from 2010 to 2013 has exactly one template, and the variant is not
				' consulted. 2012 and 2013 switch to the "Courrier Bovins" file name.
				If (Me._Annee = 2010) Then
					e.ModeleFileName = MyBase.ModeleDirectory _
					 & "\Cotisation\2010\" _
					 & "COTIS_DALROLOR_Courrier 2010.doc"

				ElseIf (Me._Annee = 2011) Then
					e.ModeleFileName = MyBase.ModeleDirectory _
					 & "\Cotisation\2011\" _
					 & "COTIS_DALROLOR_Courrier 2011.doc"

				ElseIf (Me._Annee = 2012) Then
					e.ModeleFileName = MyBase.ModeleDirectory _
					 & "\Cotisation\2012\" _
					 & "COTIS_DALROLOR_Courrier Bovins 2012.doc"

				ElseIf (Me._Annee = 2013) Then
					e.ModeleFileName = MyBase.ModeleDirectory _
					 & "\Cotisation\2013\" _
					 & "COTIS_DALROLOR_Courrier Bovins 2013.doc"
				End If
			End If
		End Sub

		''' <summary>
		''' Called once per Cotisation before its fields are filled. The year selects the write
		''' routine, and that routine fills the Word form fields of e.Document directly. Cancel and
		''' Handled on e are how this method reports back to the base class.
		''' </summary>
		Protected Overrides Sub OnDocumentBeginWriteData( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

			MyBase.OnDocumentBeginWriteData(e)

			' The base handler has already run with e at this point. The check only guards this
			' class's own use of e below.
			If (e Is Nothing) Then Throw New ArgumentNullException("e")

			' In NRPA mode no letter is written: the entity is both cancelled and handled before
			' any field is touched.
			If (e.ModeEdition = ModeEditionDocument.NRPA) Then
				e.Cancel = True
				e.Handled = True
				Return
			End If

			' 2009 and 2010 always report the letter as handled. From 2011 on, Handled is False
			' when the UBE data could not be loaded. Years outside 2009–2013 leave Handled as the
			' base call set it.
			Select Case Me._Annee
				' Write2009 may already have set e.Cancel for a cotisation outside the chosen
				' variant. Handled is still set to True afterwards, so a cancelled 2009 letter is
				' also reported as handled.
				Case 2009
					Write2009(e)
					e.Handled = True
				Case 2010
					Write2010(e)
					e.Handled = True
				Case 2011
					' Write2011, Write2012 and Write2013 return False when the UBE figures cannot
					' be loaded. The fields they wrote before that check remain in the document.
					e.Handled = Write2011(e)
				Case 2012
					e.Handled = Write2012(e)
				Case 2013
					e.Handled = Write2013(e)
			End Select
		End Sub

		''' <summary>
		''' This class clears no fields on reset. It lets the base handler run, then reports the
		''' reset as handled for every year and variant.
		''' </summary>
		Protected Overrides Sub OnDocumentResetWrittenData( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

			MyBase.OnDocumentResetWrittenData(e)
			e.Handled = True
		End Sub


		''' <summary>
		''' Each 2009 variant covers one slice of cotisations. DalteRio with N98 reimbursement uses
		''' Modele1 and DalteRio without it uses Modele2. Other departments with a bovine count use
		''' Modele3, and those without one use Modele4. A cotisation outside the chosen variant gets
		''' e.Cancel, so producing every 2009 letter takes one run per variant.
		''' </summary>
		Private Sub Write2009( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

			' All three locals are read before the variant test. cotis.Facture, cotis.Tiers and
			' the invoice's Tiers must therefore be present even for a cotisation that will be
			' cancelled, or a NullReferenceException comes before the cancel decision.
			Dim cotis As Cotisation = e.DataEntity
			Dim appel As Facture = cotis.Facture
			' The binary If returns the mailing address when AdresseCourrier is set. Only when it
			' is Nothing is the Tiers itself cast to IAdresse, and that DirectCast throws
			' InvalidCastException if the Tiers does not implement the interface.
			Dim adresse As GallaTor.Objets.Core.IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, GallaTor.Objets.Core.IAdresse))

			' The cheptel number printed on the letter comes from the invoice's Tiers, formatted
			' by FormattedNumeroTiers, not from the cotisation's own NumeroTiers.
			Dim debutFacture As String = appel.Tiers.FormattedNumeroTiers

			' Any department other than DalteRio falls into the Haut-Rhin branch.
			If (cotis.NumeroTiers.ToDepartement() = References.Departement._67_DalteRio) Then
				'--> DalteRio
				If (cotis.AvecRemboursementN98) Then
					' Example: a DalteRio cotisation with N98 reimbursement is written in a
					' Modele1 run. The same cotisation is cancelled in a Modele2, Modele3 or
					' Modele4 run.
					If (Me._NumModele = NumeroModeleDocument.Modele1) Then
						GoTo CONTINUE_WRITE
					Else
						GoTo CANCEL_WRITE
					End If
				Else
					If (Me._NumModele = NumeroModeleDocument.Modele2) Then
						GoTo CONTINUE_WRITE
					Else
						GoTo CANCEL_WRITE
					End If
				End If

			Else
				'--> Haut-Rhin
				If (cotis.AvecNombreBovins()) Then
					If (Me._NumModele = NumeroModeleDocument.Modele3) Then
						GoTo CONTINUE_WRITE
					Else
						GoTo CANCEL_WRITE
					End If
				Else
					If (Me._NumModele = NumeroModeleDocument.Modele4) Then
						GoTo CONTINUE_WRITE
					Else
						GoTo CANCEL_WRITE
					End If
				End If
			End If

' Reached only by a GoTo from a matching variant. The 2009 template receives just the edition
' date, cheptel number, address block and payment limit, with no rate, UBE or complement fields.
CONTINUE_WRITE:
			With e.Document

				' In NRPA mode the edition date comes from EditHistoView.DateHeureEdition;
				' otherwise the current date is used. Both are turned into text with
				' ToShortDateString, so the layout follows the current culture.
				If (e.ModeEdition = ModeEditionDocument.NRPA) Then
					.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
				Else
					.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString())
				End If
				.FormFieldSetValue("Cheptel", debutFacture)

				.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				' AdresseSeuleFormatted is converted with ToPrintString before it goes into the
				' single Adresse field. The postal code and commune go into their own CPVille
				' field.
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString())
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)

				' Only the 2009 letter prints the payment limit as a separate field. Later years
				' place the date inside the LibelleAppelCotis heading instead.
				.FormFieldSetValue("DtLimite", appel.DateLimitePaiement.ToShortDateString())
			End With

			' Keeps the matched path from falling through into CANCEL_WRITE.
			Return
' Reached only by a GoTo from a non-matching branch. No form field is written for the cancelled
' cotisation; only the Cancel flag is set.
CANCEL_WRITE:
			e.Cancel = True
		End Sub

		''' <summary>
		''' Has no UBE figures, so the 2010 letter is always written in full.
		''' </summary>
		Private Shared Sub Write2010( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

			' Shared, because it never reads the year or the variant fields. The texts below name
			' 2010 and 2009 as fixed words, so this routine is meant only for 2010 cotisations,
			' and OnDocumentBeginWriteData calls it only for that year.
			Dim cotis As Cotisation = e.DataEntity
			Dim appel As Facture = cotis.Facture
			Dim adresse As GallaTor.Objets.Core.IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, GallaTor.Objets.Core.IAdresse))
			Dim debutFacture As String = appel.Tiers.FormattedNumeroTiers
			' The department is derived from the cotisation's NumeroTiers through ToDepartement.
			' It decides the " - INT" marker and the livre item below.
			Dim numDepartement As References.Departement = cotis.NumeroTiers.ToDepartement()

			With e.Document

				If (e.ModeEdition = ModeEditionDocument.NRPA) Then
					.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
				Else
					.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString())
				End If
				.FormFieldSetValue("Cheptel", debutFacture)

				.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString())
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)

				' Item numbers start at 4 and each optional item takes the next one. A DalteRio
				' farmer without electronic notification gets "4." for the livre and "5." for the
				' direct-debit text.
				Dim idxInfoComp As Integer = 4
				' Starts empty, so a TypeFacture other than "F" or "P" still writes the
				' LibelleAppelCotis field, but as an empty string.
				Dim laLibelleAppelCotis As String = String.Empty

				' "F" letters cite the payment limit and "P" letters the debit date. Any other
				' TypeFacture leaves the heading empty.
				If (cotis.TypeFacture = "F") Then
					' The limit date is turned into text with ToShortDateString under the current
					' culture before the invariant format is applied. ToFormatInvariant therefore
					' only joins it into the text and does not restyle it.
					laLibelleAppelCotis = _
							("L’appel de cotisation bovine 2010, à régler avant le {0}, " _
					& "sur lequel les modifications suivantes ont été apportées " _
					& "par rapport à l’an dernier :" _
					).ToFormatInvariant(appel.DateLimitePaiement.ToShortDateString())

				ElseIf (cotis.TypeFacture = "P") Then
					' A direct-debit notice takes its date from DemandeFacturation.DateReglement,
					' the debit date of the billing request, not from the invoice's payment limit.
					' DemandeFacturation must be present for every "P" cotisation.
					laLibelleAppelCotis = _
							("L'avis de prélèvement de votre cotisation bovine 2010, " _
					& "dont la somme sera prélevée sur votre compte le {0} " _
					& "et sur lequel les modifications suivantes ont été apportées " _
					& "par rapport à l’an dernier :" _
					).ToFormatInvariant(appel.DemandeFacturation.DateReglement.ToShortDateString())
				End If
				.FormFieldSetValue("LibelleAppelCotis", laLibelleAppelCotis)

				' Stays empty for non-DalteRio letters and for DalteRio farmers with electronic
				' notification. In both cases the direct-debit text takes item number 4.
				Dim laMsgComp As String = String.Empty

				' Only DalteRio letters carry the " - INT" marker. DalteRio farmers without
				' electronic notification also get the livre des bovins item.
				If (numDepartement = References.Departement._67_DalteRio) Then
					If (cotis.AdherantNotificationElectronique) Then
						.FormFieldSetValue("EstInternet", " - INT")
						laMsgComp = String.Empty
					Else
						.FormFieldSetValue("EstInternet", String.Empty)
						laMsgComp = _
						("{0}." & vbTab & "Votre livre des bovins pour 2009.") _
						.ToFormatInvariant(idxInfoComp)
						' Advancing the counter here is what makes the direct-debit text number 5
						' when the livre item is present. It stays at 4 when the livre item is
						' absent.
						idxInfoComp += 1
					End If
				Else
					.FormFieldSetValue("EstInternet", String.Empty)
				End If

				' When the invoice is already paid by direct debit, the block below is skipped.
				' Both direct-debit strings then stay empty and this flag is never read.
				Dim estPrelevAutoA As Boolean = True
				Dim laMsgPrelev As String = String.Empty
				Dim laMsgPrelev2A As String = String.Empty
				' Direct debit is only offered when this invoice is not already paid by direct
				' debit.
				If (appel.EstPrelevement = False) Then
					' Memberships are loaded for the cotisation's Tiers, and one load is made for
					' each letter that reaches this point.
					Dim liste As AdhesionPrelAutoCollection = _
						AdhesionPrelAutoCollection.Load(cotis.Tiers)
					' A missing or empty membership list counts as no membership, so the
					' subscription offer applies.
					If (liste IsNot Nothing AndAlso liste.Count > 0) Then
						For Each pa As AdhesionPrelAuto In liste
							' Only an active membership with the same CodeOrganisme counts, and
							' the first one found ends the search. Memberships with other
							' organismes leave the subscription offer in place.
							If (pa.EstActif = True _
							And pa.CodeOrganisme = cotis.CodeOrganisme) Then
								estPrelevAutoA = False
								Exit For
							End If
						Next
					End If

					' True means no active membership for this organisme was found, so the farmer
					' gets the subscription offer. False means such a membership exists, so the
					' farmer gets the reminder about extending it, and that reminder has no amount
					' threshold.
					If (estPrelevAutoA) Then
						' Invoices under 100 TTC get no offer: 99.99 shows nothing, while 100.00
						' shows the offer.
						If (appel.Net.Ttc >= 100) Then
							' The placeholders are numbered against the argument order. {0} is the
							' payment limit and {1} is the item number, even though the number
							' appears first in the text.
							laMsgPrelev = _
								("{1}." & vbTab & "Une autorisation de prélèvement, à retourner à la place de " _
							& "votre règlement avant le {0}, si vous souhaitez bénéficier de ce mode de paiement " _
							& "et de ses avantages (remise de 3 % sur votre cotisation)." _
							).ToFormatInvariant( _
								appel.DateLimitePaiement.ToShortDateString(), idxInfoComp)

							' The subscription offer fits in one field, so its B part is cleared.
							' The B field beside the offer then stays empty.
							laMsgPrelev2A = String.Empty

						Else
							laMsgPrelev = String.Empty
							laMsgPrelev2A = String.Empty
						End If

					Else
						' This text continues in laMsgPrelev2A. The two strings end up in the A
						' and B fields of the same Complement slot, so they are always written as
						' a pair.
						laMsgPrelev = _
								("{0}." & vbTab & "A l'automne 2009, vous avez choisi de ne pas demander " _
						& "l'extension du prélèvement automatique à l'Identification Bovine. " _
						& "Vous pouvez néanmoins revenir sur votre choix et bénéficier " _
						& "du prélèvement automatique" _
						).ToFormatInvariant(idxInfoComp)

						' The contact deadline is 15 days before the payment limit, so a limit of
						' 31/03 gives 16/03.
						laMsgPrelev2A = _
								("et de la remise de 3 % sur cette cotisation. " _
						& "Si tel est le cas, merci de nous contacter au " _
						& "01.23.45.67.01 avant le {0}." _
						).ToFormatInvariant((appel.DateLimitePaiement).AddDays(-15).ToShortDateString())

					End If
				End If


				' When there is no livre item, the direct-debit text moves up to slot 1, so a
				' filled slot never follows an empty one.
				If (Not String.IsNullOrEmpty(laMsgComp) And Not String.IsNullOrEmpty(laMsgPrelev)) Then
					.FormFieldSetValue("Complement1A", laMsgComp)
					.FormFieldSetValue("Complement1B", String.Empty)
					.FormFieldSetValue("Complement2A", laMsgPrelev)
					.FormFieldSetValue("Complement2B", laMsgPrelev2A)

				ElseIf (String.IsNullOrEmpty(laMsgComp) And Not String.IsNullOrEmpty(laMsgPrelev)) Then
					.FormFieldSetValue("Complement1A", laMsgPrelev)
					.FormFieldSetValue("Complement1B", laMsgPrelev2A)
					.FormFieldSetValue("Complement2A", String.Empty)
					.FormFieldSetValue("Complement2B", String.Empty)

				ElseIf (Not String.IsNullOrEmpty(laMsgComp) And String.IsNullOrEmpty(laMsgPrelev)) Then
					.FormFieldSetValue("Complement1A", laMsgComp)
					.FormFieldSetValue("Complement1B", String.Empty)
					.FormFieldSetValue("Complement2A", String.Empty)
					.FormFieldSetValue("Complement2B", String.Empty)

				ElseIf (String.IsNullOrEmpty(laMsgComp) And String.IsNullOrEmpty(laMsgPrelev)) Then
					' Every complement field is still written, with empty strings, when neither
					' the livre item nor a direct-debit text applies.
					.FormFieldSetValue("Complement1A", String.Empty)
					.FormFieldSetValue("Complement1B", String.Empty)
					.FormFieldSetValue("Complement2A", String.Empty)
					.FormFieldSetValue("Complement2B", String.Empty)
				End If
			End With
		End Sub

		''' <summary>
		''' Returns whether the letter was fully written. It returns False only when the UBE data
		''' for the previous year is missing.
		''' </summary>
		Private Shared Function Write2011( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) _
			As Boolean

			' Shared, with the cotisation year fixed at 2011 inside the texts. Field writing
			' follows a fixed order, and the complement and phone fields depend on the UBE figures
			' having loaded.
			Dim cotis As Cotisation = e.DataEntity
			Dim appel As Facture = cotis.Facture
			' TypeCotisation supplies TauxMinRemiseNotifElectronique, the threshold used below to
			' choose the discount message.
			Dim typeCotis As TypeCotisation = cotis.TypeCotisation
			' UBE figures and the livre des bovins are those of the year before the cotisation, so
			' a 2011 letter shows 2010 data.
			Dim ube As Lordaren.Elevage.Objets.Statistiques.CalculUbe _
				= Lordaren.Elevage.Objets.Statistiques.CalculUbe.Load( _
						New Elevage.Objets.Belterex.IdentifiantCheptel(cotis.NumeroTiers), _
						(cotis.Annee - 1))
			Dim adresse As GallaTor.Objets.Core.IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, GallaTor.Objets.Core.IAdresse))
			Dim debutFacture As String = appel.Tiers.FormattedNumeroTiers
			' Stays Nothing when GetLastEditionLivreBovin finds no edition for the previous year.
			' That drops both the "LB" part of the packing note and the numbered livre item.
			Dim livrePapier As Elevage.Objets.Belterex.HistoBelterexEdit = Nothing
			' DirectCast throws InvalidCastException when the invoice's Tiers is not a Cheptel.
			livrePapier = DirectCast(appel.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel) _
				.EditionsBelterex.GetLastEditionLivreBovin((cotis.Annee - 1), True)
			Dim numDepartement As References.Departement = cotis.NumeroTiers.ToDepartement()

			With e.Document
				' Packing note for the mail-out, for example "Env.Rep. - LB 2010 (pg: 12)" for an
				' invoice sent with a 12-page paper livre. Either part may be absent, and the
				' separator appears only when both are present.
				Dim infoMilieuPli As String = String.Empty
				' The packing note starts with "Env.Rep." only for invoices, as tested by
				' EstFacture. Otherwise it starts empty and may hold only the livre part.
				If (appel.EstFacture) Then infoMilieuPli = "Env.Rep."
				If (livrePapier IsNot Nothing) Then
					If (Not String.IsNullOrEmpty(infoMilieuPli)) Then _
						infoMilieuPli &= " - "
					infoMilieuPli &= _
						("LB {0} (pg: {1})" _
						).ToFormatInvariant((cotis.Annee - 1), livrePapier.NombrePages)
				End If
				.FormFieldSetValue("InfoMiseSousPli", infoMilieuPli)

				If (e.ModeEdition = ModeEditionDocument.NRPA) Then
					.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
				Else
					.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString())
				End If
				.FormFieldSetValue("Cheptel", debutFacture)

				.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString())
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)


				Dim laLibelleAppelCotis As String = String.Empty
				' "F" letters cite the payment limit and "P" letters the debit date. Any other
				' TypeFacture leaves the heading empty.
				If (cotis.TypeFacture = "F") Then
					laLibelleAppelCotis = _
							("L’appel de cotisation bovine 2011, à régler avant le {0}, " _
					& "incluant :" _
					).ToFormatInvariant _
						(appel.DateLimitePaiement.ToShortDateString())

				ElseIf (cotis.TypeFacture = "P") Then
					laLibelleAppelCotis = _
							("L'avis de prélèvement de votre cotisation bovine 2011, " _
					& "dont la somme sera prélevée sur votre compte le {0} " _
					& "et composé des éléments suivants :" _
					).ToFormatInvariant _
						(appel.DemandeFacturation.DateReglement.ToShortDateString())
				End If
				.FormFieldSetValue("LibelleAppelCotis", laLibelleAppelCotis)


				Dim laInfoCotis As String = String.Empty
				' Paper and electronic movement counts go to their own fields through
				' ToNumberString. The matching rate labels come ready-made from the cotisation.
				.FormFieldSetValue("NbPapier", cotis.NombreMouvementPapier.ToNumberString)
				.FormFieldSetValue("NbElectronique", cotis.NombreMouvementElectronique.ToNumberString)
				' A zero ignored-purchase count, or any count below it, writes an empty
				' InfoNbIgnore. The line appears only when there is at least one ignored purchase.
				If (cotis.NombreMouvementIgnore > 0) Then
					.FormFieldSetValue("InfoNbIgnore", _
					 ("+ {0} achats d’animaux étrangers ignorés dans le calcul du taux." _
						).ToFormatInvariant(cotis.NombreMouvementIgnore))
				Else
					.FormFieldSetValue("InfoNbIgnore", "")
				End If
				.FormFieldSetValue("TxPapier", cotis.LibelleTauxMouvementPapier)
				.FormFieldSetValue("TxElec", cotis.LibelleTauxMouvementElectronique)


				' The electronic rate is a fraction while TauxMinRemiseNotifElectronique is a
				' percentage, hence the division by 100. With a minimum of 80, a rate of 0.75
				' falls in the middle band and 0.80 in the last. A negative rate matches no branch
				' and leaves InfoRemise empty.
				If (cotis.TauxMouvementElectronique = 0) Then
					' At a zero rate the message depends only on enrolment. An enrolled farmer is
					' told the share of internet entries is too low, and a farmer who is not
					' enrolled is told that no electronic service is in use.
					If (cotis.AdherantNotificationElectronique()) Then
						laInfoCotis = _
							("Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin." _
								).ToFormat(cotis.LibelleTauxMouvementElectronique)

					Else
						laInfoCotis = _
							("N'étant pas inscrit à un service de déclaration par voie électronique, vous ne bénéficiez pas de la remise de 0,20 € HT par bovin.")
					End If

				ElseIf (cotis.TauxMouvementElectronique > 0 _
				And System.Convert.ToDouble(cotis.TauxMouvementElectronique) < (typeCotis.TauxMinRemiseNotifElectronique / 100)) Then
					' In the middle band the reduction is still announced when
					' AvecRemiseNotifElectronique grants it.
					If (cotis.AvecRemiseNotifElectronique()) Then
						laInfoCotis = _
							("Malgré seulement {0} de notifications saisies par internet, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année." _
							).ToFormat _
								(cotis.LibelleTauxMouvementElectronique _
								 , (cotis.NombreBovins() * 0.2D))

					Else
						laInfoCotis = _
							("Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin cette année." _
								).ToFormat(cotis.LibelleTauxMouvementElectronique)
					End If

				ElseIf (System.Convert.ToDouble(cotis.TauxMouvementElectronique) >= (typeCotis.TauxMinRemiseNotifElectronique / 100)) Then
					' The reduction shown is 0.20 per bovine: 150 bovines gives 30.00.
					laInfoCotis = _
						("Avec {0} de notifications saisies par internet, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année." _
							).ToFormat(cotis.LibelleTauxMouvementElectronique, (cotis.NombreBovins() * 0.2D))
				End If
				.FormFieldSetValue("InfoRemise", laInfoCotis)


				' The contact line appears only when there are no electronic movements. A
				' department other than 67 or 68 leaves the field untouched.
				If (cotis.NombreMouvementElectronique = 0) Then
					If (numDepartement = References.Departement._67_DalteRio) Then
						.FormFieldSetValue _
							("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.03 pour plus de renseignements.")
					ElseIf (numDepartement = References.Departement._68_Haut_Rhin) Then
						.FormFieldSetValue _
							("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.04 pour plus de renseignements.")
					End If
				Else
					.FormFieldSetValue("InfoContactNotifElec", "")
				End If


				' With no UBE data the user is warned and writing stops here. The complement and
				' phone fields are then not written for this letter.
				If (ube Is Nothing) Then
					GallaTor.UI.Core.UserMessage.MessageCritical _
						("Erreur chargement C.V.O", _
						"Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}." _
							, debutFacture)

					' The False result becomes e.Handled in OnDocumentBeginWriteData. Everything
					' written before this point stays in the document, and the complement and
					' phone fields are not written for this letter.
					Return False

				Else
					' The day counts come from CalculUbe for the year before the cotisation. They
					' are shown as whole numbers, and the averages and UBE values below are shown
					' with two decimals.
					.FormFieldSetValue("NbJVache", ube.NombreJoursVache.ToNumberString())
					.FormFieldSetValue("NbJGenisse", ube.NombreJoursGenisse.ToNumberString())
					.FormFieldSetValue("NbJMale", ube.NombreJoursMale.ToNumberString())

					' Animal-days divided by 365.25 give the average head count over the year:
					' 7305 cow-days shows 20.00.
					.FormFieldSetValue("MoyVache", (ube.NombreJoursVache / 365.25).ToNumberString(2))
					.FormFieldSetValue("MoyGenisse", (ube.NombreJoursGenisse / 365.25).ToNumberString(2))
					.FormFieldSetValue("MoyMale", (ube.NombreJoursMale / 365.25).ToNumberString(2))

					' The UBE values are printed as CalculUbe supplies them, and only the total is
					' computed here.
					.FormFieldSetValue("UbeVache", ube.UbeVache.ToNumberString(2))
					.FormFieldSetValue("UbeAutre", ube.UbeAutresBovins.ToNumberString(2))
					' The total is the cow UBE plus the other-bovine UBE.
					.FormFieldSetValue("UbeTotal", (ube.UbeVache + ube.UbeAutresBovins).ToNumberString(2))
				End If


				' From 2011 on, item numbers start at 3.
				Dim idxInfoComp As Integer = 3
				' The three parts of the livre item are written together into one Complement slot,
				' so all three are set or all three cleared.
				Dim l1Titre, l1A, l1B As String

				If (livrePapier Is Nothing) Then
					l1Titre = String.Empty
					l1A = String.Empty
					l1B = String.Empty

				Else
					' The title and texts name 2010 as fixed words, while the packing note uses
					' cotis.Annee - 1. The two agree only for a 2011 cotisation.
					l1Titre = _
							("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2010.") _
					.ToFormatInvariant(idxInfoComp)

					l1A = _
							("Le livre des bovins et le récapitualitif fiscal vous sont envoyés " _
					   & "par défaut pour l'année 2010 (01/01 au 31/12).")


					l1B = _
							("A compter de cette année, nous vous proposons de vous envoyer " _
					   & "ces documents en fonction de vos besoins, en particulier comptables. " _
					   & "Si vous êtes intéressé, pensez à nous retourner le document " _
					   & "prévu à cet effet !")
					' Advancing here makes the direct-debit title number 4 when the livre item is
					' present. It stays at 3 when the livre item is absent.
					idxInfoComp += 1
				End If

				Dim estPrelevAutoA As Boolean = True
				Dim l2Titre As String = String.Empty
				Dim l2A As String = String.Empty
				Dim l2B As String = String.Empty
				' Same membership rule as in Write2010. An active membership with the same
				' CodeOrganisme switches the text from the subscription offer to the extension
				' reminder.
				If (appel.EstPrelevement = False) Then
					Dim liste As AdhesionPrelAutoCollection = _
							AdhesionPrelAutoCollection.Load(cotis.Tiers)
					If (liste IsNot Nothing AndAlso liste.Count > 0) Then
						For Each pa As AdhesionPrelAuto In liste
							If (pa.EstActif = True _
							And pa.CodeOrganisme = cotis.CodeOrganisme) Then
								estPrelevAutoA = False
								Exit For
							End If
						Next
					End If

					' Below 100 TTC all three strings stay empty, so the direct-debit item is left
					' out.
					If (estPrelevAutoA) Then
						If (appel.Net.Ttc >= 100) Then
							' Example: an invoice of 100.00 TTC with no livre gets the title "3.
							' Un nouveau mode de paiement". With a livre item present the same
							' title is numbered "4.".
							l2Titre = _
									("{0}." & vbTab & "Un nouveau mode de paiement : le prélèvement automatique.") _
							.ToFormatInvariant(idxInfoComp)

							l2A = _
									"Pour payer cette cotisation, nous vous proposons depuis 2010 " _
							& "de souscrire au prélèvement automatique et de bénéficier d'" _
							& "une remise de 3 % sur cette somme."

							' The contact deadline is 7 days before the payment limit, so a limit
							' of 31/03 gives 24/03.
							l2B = _
									("Si vous êtes intéressé, vous pouvez nous contacter au " _
							& "01.23.45.67.01 avant le {0}. " _
							& "Vous recevrez ensuite les documents nécessaires à la mise en " _
							& "place de ce prélèvement automatique." _
								).ToFormatInvariant _
									(appel.DateLimitePaiement.AddDays(-7).ToShortDateString())

						Else
							l2A = String.Empty
							l2B = String.Empty
						End If

					Else
						' The extension reminder is built whatever the invoice amount. Only the
						' subscription offer is held back under 100 TTC.
						l2Titre = _
								("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est " _
						& "encore possible !" _
							).ToFormatInvariant(idxInfoComp)

						l2A = _
								"Vous avez souscrit au prélèvement automatique pour d'autres " _
						& "prestations de l'Organisme Exemple."

						' The contact deadline is 7 days before the payment limit, as in the
						' subscription offer.
						l2B = _
								("Si vous souhaitez inclure la cotisation I.P.P à votre autorisation " _
						& "de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous " _
						& "contacter au 01.23.45.67.01 avant le {0}." _
						).ToFormatInvariant _
							(appel.DateLimitePaiement.AddDays(-7).ToShortDateString())
					End If
				End If


				' When there is no livre item, the direct-debit item moves up to slot 1, so a
				' filled slot never follows an empty one.
				If (Not String.IsNullOrEmpty(l1Titre) And Not String.IsNullOrEmpty(l2Titre)) Then
					.FormFieldSetValue("Complement1Titre", l1Titre)
					.FormFieldSetValue("Complement1A", l1A)
					.FormFieldSetValue("Complement1B", l1B)
					.FormFieldSetValue("Complement2Titre", l2Titre)
					.FormFieldSetValue("Complement2A", l2A)
					.FormFieldSetValue("Complement2B", l2B)

				ElseIf (String.IsNullOrEmpty(l1Titre) And Not String.IsNullOrEmpty(l2Titre)) Then
					.FormFieldSetValue("Complement1Titre", l2Titre)
					.FormFieldSetValue("Complement1A", l2A)
					.FormFieldSetValue("Complement1B", l2B)
					.FormFieldSetValue("Complement2Titre", String.Empty)
					.FormFieldSetValue("Complement2A", String.Empty)
					.FormFieldSetValue("Complement2B", String.Empty)

				ElseIf (Not String.IsNullOrEmpty(l1Titre) And String.IsNullOrEmpty(l2Titre)) Then
					.FormFieldSetValue("Complement1Titre", l1Titre)
					.FormFieldSetValue("Complement1A", l1A)
					.FormFieldSetValue("Complement1B", l1B)
					.FormFieldSetValue("Complement2Titre", String.Empty)
					.FormFieldSetValue("Complement2A", String.Empty)
					.FormFieldSetValue("Complement2B", String.Empty)

				ElseIf (String.IsNullOrEmpty(l1Titre) And String.IsNullOrEmpty(l2A)) Then
					.FormFieldSetValue("Complement1Titre", String.Empty)
					.FormFieldSetValue("Complement1A", String.Empty)
					.FormFieldSetValue("Complement1B", String.Empty)
					.FormFieldSetValue("Complement2Titre", String.Empty)
					.FormFieldSetValue("Complement2A", String.Empty)
					.FormFieldSetValue("Complement2B", String.Empty)
				End If

				' The farmer's own department is listed first. Every department other than
				' Haut-Rhin is treated as DalteRio here.
				If (numDepartement = References.Departement._68_Haut_Rhin) Then
					.FormFieldSetValue("TelA", "Haut-Rhin : 01.23.45.67.02")
					.FormFieldSetValue("TelB", "DalteRio : 01.23.45.67.01")
				Else
					.FormFieldSetValue("TelA", "DalteRio : 01.23.45.67.01")
					.FormFieldSetValue("TelB", "Haut-Rhin : 01.23.45.67.02")
				End If
			End With

			Return True
		End Function

		''' <summary>
		''' Writes the same figures as Write2011, but queues the complementary items so that a third
		''' item, the boucles list, can follow.
		''' </summary>
		Private Shared Function Write2012( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) _
			As Boolean

			' Shared, with 2012 as the cotisation year in the texts and 2011 as the livre and
			' boucles year. Unlike Write2011, the complement fields are filled from a queue
			' instead of a fixed branch table.
			Dim cotis As Cotisation = e.DataEntity
			Dim appel As Facture = cotis.Facture
			Dim typeCotis As TypeCotisation = cotis.TypeCotisation
			Dim ube As Lordaren.Elevage.Objets.Statistiques.CalculUbe _
				= Lordaren.Elevage.Objets.Statistiques.CalculUbe.Load( _
						New Elevage.Objets.Belterex.IdentifiantCheptel(cotis.NumeroTiers), _
						(cotis.Annee - 1))
			Dim adresse As GallaTor.Objets.Core.IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, GallaTor.Objets.Core.IAdresse))
			Dim debutFacture As String = appel.Tiers.FormattedNumeroTiers
			Dim livrePapier As Elevage.Objets.Belterex.HistoBelterexEdit = Nothing
			livrePapier = DirectCast(appel.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel) _
				.EditionsBelterex.GetLastEditionLivreBovin((cotis.Annee - 1), True)
			Dim numDepartement As References.Departement = cotis.NumeroTiers.ToDepartement()
			' Every department other than DalteRio gets the second number.
			Dim telService As String = If _
				(numDepartement = References.Departement._67_DalteRio _
				, "01.23.45.67.01" _
				, "01.23.45.67.02")

			With e.Document
				Dim infoMilieuPli As String = String.Empty
				' The packing note is built as in Write2011, except that "Env.Ret." marks an
				' invoice.
				If (appel.EstFacture) Then infoMilieuPli = "Env.Ret."
				If (livrePapier IsNot Nothing) Then
					If (Not String.IsNullOrEmpty(infoMilieuPli)) Then _
						infoMilieuPli &= " - "
					infoMilieuPli &= _
						("LB {0} (pg: {1})" _
						).ToFormatInvariant((cotis.Annee - 1), livrePapier.NombrePages)
				End If
				.FormFieldSetValue("InfoMiseSousPli", infoMilieuPli)

				If (e.ModeEdition = ModeEditionDocument.NRPA) Then
					.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
				Else
					.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString())
				End If
				.FormFieldSetValue("Cheptel", debutFacture)

				.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString())
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)


				Dim laLibelleAppelCotis As String = String.Empty
				If (cotis.TypeFacture = "F") Then
					laLibelleAppelCotis = _
							("L’appel de cotisation bovine 2012, à régler avant le {0}, " _
					& "incluant :" _
					).ToFormatInvariant _
						(appel.DateLimitePaiement.ToShortDateString())

				ElseIf (cotis.TypeFacture = "P") Then
					laLibelleAppelCotis = _
							("L'avis de prélèvement de votre cotisation bovine 2012, " _
					& "dont la somme sera prélevée sur votre compte le {0} " _
					& "et composé des éléments suivants :" _
					).ToFormatInvariant _
						(appel.DemandeFacturation.DateReglement.ToShortDateString())
				End If
				.FormFieldSetValue("LibelleAppelCotis", laLibelleAppelCotis)


				Dim laInfoCotis As String = String.Empty
				.FormFieldSetValue("NbPapier", cotis.NombreMouvementPapier.ToNumberString)
				.FormFieldSetValue("NbElectronique", cotis.NombreMouvementElectronique.ToNumberString)
				If (cotis.NombreMouvementIgnore > 0) Then
					.FormFieldSetValue("InfoNbIgnore", _
					 ("+ {0} achats d’animaux étrangers ignorés dans le calcul du taux." _
						).ToFormatInvariant(cotis.NombreMouvementIgnore))
				Else
					.FormFieldSetValue("InfoNbIgnore", "")
				End If
				.FormFieldSetValue("TxPapier", cotis.LibelleTauxMouvementPapier)
				.FormFieldSetValue("TxElec", cotis.LibelleTauxMouvementElectronique)


				' The three discount bands and their messages are the same as in Write2011. Only
				' the TypeCotisation threshold decides between the middle band and the top band.
				If (cotis.TauxMouvementElectronique = 0) Then
					If (cotis.AdherantNotificationElectronique()) Then
						laInfoCotis = _
							("Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin." _
								).ToFormat(cotis.LibelleTauxMouvementElectronique)

					Else
						laInfoCotis = _
							("N'étant pas inscrit à un service de déclaration par voie électronique, vous ne bénéficiez pas de la remise de 0,20 € HT par bovin.")
					End If

				ElseIf (cotis.TauxMouvementElectronique > 0 _
				And System.Convert.ToDouble(cotis.TauxMouvementElectronique) < (typeCotis.TauxMinRemiseNotifElectronique / 100)) Then
					If (cotis.AvecRemiseNotifElectronique()) Then
						laInfoCotis = _
							("Malgré seulement {0} de notifications saisies par internet, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année." _
							).ToFormat _
								(cotis.LibelleTauxMouvementElectronique _
								 , (cotis.NombreBovins() * 0.2D))

					Else
						laInfoCotis = _
							("Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin cette année." _
								).ToFormat(cotis.LibelleTauxMouvementElectronique)
					End If

				ElseIf (System.Convert.ToDouble(cotis.TauxMouvementElectronique) >= (typeCotis.TauxMinRemiseNotifElectronique / 100)) Then
					laInfoCotis = _
						("Avec {0} de notifications saisies par internet, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année." _
							).ToFormat(cotis.LibelleTauxMouvementElectronique, (cotis.NombreBovins() * 0.2D))
				End If
				.FormFieldSetValue("InfoRemise", laInfoCotis)


				If (cotis.NombreMouvementElectronique = 0) Then
					If (numDepartement = References.Departement._67_DalteRio) Then
						.FormFieldSetValue _
							("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.03 pour plus de renseignements.")
					ElseIf (numDepartement = References.Departement._68_Haut_Rhin) Then
						.FormFieldSetValue _
							("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.04 pour plus de renseignements.")
					End If
				Else
					.FormFieldSetValue("InfoContactNotifElec", "")
				End If


				' A missing UBE result returns False before the queue is built. None of the nine
				' Complement fields and neither phone field is then written.
				If (ube Is Nothing) Then
					GallaTor.UI.Core.UserMessage.MessageCritical _
						("Erreur chargement C.V.O", _
						"Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}." _
							, debutFacture)

					Return False

				Else
					.FormFieldSetValue("NbJVache", ube.NombreJoursVache.ToNumberString())
					.FormFieldSetValue("NbJGenisse", ube.NombreJoursGenisse.ToNumberString())
					.FormFieldSetValue("NbJMale", ube.NombreJoursMale.ToNumberString())

					.FormFieldSetValue("MoyVache", (ube.NombreJoursVache / 365.25).ToNumberString(2))
					.FormFieldSetValue("MoyGenisse", (ube.NombreJoursGenisse / 365.25).ToNumberString(2))
					.FormFieldSetValue("MoyMale", (ube.NombreJoursMale / 365.25).ToNumberString(2))

					.FormFieldSetValue("UbeVache", ube.UbeVache.ToNumberString(2))
					.FormFieldSetValue("UbeAutre", ube.UbeAutresBovins.ToNumberString(2))
					.FormFieldSetValue("UbeTotal", (ube.UbeVache + ube.UbeAutresBovins).ToNumberString(2))
				End If


				' From 2011 on, item numbers start at 3. The livre item and the direct-debit item
				' each advance the number for the next item.
				Dim idxInfoComp As Integer = 3
				' The queue is filled in a fixed order: livre item, then direct-debit item, then
				' boucles item. Each item enqueues exactly three strings, so the slot an item
				' lands in depends only on how many items come before it.
				Dim complement As New Queue(Of String)()
				If (livrePapier IsNot Nothing) Then
					complement.Enqueue _
						(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2011." _
					  ).ToFormatInvariant(idxInfoComp))

					complement.Enqueue _
						(("Le livre des bovins et le récapitualitif fiscal vous sont envoyés " _
					   & "par défaut pour l'année 2011 (01/01 au 31/12).") _
						)

					' This text holds the department phone number from telService. The
					' subscription offer and the extension reminder below always print the same
					' fixed number.
					complement.Enqueue _
						(("Depuis 2011, nous vous proposons de vous envoyer " _
							& "ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. " _
							& "Si vous êtes intéressé, merci de nous contacter au " & telService & "." _
						))

					idxInfoComp += 1
				End If

				Dim estPrelevAutoA As Boolean = True
				' Same rule as in Write2011. An invoice already paid by direct debit queues no
				' direct-debit item at all.
				If (appel.EstPrelevement = False) Then
					Dim liste As AdhesionPrelAutoCollection = _
							AdhesionPrelAutoCollection.Load(cotis.Tiers)
					If (liste IsNot Nothing AndAlso liste.Count > 0) Then
						For Each pa As AdhesionPrelAuto In liste
							If (pa.EstActif = True _
							And pa.CodeOrganisme = cotis.CodeOrganisme) Then
								estPrelevAutoA = False
								Exit For
							End If
						Next
					End If

					' Below 100 TTC nothing is queued and the number is not advanced.
					If (estPrelevAutoA) Then
						If (appel.Net.Ttc >= 100) Then
							complement.Enqueue _
								(("{0}." & vbTab & "Un nouveau mode de paiement : le prélèvement automatique." _
							  ).ToFormatInvariant(idxInfoComp))

							complement.Enqueue _
								(("Pour payer cette cotisation, nous vous proposons depuis 2010 " _
									& "de souscrire au prélèvement automatique et de bénéficier d'" _
									& "une remise de 3 % sur cette somme.") _
								)

							complement.Enqueue _
								(("Si vous êtes intéressé, vous pouvez nous contacter au " _
									& "01.23.45.67.01 avant le {0}. " _
									& "Vous recevrez ensuite les documents nécessaires à la mise en " _
									& "place de ce prélèvement automatique." _
								).ToFormatInvariant _
									(appel.DateLimitePaiement.AddDays(-7).ToShortDateString()) _
								)

							idxInfoComp += 1
						End If

					Else
						' The extension reminder is queued whatever the invoice amount, and it
						' takes the next item number just as the offer does.
						complement.Enqueue _
							(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est " _
								& "encore possible !" _
								).ToFormatInvariant(idxInfoComp))

						complement.Enqueue _
							(("Vous avez souscrit au prélèvement automatique pour d'autres " _
								& "prestations de l'Organisme Exemple.") _
						)

						complement.Enqueue _
							(("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation " _
							& "de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous " _
							& "contacter au 01.23.45.67.01 avant le {0}." _
							 ).ToFormatInvariant _
								(appel.DateLimitePaiement.AddDays(-7).ToShortDateString()) _
							 )

						idxInfoComp += 1
					End If
				End If

				' The boucles item is always queued last, so idxInfoComp is not advanced after it.
				If (cotis.AvecFactBouclesN10 Or cotis.AvecFactBouclesR2Elec) Then
					complement.Enqueue _
						(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2011." _
					  ).ToFormatInvariant(idxInfoComp))

					complement.Enqueue _
						(("Comme prévu, l'appel de cotisation 2012 comporte cette année " _
							 & "la refacturation du surcoût des boucles éléctroniques que " _
							 & "vous avez commandé en 2011.") _
						)

					complement.Enqueue _
						(("Vous trouverez ci-joint une liste détaillant l'ensemble " _
							 & "des boucles qui vous sont refacturées au titre de 2011.") _
						)
				End If


				Dim info2 As String = String.Empty
				' Each item enqueues exactly three strings (title, A, B), so dequeuing three at a
				' time keeps every item inside one Complement slot and closes the gap left by an
				' absent item. At most three items are queued, which fills the nine fields
				' exactly; once the queue is empty the remaining fields are written blank.
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement1Titre", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement1A", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement1B", info2)

				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement2Titre", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement2A", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement2B", info2)

				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement3Titre", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement3A", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement3B", info2)

				' TelIPG gets the same number for every department, unlike the livre text, which
				' uses telService.
				.FormFieldSetValue("TelIPG", "01.23.45.67.01")
			End With

			Return True
		End Function

		''' <summary>
		''' Same layout and rules as Write2012, with every year in the texts moved on by one.
		''' </summary>
		Private Shared Function Write2013( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) _
			As Boolean

			' Shared. The texts name 2013 as the cotisation year and 2012 for the livre and
			' boucles, while the UBE data and the packing note use cotis.Annee - 1.
			Dim cotis As Cotisation = e.DataEntity
			Dim appel As Facture = cotis.Facture
			Dim typeCotis As TypeCotisation = cotis.TypeCotisation
			Dim ube As Lordaren.Elevage.Objets.Statistiques.CalculUbe _
				= Lordaren.Elevage.Objets.Statistiques.CalculUbe.Load( _
						New Elevage.Objets.Belterex.IdentifiantCheptel(cotis.NumeroTiers), _
						(cotis.Annee - 1))
			Dim adresse As GallaTor.Objets.Core.IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, GallaTor.Objets.Core.IAdresse))
			Dim debutFacture As String = appel.Tiers.FormattedNumeroTiers
			Dim livrePapier As Elevage.Objets.Belterex.HistoBelterexEdit = Nothing
			livrePapier = DirectCast(appel.Tiers, Lordaren.Elevage.Objets.Belterex.Cheptel) _
				.EditionsBelterex.GetLastEditionLivreBovin((cotis.Annee - 1), True)
			Dim numDepartement As References.Departement = cotis.NumeroTiers.ToDepartement()
			' DalteRio gets the first number and every other department the second. The result
			' appears only inside the livre item text.
			Dim telService As String = If _
				(numDepartement = References.Departement._67_DalteRio _
				, "01.23.45.67.01" _
				, "01.23.45.67.02")

			With e.Document
				Dim infoMilieuPli As String = String.Empty
				' The packing note is built as in Write2012. "Env.Ret." is used for invoices, and
				' the "LB" part appears only when a previous-year livre edition exists.
				If (appel.EstFacture) Then infoMilieuPli = "Env.Ret."
				If (livrePapier IsNot Nothing) Then
					If (Not String.IsNullOrEmpty(infoMilieuPli)) Then _
						infoMilieuPli &= " - "
					infoMilieuPli &= _
						("LB {0} (pg: {1})" _
						).ToFormatInvariant((cotis.Annee - 1), livrePapier.NombrePages)
				End If
				.FormFieldSetValue("InfoMiseSousPli", infoMilieuPli)

				If (e.ModeEdition = ModeEditionDocument.NRPA) Then
					.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString())
				Else
					.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString())
				End If
				.FormFieldSetValue("Cheptel", debutFacture)

				.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString())
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)


				Dim laLibelleAppelCotis As String = String.Empty
				' As in the earlier years, "F" uses the invoice payment limit and "P" uses the
				' billing request's debit date. Any other type writes an empty heading.
				If (cotis.TypeFacture = "F") Then
					laLibelleAppelCotis = _
							("L’appel de cotisation bovine 2013, à régler avant le {0}, " _
					& "incluant :" _
					).ToFormatInvariant _
						(appel.DateLimitePaiement.ToShortDateString())

				ElseIf (cotis.TypeFacture = "P") Then
					laLibelleAppelCotis = _
							("L'avis de prélèvement de votre cotisation bovine 2013, " _
					& "dont la somme sera prélevée sur votre compte le {0} " _
					& "et composé des éléments suivants :" _
					).ToFormatInvariant _
						(appel.DemandeFacturation.DateReglement.ToShortDateString())
				End If
				.FormFieldSetValue("LibelleAppelCotis", laLibelleAppelCotis)


				Dim laInfoCotis As String = String.Empty
				.FormFieldSetValue("NbPapier", cotis.NombreMouvementPapier.ToNumberString)
				.FormFieldSetValue("NbElectronique", cotis.NombreMouvementElectronique.ToNumberString)
				If (cotis.NombreMouvementIgnore > 0) Then
					.FormFieldSetValue("InfoNbIgnore", _
					 ("+ {0} achats d’animaux étrangers ignorés dans le calcul du taux." _
						).ToFormatInvariant(cotis.NombreMouvementIgnore))
				Else
					.FormFieldSetValue("InfoNbIgnore", "")
				End If
				.FormFieldSetValue("TxPapier", cotis.LibelleTauxMouvementPapier)
				.FormFieldSetValue("TxElec", cotis.LibelleTauxMouvementElectronique)


				' The discount bands follow the same rules as Write2011 and Write2012. A rate
				' equal to the converted threshold counts as the top band and announces the
				' 0.20-per-bovine reduction.
				If (cotis.TauxMouvementElectronique = 0) Then
					If (cotis.AdherantNotificationElectronique()) Then
						laInfoCotis = _
							("Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin." _
								).ToFormat(cotis.LibelleTauxMouvementElectronique)

					Else
						laInfoCotis = _
							("N'étant pas inscrit à un service de déclaration par voie électronique, vous ne bénéficiez pas de la remise de 0,20 € HT par bovin.")
					End If

				ElseIf (cotis.TauxMouvementElectronique > 0 _
				And System.Convert.ToDouble(cotis.TauxMouvementElectronique) < (typeCotis.TauxMinRemiseNotifElectronique / 100)) Then
					If (cotis.AvecRemiseNotifElectronique()) Then
						laInfoCotis = _
							("Malgré seulement {0} de notifications saisies par internet, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente {1:C2} HT cette année." _
							).ToFormat _
								(cotis.LibelleTauxMouvementElectronique _
								 , (cotis.NombreBovins() * 0.2D))

					Else
						laInfoCotis = _
							("Avec {0} de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation de 0,20 € HT par bovin cette année." _
								).ToFormat(cotis.LibelleTauxMouvementElectronique)
					End If

				ElseIf (System.Convert.ToDouble(cotis.TauxMouvementElectronique) >= (typeCotis.TauxMinRemiseNotifElectronique / 100)) Then
					laInfoCotis = _
						("Avec {0} de notifications saisies par internet, vous bénéficiez de la réduction de cotisation qui représente {1:C2} HT cette année." _
							).ToFormat(cotis.LibelleTauxMouvementElectronique, (cotis.NombreBovins() * 0.2D))
				End If
				.FormFieldSetValue("InfoRemise", laInfoCotis)


				If (cotis.NombreMouvementElectronique = 0) Then
					If (numDepartement = References.Departement._67_DalteRio) Then
						.FormFieldSetValue _
							("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.03 pour plus de renseignements.")
					ElseIf (numDepartement = References.Departement._68_Haut_Rhin) Then
						.FormFieldSetValue _
							("InfoContactNotifElec", "Si ce service vous intéresse, vous pouvez nous contacter au 01.23.45.67.04 pour plus de renseignements.")
					End If
				Else
					.FormFieldSetValue("InfoContactNotifElec", "")
				End If


				' When CalculUbe finds no previous-year figures, the user is warned with the
				' cheptel number, and the method returns False before the complement fields are
				' written.
				If (ube Is Nothing) Then
					GallaTor.UI.Core.UserMessage.MessageCritical _
						("Erreur chargement C.V.O", _
						"Aucune donnée C.V.O détaillée n'a pu être chargée pour le cheptel {0}." _
							, debutFacture)

					Return False

				Else
					.FormFieldSetValue("NbJVache", ube.NombreJoursVache.ToNumberString())
					.FormFieldSetValue("NbJGenisse", ube.NombreJoursGenisse.ToNumberString())
					.FormFieldSetValue("NbJMale", ube.NombreJoursMale.ToNumberString())

					' The averages use 365.25 days whatever the actual length of the previous
					' year, so 365 cow-days give 1.00 only after rounding to two decimals.
					.FormFieldSetValue("MoyVache", (ube.NombreJoursVache / 365.25).ToNumberString(2))
					.FormFieldSetValue("MoyGenisse", (ube.NombreJoursGenisse / 365.25).ToNumberString(2))
					.FormFieldSetValue("MoyMale", (ube.NombreJoursMale / 365.25).ToNumberString(2))

					.FormFieldSetValue("UbeVache", ube.UbeVache.ToNumberString(2))
					.FormFieldSetValue("UbeAutre", ube.UbeAutresBovins.ToNumberString(2))
					.FormFieldSetValue("UbeTotal", (ube.UbeVache + ube.UbeAutresBovins).ToNumberString(2))
				End If


				' Item numbers start at 3. The livre item and the direct-debit item each advance
				' the number for the next item.
				Dim idxInfoComp As Integer = 3
				Dim complement As New Queue(Of String)()
				If (livrePapier IsNot Nothing) Then
					complement.Enqueue _
						(("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2012." _
					  ).ToFormatInvariant(idxInfoComp))

					complement.Enqueue _
						(("Le livre des bovins et le récapitualitif fiscal vous sont envoyés " _
					   & "par défaut pour l'année 2012 (01/01 au 31/12).") _
						)

					complement.Enqueue _
						(("Depuis 2011, nous vous proposons de vous envoyer " _
							& "ces documents à un autre moment de l'année, en fonction de vos besoins, en particulier comptables. " _
							& "Si vous êtes intéressé, merci de nous contacter au " & telService & "." _
						))

					idxInfoComp += 1
				End If

				' Direct debit is offered only when this invoice is not already paid by direct
				' debit and no active membership exists for the same CodeOrganisme.
				Dim estPrelevAutoA As Boolean = True
				If (appel.EstPrelevement = False) Then
					Dim liste As AdhesionPrelAutoCollection = _
							AdhesionPrelAutoCollection.Load(cotis.Tiers)
					If (liste IsNot Nothing AndAlso liste.Count > 0) Then
						For Each pa As AdhesionPrelAuto In liste
							If (pa.EstActif = True _
							And pa.CodeOrganisme = cotis.CodeOrganisme) Then
								estPrelevAutoA = False
								Exit For
							End If
						Next
					End If

					' True here means no active membership for this organisme. The offer is then
					' queued only from 100 TTC upward, and in that case the counter is advanced
					' for the boucles item.
					If (estPrelevAutoA) Then
						If (appel.Net.Ttc >= 100) Then
							complement.Enqueue _
								(("{0}." & vbTab & "Un nouveau mode de paiement : le prélèvement automatique." _
							  ).ToFormatInvariant(idxInfoComp))

							complement.Enqueue _
								(("Pour payer cette cotisation, nous vous proposons depuis 2010 " _
									& "de souscrire au prélèvement automatique et de bénéficier d'" _
									& "une remise de 3 % sur cette somme.") _
								)

							complement.Enqueue _
								(("Si vous êtes intéressé, vous pouvez nous contacter au " _
									& "01.23.45.67.01 avant le {0}. " _
									& "Vous recevrez ensuite les documents nécessaires à la mise en " _
									& "place de ce prélèvement automatique." _
								).ToFormatInvariant _
									(appel.DateLimitePaiement.AddDays(-7).ToShortDateString()) _
								)

							idxInfoComp += 1
						End If

					Else
						complement.Enqueue _
							(("{0}." & vbTab & "Payer cette cotisation par prélèvement automatique, c'est " _
								& "encore possible !" _
								).ToFormatInvariant(idxInfoComp))

						complement.Enqueue _
							(("Vous avez souscrit au prélèvement automatique pour d'autres " _
								& "prestations de l'Organisme Exemple.") _
						)

						complement.Enqueue _
							(("Si vous souhaitez inclure la cotisation I.P.G à votre autorisation " _
							& "de prélèvement et bénéficier de la remise de 3 %, vous pouvez nous " _
							& "contacter au 01.23.45.67.01 avant le {0}." _
							 ).ToFormatInvariant _
								(appel.DateLimitePaiement.AddDays(-7).ToShortDateString()) _
							 )

						idxInfoComp += 1
					End If
				End If

				' The boucles item is always queued last, so idxInfoComp is not advanced after it.
				If (cotis.AvecFactBouclesN10 Or cotis.AvecFactBouclesR2Elec) Then
					complement.Enqueue _
						(("{0}." & vbTab & "La liste des boucles électroniques commandées en 2012." _
					  ).ToFormatInvariant(idxInfoComp))

					complement.Enqueue _
						(("Comme prévu, l'appel de cotisation 2013 comporte cette année " _
									& "la refacturation du surcoût des boucles éléctroniques que " _
									& "vous avez commandé en 2012.") _
						)

					complement.Enqueue _
						(("Vous trouverez ci-joint une liste détaillant l'ensemble " _
							 & "des boucles qui vous sont refacturées au titre de 2012.") _
						)
				End If


				' The nine Complement fields are filled from the queue in slot order, as in
				' Write2012. Any field left over once the queue is empty is written with an empty
				' string.
				Dim info2 As String = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement1Titre", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement1A", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement1B", info2)

				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement2Titre", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement2A", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement2B", info2)

				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement3Titre", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement3A", info2)
				info2 = String.Empty
				If (complement.Count > 0) Then info2 = complement.Dequeue()
				.FormFieldSetValue("Complement3B", info2)

				' The IPG contact number is fixed and written after all the complement fields. The
				' method then reports the letter as fully written.
				.FormFieldSetValue("TelIPG", "01.23.45.67.01")
			End With

			Return True
		End Function

#End Region '/Overrides

	End Class

End Namespace
