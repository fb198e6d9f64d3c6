' Fills the letter that tells a herd its C.I.E cotisation has moved to the A.T.M after a reduction
' of revenue (DR). For each invoice it gathers the complementary cotisation, that cotisation's ATM
' transfer cotisation, the DR liquidation and the initial title. If the liquidation or the title
' is missing, it shows a critical message and leaves the phase unhandled. Otherwise it recomputes
' totals, picks the edition date, maps the species code to a label and fills form fields, several
' of which repeat the same value at different places in the template.
Imports Lordaren.Core.Editions
Imports Lordaren.ComptaMuse.Objets
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions

Namespace Facturation.Editions.Documents.GaldeNia
    Friend NotInheritable Class Doc_LettreAbandonCieSuiteDRGaldeNia
        Inherits BaseMultiDepartementWordDocument(Of Facture)

#Region " Déclarations. "

        Private ReadOnly _Annee As Annee
#End Region ' Déclarations.

#Region " Constructeurs/destructeurs. "

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            MyBase.New(nombreExemplaires)

            ' Description reads _Annee.Notation4Chiffres, so a null year is rejected at
            ' construction.
            If annee Is Nothing Then Throw New ArgumentNullException(NameOf(annee))

            ' Initialisation des propriétés privées.
            _Annee = annee
        End Sub

#End Region ' Constructeurs/destructeurs.

#Region " Propriétés. "

        Public Overrides ReadOnly Property Description As String
            Get
                ' The year passed at construction is used only here; the letter's fields take the
                ' invoice's own year.
                Return "Lettre d'information - Transfert de la C.I.E à l'A.T.M - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
            End Get
        End Property

#End Region ' Propriétés.

#Region " Méthodes. "

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnLoadingDocuments(e)

            e.ModeleFileName = Me.ModeleDirectory & "\Facturation\LANRANEX - Lettre information - Transfert C.I.E à ATM suite DR.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facture, GallaTor.Office.Interop.WordDocument))

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnDocumentBeginWriteData(e)

            Dim objFacture As Facture = e.DataEntity
            Dim objCotisation As Cotisation = e.DataEntity.ComplementCotisation
            Dim objTypeCotisation As TypeCotisation = objCotisation.TypeCotisation
            Dim objCotisationAtm As Cotisation = objCotisation.CotisationTransfertAtm
            ' The letter goes to the mailing address of the cotisation's tiers, not to the invoice
            ' address.
            Dim adrDestinataire As GallaTor.Objets.Core.IAdresse = objCotisation.Tiers.AdresseCourrier
            Dim recMuseDR As Liquidation = objFacture.MuseDiminutionRecetteCVO
            Dim recTitreMuse As TitreMuse = objFacture.TitreMuse

            Dim strNumeroCheptel As String = objFacture.Tiers.FormattedNumeroTiers

            ' Both lookups are checked before any field is written, so a failed check leaves the
            ' template empty; the message names the herd number.
            If recMuseDR Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Edition impossible !", "L'édition de la lettre d'abandon de C.I.E n'est pas possible pour le tiers {0} car aucune diminution de recette de C.I.E n'a pu être chargée.", strNumeroCheptel)
                e.Handled = False
                Exit Sub
            End If

            If recTitreMuse Is Nothing Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Edition impossible !", "L'édition de la lettre d'abandon de C.I.E n'est pas possible pour le tiers {0} car aucun titre initial n'a pu être chargé.", strNumeroCheptel)
                e.Handled = False
                Exit Sub
            End If

            ' This amount is taken before RecalculTotaux runs, so it uses the totals as loaded.
            ' For example, TTC 120.00 with a CVO of 20.00 gives 100.00; without CVO the full
            ' 120.00 is used. The value fills Montant, Montant2 and Montant3.
            Dim decMontantDR As Decimal = If(objFacture.HasCvo, objFacture.Net.Ttc - objFacture.CvoTotal.Ttc, objFacture.Net.Ttc)

            ' Recalcul des totaux de la facture
            objFacture.RecalculTotaux()

            ' Détermination de la date d'édition.
            Dim datDateEdition As Date

            ' A reprint reuses the date of the first printing of this letter; the current date is
            ' used only when no printing is recorded.
            If objFacture.EditionLettreAbandonCvo Is Nothing Then
                datDateEdition = Date.Now
            Else
                datDateEdition = objFacture.EditionLettreAbandonCvo.SuiviInitial.DateHeureEdition
            End If

            Dim strEspece As String = objTypeCotisation.Espece.ValRef
            Dim strEspeceInString As String

            ' Only BO and OC have labels; any other species code writes #ERROR# into the three
            ' Espece fields.
            Select Case strEspece
                Case "BO"
                    strEspeceInString = "bovine"
                Case "OC"
                    strEspeceInString = "ovine / caprine"
                Case Else
                    strEspeceInString = "#ERROR#"
            End Select

            With e.Document
                .FormFieldSetValue("Cheptel", strNumeroCheptel)
                .FormFieldSetValue("Espece1", strEspeceInString)
                .FormFieldSetValue("Annee1", objFacture.Annee.Notation4Chiffres)
                .FormFieldSetValue("NomEleveur", adrDestinataire.Destinataire1)
                .FormFieldSetValue("Adresse", adrDestinataire.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adrDestinataire.CodePostalCommune)
                .FormFieldSetValue("DtEdition", datDateEdition.ToShortDateString)
                .FormFieldSetValue("DtTitreInit", recTitreMuse.DateTitre.ToShortDateString)
                .FormFieldSetValue("Espece2", strEspeceInString)
                .FormFieldSetValue("Annee2", objFacture.Annee.Notation4Chiffres)
                .FormFieldSetValue("NumeroTitreInit1", recTitreMuse.Lettrage)
                ' Sums the TTC of the complementary cotisation and of the ATM cotisation, e.g.
                ' 80.00 + 40.00 gives 120.00.
                .FormFieldSetValue("MontantCot", (objCotisation.TotalTtc + objCotisationAtm.TotalTtc).ToCurrencyString(2))
                .FormFieldSetValue("MontantCvoHT", objCotisationAtm.TotalHT.ToCurrencyString(2))
                .FormFieldSetValue("Annee4", objFacture.Annee.Notation4Chiffres)
                ' This amount comes from the DR liquidation itself, not from the invoice-derived
                ' decMontantDR used in the Montant fields.
                .FormFieldSetValue("MontantDR", recMuseDR.MontantTtc.ToCurrencyString(2))
                .FormFieldSetValue("DernierJourAnnee", objFacture.Annee.DernierJour.ToShortDateString)
                .FormFieldSetValue("NumeroDR", recMuseDR.Lettrage)
                .FormFieldSetValue("Espece3", strEspeceInString)
                .FormFieldSetValue("Annee3", objFacture.Annee.Notation4Chiffres)
                .FormFieldSetValue("Montant", decMontantDR.ToCurrencyString(2))
                .FormFieldSetValue("NumeroTitreInit2", recTitreMuse.Lettrage)
                .FormFieldSetValue("Montant2", decMontantDR.ToCurrencyString(2))
                .FormFieldSetValue("MontantCvoTtc2", objCotisationAtm.CvoTotal.Ttc.ToCurrencyString(2))
                .FormFieldSetValue("Montant3", decMontantDR.ToCurrencyString(2))
            End With

            ' Signalement de la prise en charge de cette phase du process.
            e.Handled = True
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            ' Reset clears no fields and only marks the phase as handled.
            e.Handled = True
        End Sub

#End Region ' Méthodes.

    End Class
End Namespace
