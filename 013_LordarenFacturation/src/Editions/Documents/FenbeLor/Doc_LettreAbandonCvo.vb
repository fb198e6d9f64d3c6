' Fills a Word letter for one invoice telling the breeder that the CVO part of the contribution is
' transferred to the ATM. OnDocumentBeginWriteData recalculates the invoice totals. It then
' collects the species, the amounts, and the dates of the initial call and its reminders from the
' contribution-call edition history, and writes them into named form fields. The year given to the
' constructor appears only in Description.
Imports Lordaren.Core
Imports Lordaren.Core.Editions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Exceptions




Namespace Editions.Documents.FenbeLor

    Friend NotInheritable Class Doc_LettreAbandonCvo
        Inherits BaseMultiDepartementWordDocument(Of Facture)
        Private ReadOnly _Annee As Annee


        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            MyBase.New(nombreExemplaires)
            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            _Annee = annee
        End Sub


        Public Overrides ReadOnly Property Description As String
            Get
                Return "Lettre d'information - Transfert de la C.V.O à l'A.T.M - Année {0}".ToFormatInvariant(_Annee)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)

            e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE - Lettre information - Transfert CVO à ATM.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentBeginWriteData(e)


            ' Variables originelles de la cotisation et du type
            Dim factureCourante = e.DataEntity
            ' The complement contribution, its type and its ATM transfer part are read without
            ' null checks, so the invoice must carry all three.
            Dim cotisationComplement = e.DataEntity.ComplementCotisation
            Dim typeCot = cotisationComplement.TypeCotisation
            Dim cotisationAtm = cotisationComplement.CotisationTransfertAtm


            Dim numcheptel = factureCourante.Tiers.FormattedNumeroTiers
            factureCourante.RecalculTotaux()
            ' The amount due excludes the CVO. For example, a net of 120.00 TTC with a CVO of
            ' 20.00 TTC gives 100.00. It is read after RecalculTotaux, so it uses the recalculated
            ' totals.
            Dim montantAPayer = If(factureCourante.HasCvo, factureCourante.Net.Ttc - factureCourante.CvoTotal.Ttc, factureCourante.Net.Ttc)
            ' Reuses the first print date of an existing abandon-letter edition, otherwise the
            ' current time, so the date stays stable once such an edition exists.
            Dim dtEdition = If(factureCourante.EditionLettreAbandonCvo Is Nothing, DateTime.Now, factureCourante.EditionLettreAbandonCvo.SuiviInitial.DateHeureEdition)
            Dim espece As String
            ' Sets the text printed in the three Espece fields: BO gives bovine, OC gives ovine /
            ' caprine, and any other code prints the #ERROR# marker.
            Select Case typeCot.Espece.ValRef
                Case "BO"
                    espece = "bovine"
                Case "OC"
                    espece = "ovine / caprine"
                Case Else
                    espece = "#ERROR#"
            End Select

            Dim dtEnvoiInit = String.Empty
            Dim nbRappels = String.Empty
            Dim sb As New Text.StringBuilder
            ' History entries are walked in Rang order. Rank 0 supplies the initial sending date,
            ' rank 1 starts the reminder list, and each later rank adds a comma and its date.
            ' Ranks 0, 1 and 2 give the rank 0 date in DtEnvoiInit and "d1, d2" in DatesRappel.
            ' With no rank 0 entry, DtEnvoiInit stays empty.
            For Each viewFact In factureCourante.EditionAppelCotisation.EditHistoViewCollection.OrderBy(Function(ed) ed.Rang)
                Select Case viewFact.Rang
                    Case 0
                        dtEnvoiInit = viewFact.DateHeureEdition.ToShortDateString()
                    Case 1
                        sb.Append(viewFact.DateHeureEdition.ToShortDateString())
                    Case Else
                        sb.Append(", " & viewFact.DateHeureEdition.ToShortDateString())
                End Select
            Next
            ' The reminder count is the number of tracking entries minus one for the initial
            ' sending; for example, 3 entries give 2.
            nbRappels = (factureCourante.EditionAppelCotisation.Suivis.Count - 1).ToNumberString

            ' Application des données
            Dim wd = e.Document

            wd.FormFieldSetValue("Cheptel", numcheptel)
            wd.FormFieldSetValue("Espece1", espece)
            wd.FormFieldSetValue("Annee1", factureCourante.Annee.Notation4Chiffres)

            wd.FormFieldSetValue("NomEleveur", factureCourante.Destinataire1)
            wd.FormFieldSetValue("Adresse", factureCourante.AdresseSeuleFormatted.ToPrintString)
            wd.FormFieldSetValue("CPVille", factureCourante.CodePostalCommune)

            wd.FormFieldSetValue("DtEdition", dtEdition.ToShortDateString())
            wd.FormFieldSetValue("DtEnvoiInit", dtEnvoiInit)

            wd.FormFieldSetValue("Espece2", espece)
            wd.FormFieldSetValue("Annee2", factureCourante.Annee.Notation4Chiffres)
            ' The printed contribution is the complement total TTC plus the ATM transfer total
            ' TTC, for example 80.00 + 20.00 = 100.00.
            wd.FormFieldSetValue("MontantCot", (cotisationComplement.TotalTtc + cotisationAtm.TotalTtc).ToCurrencyString(2))
            wd.FormFieldSetValue("MontantCvo", cotisationAtm.TotalHT.ToCurrencyString(2))
            wd.FormFieldSetValue("MontantCvoTTC", cotisationAtm.TotalTtc.ToCurrencyString(2))

            wd.FormFieldSetValue("NbRappel", nbRappels)
            wd.FormFieldSetValue("DatesRappel", sb.ToString())

            wd.FormFieldSetValue("Espece3", espece)
            wd.FormFieldSetValue("Annee3", factureCourante.Annee.Notation4Chiffres)
            wd.FormFieldSetValue("Montant", montantAPayer.ToCurrencyString(2))
            wd.FormFieldSetValue("Montant2", montantAPayer.ToCurrencyString(2))
            ' This CVO amount comes from the transfer contribution's own CvoTotal, while Montant
            ' and Montant2 use the invoice totals computed above.
            wd.FormFieldSetValue("MontantCvo2", cotisationAtm.CvoTotal.Ttc.ToCurrencyString(2))

            e.Handled = True
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class
End Namespace
