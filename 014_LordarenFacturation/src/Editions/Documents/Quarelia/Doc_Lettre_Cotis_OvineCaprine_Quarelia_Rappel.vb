' Fills a Word reminder letter for a sheep and goat cotisation, using a template chosen by year
' (2009 to 2012) and, for 2009 only, by model number. The constructor fixes the year and the
' model. Description, OnLoadingDocuments and OnDocumentBeginWriteData all branch on them, so a
' year outside 2009–2012 gives an error description, no template name of its own and no written
' data. OnDocumentBeginWriteData passes the event to Write2009 or Write2010_2012. Both read the
' invoice's print history for the call for cotisation to work out the reminder rank, print date,
' list of earlier sends and payment deadline.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop

Namespace Editions.Documents.Quarelia


	''' <summary>
	'''     Document de rappel de cotisation
	''' </summary>
	Friend NotInheritable Class Doc_Lettre_Cotis_OvineCaprine_Quarelia_Rappel
		Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Cotisation)
#Region "Données privées"

		''' <summary>
		''' Required year; it selects the description, the template file and which writer runs.
		''' </summary>
		Private ReadOnly _Annee As Annee
		''' <summary>
		''' Only used for 2009. The two-argument constructor leaves it at Nothing, which for 2009
		''' gives the error description and no template name.
		''' </summary>
		Private ReadOnly _NumModele As NumeroModeleDocument

#End Region
#Region "Constructeur"

		''' <summary>
		'''     Crée une nouvelle instance de Lordaren.Facturation.Editions.Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia_Rappel
		''' </summary>
		''' <param name="nombreExemplaires"> </param>
		''' <param name="annee"> </param>
		Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
			' Chains with no model number, which is enough for 2010–2012 where the model is never
			' read.
			Me.New(nombreExemplaires, annee, Nothing)
		End Sub

		''' <summary>
		'''     Crée une nouvelle instance de Lordaren.Facturation.Editions.Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia_Rappel
		''' </summary>
		''' <param name="nombreExemplaires"> </param>
		''' <param name="annee"> </param>
		Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee, ByVal numModele As NumeroModeleDocument)
			MyBase.New(nombreExemplaires)

			' The year is mandatory because every overridden member compares against it; the model
			' number may be missing.
			If annee Is Nothing Then
				Throw New ArgumentNullException("annee")
			End If

			_Annee = annee
			_NumModele = numModele
		End Sub

#End Region
#Region "Membres de LordarenDocument"

		''' <summary>
		'''     Description textuelle du document
		''' </summary>
		Public Overrides ReadOnly Property Description() As String
			Get
				' 2009 had two letter variants, numbered 67 and 68 in the text.
				If _Annee = 2009 Then
					If _NumModele = NumeroModeleDocument.Modele1 Then
						Return "67 - Lettre - Rappel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
					ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
						Return "68 - Lettre - Rappel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
					Else
						' A 2009 instance without Modele1 or Modele2 reports this text instead of
						' throwing.
						Return "!! ERROR !!"
					End If

				ElseIf _Annee >= 2010 And _Annee <= 2012 Then
					Return "Lettre - Rappel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
				Else
					' Years before 2009 or after 2012 have no letter.
					Return "!! ERROR !!"
				End If
			End Get
		End Property

		''' <summary>
		'''     Appelée avant le chargement du modèle du document
		''' </summary>
		''' <param name="e"></param>
		Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
			MyBase.OnLoadingDocuments(e)

			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If

			' Cases not matched here (other years, or 2009 without a known model) leave
			' ModeleFileName as the base call set it.
			If _Annee = 2009 Then
				' Attention, Spécifique 2009
				If _NumModele = NumeroModeleDocument.Modele1 Then
					e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_67_Courrier Ovins Caprins 2009 RAPPEL.doc"
				ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
					e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2009\COTIS_DALROLOR_68_Courrier Ovins Caprins 2009 RAPPEL.doc"
				End If

			ElseIf _Annee = 2010 Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2010\COTIS_DALROLOR_Courrier Ovins Caprins 2010 RAPPEL.doc"

			ElseIf _Annee = 2011 Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2011\COTIS_DALROLOR_Courrier 2011 Ovins Caprins RAPPEL.doc"

			ElseIf _Annee = 2012 Then
				e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\2012\COTIS_DALROLOR_Courrier 2012 Ovins Caprins RAPPEL.doc"

			End If
		End Sub

		''' <summary>
		'''     Appelée avant l'écriture des données dans le document
		''' </summary>
		Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			MyBase.OnDocumentBeginWriteData(e)

			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If

			' Thermal on-demand printing is not supported for this letter, so the write is both
			' cancelled and marked handled before any field is touched.
			If e.ModeEdition = ModeEditionDocument.EditionThermoDemande Then
				e.Cancel = True
				e.Handled = True
				Exit Sub
			End If

			' For other years Handled stays unset and nothing is written here.
			If _Annee = 2009 Then
				Write2009(e)
				e.Handled = True
			ElseIf _Annee >= 2010 And _Annee <= 2012 Then
				Write2010_2012(e)
				e.Handled = True
			End If
		End Sub

		Private Sub Write2009(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			Dim cotis As Cotisation = e.DataEntity
			Dim fact As Facture = cotis.Facture
			Dim cheptel As String
			Dim adresse As GallaTor.Objets.Core.IAdresse
			Dim dtEdit As Date
			Dim rang As Byte

			' Falls back to the payer itself as the address when it has no separate mailing
			' address.
			adresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, IAdresse))
			cheptel = fact.Tiers.FormattedNumeroTiers

			' The rank, the list of sends and the deadline all come from this history, so the
			' letter cannot be built without it, even in historical mode.
			If fact.EditionAppelCotisation Is Nothing Then
				Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(fact.IdFacture))
			End If

			' Each 2009 model belongs to one group of payers: DalteRio payers need Modele1 and all
			' others need Modele2. A mismatch cancels this entity, so running both models over one
			' batch prints each letter only once.
			If cotis.NumeroTiers.ToDepartement = Departement.DalteRio Then
				If _NumModele = NumeroModeleDocument.Modele1 Then
					' ok
				Else
					' Mauvais modèle
					e.Cancel = True
					Exit Sub
				End If

			ElseIf _NumModele = NumeroModeleDocument.Modele2 Then
				' ok
			Else
				' Mauvais modèle
				e.Cancel = True
				Exit Sub
			End If

			' A la 1ère édition, fact.EditionAppelCotisation.DernierSuivi.Rang                       = 0
			' A la 2ème édition, fact.EditionAppelCotisation.DernierSuivi.Rang				   = 1
			' A la 10ème édition, fact.EditionAppelCotisation.DernierSuivi.Rang                      = 9
			If e.ModeEdition = ModeEditionDocument.EditionHistorique Then
				' Historical mode reproduces the date and rank stored for that earlier print.
				dtEdit = e.EditHistoView.DateHeureEdition
				rang = e.EditHistoView.Rang
			Else
				dtEdit = Date.Now
				' A new print takes the next rank after the last one recorded. For example, if the
				' last recorded rank is 1, this letter becomes rank 2.
				rang = CType(fact.EditionAppelCotisation.DernierSuivi.Rang + 1, Byte)
			End If

			' ---------------------------
			With e.Document
				.FormFieldSetValue("Annee", fact.Annee.Notation4Chiffres)
				.FormFieldSetValue("Rang", "{0}".ToFormatInvariant(rang))
				' Gives the French ordinal suffix: rank 1 prints "1er", any other rank prints
				' "2ème", "3ème" and so on.
				If rang = 1 Then
					.FormFieldSetValue("Indice", "er")
				Else
					.FormFieldSetValue("Indice", "ème")
				End If
				.FormFieldSetValue("Cheptel", cheptel)
				.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)
				.FormFieldSetValue("DtEdition", dtEdit.ToShortDateString)
				.FormFieldSetValue("Annee1", fact.Annee.Notation4Chiffres)

				Dim suivis As EditHistoSuiviFactCollection = fact.EditionAppelCotisation.Suivis
				' The history is sorted by rank so the sentence lists the sends in the order they
				' were made.
				Dim listeEnvois As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(suivis.OrderBy(Function(suiv) suiv.Rang))
				Dim mails_string As New System.Text.StringBuilder
				' Builds one sentence: rank 0 is the initial send date, rank 1 adds "suivi d'un
				' rappel le", and later ranks add "et le".
				For Each suivis_old In listeEnvois
					If suivis_old.Rang = 0 Then
						mails_string.Append(suivis_old.DateHeureEdition.ToShortDateString)
					ElseIf suivis_old.Rang = 1 Then
						mails_string.Append(" suivi d'un rappel le " & suivis_old.DateHeureEdition.ToShortDateString)
					Else
						mails_string.Append(" et le " & suivis_old.DateHeureEdition.ToShortDateString)
					End If
					' Stops at the rank just before this letter, so this print and any later ones
					' are left out. For example, at rank 2 the text is "d0 suivi d'un rappel le
					' d1".
					If suivis_old.Rang = rang - 1 Then
						Exit For
					End If
				Next
				.FormFieldSetValue("ListeEnvois", mails_string.ToString())

				' The due date is the print date plus the delay that Cotisation returns for this
				' rank, so a reprint in historical mode keeps its original deadline.
				.FormFieldSetValue("DtLimite1", dtEdit.AddDays(CType(Cotisation.DonneDelaiPaiementRappel(rang), Double)).ToShortDateString)

				' Shows the amount still unpaid on the invoice, with two decimals.
				.FormFieldSetValue("SommeAPayer", fact.RestePayer.ToCurrencyString(2))
			End With
		End Sub

		''' <summary>
		''' Performs the same steps as Write2009 without the department and model check. It is
		''' Shared because it reads no instance field.
		''' </summary>
		Private Shared Sub Write2010_2012(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			Dim cotis As Cotisation = e.DataEntity
			Dim fact As Facture = cotis.Facture
			Dim cheptel As String
			Dim adresse As GallaTor.Objets.Core.IAdresse
			Dim dtEdit As Date
			Dim rang As Byte

			adresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, IAdresse))
			cheptel = fact.Tiers.FormattedNumeroTiers

			If fact.EditionAppelCotisation Is Nothing Then
				Throw New InvalidOperationException("Aucun historique d'édition n'a été trouvé pour la facture ID={0}.".ToFormatInvariant(fact.IdFacture))
			End If

			' The rank and date come from the stored print in historical mode; otherwise they
			' follow from the last recorded rank, as in Write2009.
			If e.ModeEdition = ModeEditionDocument.EditionHistorique Then
				dtEdit = e.EditHistoView.DateHeureEdition
				rang = e.EditHistoView.Rang
			Else
				dtEdit = Date.Now
				rang = CType(fact.EditionAppelCotisation.DernierSuivi.Rang + 1, Byte)
			End If

			' ---------------------------
			With e.Document
				.FormFieldSetValue("Annee", fact.Annee.Notation4Chiffres)

				' A la 1ère édition, fact.EditionAppelCotisation.DernierSuivi.Rang                       = 0
				' A la 2ème édition, fact.EditionAppelCotisation.DernierSuivi.Rang				   = 1
				' A la 10ème édition, fact.EditionAppelCotisation.DernierSuivi.Rang                      = 9
				.FormFieldSetValue("Rang", "{0}".ToFormatInvariant(rang))
				If rang = 1 Then
					.FormFieldSetValue("Indice", "er")
				Else
					.FormFieldSetValue("Indice", "ème")
				End If
				.FormFieldSetValue("Cheptel", cheptel)

				.FormFieldSetValue("NomEleveur", adresse.Destinataire1)
				.FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
				.FormFieldSetValue("CPVille", adresse.CodePostalCommune)
				.FormFieldSetValue("DtEdition", dtEdit.ToShortDateString)
				.FormFieldSetValue("Annee1", fact.Annee.Notation4Chiffres)

				Dim suivis As EditHistoSuiviFactCollection = fact.EditionAppelCotisation.Suivis
				Dim listeEnvois As EditHistoSuiviFactCollection = EditHistoSuiviFactCollection.NewInstance(suivis.OrderBy(Function(suiv) suiv.Rang))
				Dim mails_string As New System.Text.StringBuilder
				For Each suivis_old In listeEnvois
					If suivis_old.Rang = 0 Then
						mails_string.Append(suivis_old.DateHeureEdition.ToShortDateString)
					ElseIf suivis_old.Rang = 1 Then
						mails_string.Append(" suivi d'un rappel le " & suivis_old.DateHeureEdition.ToShortDateString)
					Else
						mails_string.Append(" et le " & suivis_old.DateHeureEdition.ToShortDateString)
					End If
					' Same cut-off as in Write2009: only sends before the current rank are listed.
					If suivis_old.Rang = rang - 1 Then
						Exit For
					End If
				Next
				.FormFieldSetValue("ListeEnvois", mails_string.ToString())

				' The deadline depends on the rank, so each later reminder can carry its own
				' delay.
				.FormFieldSetValue("DtLimite1", dtEdit.AddDays(CType(Cotisation.DonneDelaiPaiementRappel(rang), Double)).ToShortDateString)

				.FormFieldSetValue("SommeAPayer", fact.RestePayer.ToCurrencyString(2))
			End With
		End Sub

		''' <summary>
		''' Appelée avant la supression des données écrites par Me.OnDocumentDataWritten
		''' </summary>
		Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
			MyBase.OnDocumentResetWrittenData(e)
			' Reports the reset as handled by this document; no field is cleared here.
			e.Handled = True
		End Sub

#End Region
	End Class

End Namespace
