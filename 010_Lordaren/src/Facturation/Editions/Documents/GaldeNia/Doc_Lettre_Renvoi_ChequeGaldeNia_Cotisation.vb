' Fills a Word letter returning a cheque for an invoice that carries a contribution complement,
' from one fixed template. Invoices without a complement are cancelled. Otherwise the totals are
' recalculated, and the letter receives identifiers, dates, the mailing address, the invoice total
' and the CVO share of the complement. That CVO amount comes from the transfer contribution when
' the complement's CVO was withdrawn. It also decides whether Montant3 shows the full total or the
' total minus that share. Handled is set on every path.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions

Namespace Facturation.Editions.Documents.GaldeNia

    Friend NotInheritable Class Doc_Lettre_Renvoi_ChequeGaldeNia_Cotisation
        Inherits LordarenWordDocument(Of Facture)

#Region " Constructeur(s) "

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

#End Region

#Region " SPECIFICS to Lordaren Document "

#Region " Propriétés "

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Renvoi chèque - Organisme Exemple"
            End Get
        End Property

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' The template path is built from the base class's ModeleDirectory.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnLoadingDocuments(e)

            e.ModeleFileName =
                ModeleDirectory & "\Facturation\CAIAE_Lettre renvoi cheque - Cotisation.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(
            e As DocumentWriteDataEventArgs(Of Facture, WordDocument))

            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)

            Dim facture = e.DataEntity

            ' With no complement there is nothing to print, so the event is cancelled, but Handled
            ' is still set below.
            If Not facture.HasComplementCotisation Then
                ' !! PAS DE COMPLEMENT COTISATION !!

                e.Cancel = True

            Else
                Dim complementCotis = facture.ComplementCotisation
                Dim totalFacture = facture.Total

                ' A withdrawn CVO is read from the linked transfer contribution, otherwise from
                ' the complement itself. The result feeds both Montant3 and MontantCIE.
                Dim cvoComplementCotis = If(
                                complementCotis.HasCvoRetiree,
                                complementCotis.CotisationTransfertAtm.CvoTotal,
                                complementCotis.CvoTotal)

                Dim cheptel = facture.Tiers.FormattedNumeroTiers
                Dim coordEleveur As IAdresse = facture.Tiers.AdresseCourrier
                ' Falls back to the tiers' own address when no mailing address is recorded.
                If coordEleveur Is Nothing Then coordEleveur = facture.Tiers

                ' Totaux à jour
                facture.RecalculTotaux()

                ' Edition lettre anomalie
                Dim dateEdit As Date = If(
                    facture.EditionLettreAnomalie Is Nothing,
                    Date.Now,
                    facture.EditionLettreAnomalie.SuiviInitial.DateHeureEdition)

                ' ORDRE DES AFFECTIONS IMPORTANT

                With e.Document
                    ' --- Numero piece
                    .FormFieldSetValue("NumPiece", facture.LibelleNumeroOrdreComplet())

                    ' --- Numero Cheptel
                    .FormFieldSetValue("NumTiers", cheptel)

                    ' --- Date saisie
                    .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString())

                    ' --- Libelle prestation
                    .FormFieldSetValue("LibPrestation", facture.LibelleTypePrestation())

                    ' --- Date de l'edition
                    .FormFieldSetValue("DtEdition", dateEdit.ToShortDateString)

                    ' --- Coordonnées
                    .FormFieldSetValue("NomEleveur", coordEleveur.Destinataire1)
                    .FormFieldSetValue("Adresse", coordEleveur.AdresseSeuleFormatted.ToPrintString)
                    .FormFieldSetValue("CPVille", coordEleveur.CodePostalCommune)

                    ' --- Montants concernes
                    .FormFieldSetValue("Montant", totalFacture.Ttc.ToCurrencyString)
                    .FormFieldSetValue("Montant2", totalFacture.Ttc.ToCurrencyString)

                    ' --- Retiree si non applicable
                    If complementCotis.HasCvoRetiree Then
                        ' With a withdrawn CVO the full total is shown. Otherwise the complement's
                        ' CVO including tax is subtracted: a total of 120.00 and a CVO of 20.00
                        ' give 100.00.
                        .FormFieldSetValue("Montant3", totalFacture.Ttc.ToCurrencyString)
                    Else
                        .FormFieldSetValue("Montant3", (totalFacture.Ttc - cvoComplementCotis.Ttc).ToCurrencyString)
                    End If
                    ' The CVO share is printed in both branches, whichever source it came from.
                    .FormFieldSetValue("MontantCIE", cvoComplementCotis.Ttc.ToCurrencyString)

                    ' --- Exercice
                    .FormFieldSetValue("Exercice", facture.Annee.Notation4Chiffres)
                    ' Both exercise fields take the invoice year in four digits.
                    .FormFieldSetValue("Exercice1", facture.Annee.Notation4Chiffres)
                End With
            End If

            e.Handled = True
        End Sub

        ''' <summary>
        ''' Reset only marks the event handled after the base call.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)

            e.Handled = True
        End Sub

#End Region

#End Region

    End Class

End Namespace
