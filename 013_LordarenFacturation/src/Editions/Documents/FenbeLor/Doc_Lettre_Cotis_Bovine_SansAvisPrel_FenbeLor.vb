' Fills the 2014 Word template for a bovine contribution call letter meant for payers by direct
' debit who get no debit notice. Description accepts 2013 and 2014, but only 2014 gets a template
' and a writer. Write2014 fills the address and date fields and an envelope-stuffing note. It also
' queues up to three numbered complement paragraphs of three strings each and hands them out in
' order to nine fixed fields. Recap-mode editions are cancelled.
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Office
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References

Namespace Editions.Documents.FenbeLor
Friend NotInheritable Class Doc_Lettre_Cotis_Bovine_SansAvisPrel_FenbeLor
	Inherits LordarenWordDocument(Of Cotisation)

#Region "Propriétés"

	Public Overrides ReadOnly Property Description() As String
		Get
			Select Case _Annee
				Case 2013, 2014
					Return "Lettre - Appel Cotisation Bovine - Année {0}".ToFormatInvariant(_Annee)
				Case Else
					Return "!! ERROR !!"
			End Select
		End Get
	End Property

#End Region

#Region "Constructeurs"

	Public Sub New( _
			ByVal nombreExemplaires As Integer, _
			ByVal annee As Annee)

		MyBase.New(nombreExemplaires)

		If annee Is Nothing Then Throw New ArgumentNullException("annee")
		_Annee = annee

	End Sub

#End Region

#Region "Méthodes d'instance"

	Protected Overrides Sub OnLoadingDocuments( _
			ByVal e As LoadingDocumentsInteropEventArgs)

		If e Is Nothing Then Throw New ArgumentNullException("e")

		MyBase.OnLoadingDocuments(e)

		' For any other year the template name is left as the base call set it.
		If _Annee = 2014 Then
			e.ModeleFileName = ModeleDirectory & "\Cotisation\2014\COTIS_RALLADOR_Courrier Bovins 2014 - Sans avis prélèvement.doc"
		End If

	End Sub

	Protected Overrides Sub OnDocumentBeginWriteData( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

		If e Is Nothing Then Throw New ArgumentNullException("e")

		MyBase.OnDocumentBeginWriteData(e)

		' When the year is 2014, Write2014 returns True on both of its paths, so Handled becomes
		' True whether the letter is written or cancelled.
		If e.ModeEdition = ModeEditionDocument.Recapitulatif Then
			e.Cancel = True
			e.Handled = True
		ElseIf _Annee = 2014 Then
			e.Handled = Write2014(e)
		End If

	End Sub
	Private Shared Function Write2014( _
			ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument)) As Boolean

		Dim c As Cotisation = e.DataEntity
		Dim f As Facture = c.Facture
		Dim adr As IAdresse = If(c.Tiers.AdresseCourrier, DirectCast(c.Tiers, IAdresse))

		Dim tiers As String = f.Tiers.FormattedNumeroTiers
		' CType throws InvalidCastException if the invoice's tiers is not a Cheptel. The result is
		' the livestock book edition for the year before the contribution, or Nothing, and the
		' optional note and paragraph depend on it.
		Dim histoBovin As HistoBelterexEdit = CType(f.Tiers, Cheptel).EditionsBelterex.GetLastEditionLivreBovin(c.Annee - 1, True)

		Dim dpt As Departement = c.NumeroTiers.ToDepartement

		' The letter is written only for direct-debit contributions, and is skipped when the
		' invoice has a title while editing in Title mode. Every other case cancels the edition.
		If c.EstPrelevement And Not (f.HasTitre And e.ModeEdition = ModeEditionDocument.Titre) Then
			With e.Document

				Dim telSuivi As String = "01.23.45.67.89"

				' The note joins up to three tags with " - ". An invoice with a 12-page book and
				' no electronic notification gives "Env.Ret. - LB <previous year> (pg: 12) - Info.
				' Internet".
				Dim infoDoc As String = String.Empty
				If f.EstFacture Then
					infoDoc = "Env.Ret."
				End If
				If histoBovin IsNot Nothing Then
					If Not String.IsNullOrEmpty(infoDoc) Then
						infoDoc &= " - "
					End If
					infoDoc &= "LB {0} (pg: {1})".ToFormatInvariant(c.Annee - 1, histoBovin.NombrePages)
				End If
				If Not c.AdherantNotificationElectronique Then
					If Not String.IsNullOrEmpty(infoDoc) Then
						infoDoc &= " - "
					End If
					infoDoc &= "Info. Internet"
				End If

				.FormFieldSetValue("InfoMiseSousPli", infoDoc)

				' A duplicate reprints the recorded edition date, and every other mode prints
				' today's date.
				If e.ModeEdition = ModeEditionDocument.Duplicata Then
					.FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
				Else
					.FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
				End If

				.FormFieldSetValue("Cheptel", tiers)
				.FormFieldSetValue("NomEleveur", adr.Destinataire1)
				.FormFieldSetValue("Adresse", adr.AdresseSeuleFormatted.ToPrintString)
				.FormFieldSetValue("CPVille", adr.CodePostalCommune)


				' Each block is a numbered title and two lines, and numbering starts at 2. With no
				' book, department 68 and no electronic notification, the titles are "2." and
				' "3.", and the third block's fields stay empty.
				Dim pos As Integer = 2
				Dim queue As New Queue(Of String)
				If histoBovin IsNot Nothing Then
					queue.Enqueue(
						("{0}." & vbTab & "Votre livre des bovins et votre récapitulatif fiscal pour 2013.").ToFormatInvariant(pos))
					queue.Enqueue("Le livre des bovins et le récapitualitif fiscal vous sont envoyés par défaut pour " & _
							"l'année 2013 (01/01 au 31/12).")
					queue.Enqueue( _
						"Depuis 2011, nous vous proposons de vous envoyer ces documents à un autre moment de " & _
							"l'année, en fonction de vos besoins, en particulier comptables. Si vous êtes intéressé, merci de nous " & _
							"contacter au " & telSuivi & ".")

					pos += 1
				End If

				If dpt = 68 Then
					queue.Enqueue(("{0}." & vbTab & "Une information concernant la réorganisation du service identification.").ToFormatInvariant(pos))
					queue.Enqueue("A partir du 10/02/2014, le service identification s'est réorganisé et de nouveaux interlocuteurs sont à votre dispositon.")
					queue.Enqueue("Le courrier ci-joint vous précise tous les détails de cette réorganisation. Merci d'en prendre bonne note.")

					pos += 1
				End If

				If Not c.AdherantNotificationElectronique Then
					queue.Enqueue(("{0}." & vbTab & "Une information concernant la notification électronique.").ToFormatInvariant(pos))
					queue.Enqueue("A partir du 01/01/2014, l'accès à la notification électronique est inclus dans la cotisation bovine.")
					queue.Enqueue("Nous vous invitons à nous contacter si vous êtes intéressé par ce service.")
				End If


				' Each field takes the next queued string or an empty one, so unused slots are
				' cleared. The nine fields exactly hold the three possible blocks.
				Dim str As String = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement1Titre", str)
				str = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement1A", str)
				str = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement1B", str)
				str = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement2Titre", str)
				str = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement2A", str)
				str = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement2B", str)
				str = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement3Titre", str)
				str = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement3A", str)
				str = String.Empty
				If queue.Count > 0 Then
					str = queue.Dequeue
				End If
				.FormFieldSetValue("Complement3B", str)

				' Only invoice types "F" and "P" set the closing line, and any other type leaves
				' the template's field as it is.
				If c.TypeFacture = "F" Then
					.FormFieldSetValue("Salutations", "Dans l’attente de la réception de votre cotisation et restant")
				ElseIf c.TypeFacture = "P" Then
					.FormFieldSetValue("Salutations", "Restant")
				End If

				.FormFieldSetValue("TelIPG", "01.23.45.67.89")

			End With

			Return True
		Else
			e.Cancel = True
			Return True
		End If

	End Function
	Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

		MyBase.OnDocumentResetWrittenData(e)

		' The reset is marked handled after the base reset has run.
		e.Handled = True

	End Sub

#End Region

#Region "Variables privées"

	''' <summary>
	''' Set once by the constructor and never Nothing. It selects both the template and Write2014.
	''' </summary>
	Private ReadOnly _Annee As Annee

#End Region

End Class
End Namespace
