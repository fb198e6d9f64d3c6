' Fills a Word letter for a sheep or goat breeder that announces that year's ovine/caprine
' contribution, with one template and one writing routine per year from 2016 to 2020. The year
' given to the constructor is stored once and drives three hooks in turn: Description builds the
' label, OnLoadingDocuments picks the template file, and OnDocumentBeginWriteData sends the
' Cotisation to the matching WriteYYYY method. Each write method reads the Cotisation, its Facture
' and its Tiers address and pushes text into named form fields of the loaded template. Export mode
' writes nothing, and resetting written data only marks the event handled. To add a year, extend
' all three hooks and add a write method.
Option Strict On
Option Explicit On

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions
Imports GallaTor.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions
Imports GallaTor.Extensions
Imports Lordaren.Objets.Cheptel
Imports Lordaren.Objets
Imports GallaTor.Objets.Core

Namespace Facturation.Editions.Documents.GaldeNia

    ''' <summary>
    ''' LETTRE PRESSE vers Eleveur Ovin ou Caprin - Appel Cotisation Ovine/Caprine
    ''' </summary>
    Friend NotInheritable Class Doc_Lettre_Cotis_OvineCaprine_GaldeNia
        Inherits LordarenWordDocument(Of Cotisation)

#Region "Constructor"

        ''' <summary>
        ''' Fixed for the object's lifetime, so the label, the template and the write routine always
        ''' refer to the same year.
        ''' </summary>
        Private ReadOnly _Annee As Annee

        ''' <summary>
        ''' nombreExemplaires goes straight to the base class untouched. The year is required, and a
        ''' null year is rejected before it is stored.
        ''' </summary>
        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            MyBase.New(nombreExemplaires)

            ' VB requires MyBase.New to be the first statement, so this check can only run after
            ' the base object is built. It still stops construction before _Annee can be left
            ' Nothing.
            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            _Annee = annee
        End Sub

#End Region

        ''' <summary>
        ''' The text is built from the stored year, formatted with Notation4Chiffres. For example,
        ''' an Annee of 2018 gives "Lettre - Appel Cotisation Ovine/Caprine - Année " followed by
        ''' that four-digit notation.
        ''' </summary>
        Public Overrides ReadOnly Property Description() As String
            Get
                ' The Annee value is compared directly against integer literals here. The same
                ' 2016 to 2020 list appears in OnLoadingDocuments and OnDocumentBeginWriteData,
                ' and the three lists must be kept in step.
                Select Case _Annee
                    Case 2016, 2017, 2018, 2019, 2020
                        Return "Lettre - Appel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
                    ' Any year outside the five listed cases gets this fixed marker text instead
                    ' of a real label.
                    Case Else
                        Return "!! ERROR !!"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Picks the Word template for the stored year. A year outside 2016 to 2020 matches no
        ''' branch and leaves ModeleFileName as the base call set it.
        ''' </summary>
        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            ' The base runs first, so the assignment below replaces whatever template name the
            ' base put into e.
            MyBase.OnLoadingDocuments(e)

            ' The path is ModeleDirectory, then "\Cotisation\<year>\", then a file name carrying
            ' the same year. For 2018 this gives ModeleDirectory &
            ' "\Cotisation\2018\COTIS_LANRANEX_Courrier Ovins-Caprins 2018.doc".
            If _Annee = 2016 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2016\" & "COTIS_LANRANEX_Courrier Ovins-Caprins 2016.doc"
            ElseIf _Annee = 2017 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2017\" & "COTIS_LANRANEX_Courrier Ovins-Caprins 2017.doc"
            ElseIf _Annee = 2018 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2018\" & "COTIS_LANRANEX_Courrier Ovins-Caprins 2018.doc"
            ElseIf _Annee = 2019 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2019\" & "COTIS_LANRANEX_Courrier Ovins-Caprins 2019.doc"
            ElseIf _Annee = 2020 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2020\" & "COTIS_LANRANEX_Courrier Ovins-Caprins 2020.doc"
            End If
        End Sub

        ''' <summary>
        ''' Entry point for writing one Cotisation into the opened template. It stops early in
        ''' export mode and otherwise passes to the write method for the stored year.
        ''' </summary>
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentBeginWriteData(e)

            ' In export mode the letter is not filled at all. Both Cancel and Handled are set
            ' before returning, so none of the year routines run.
            If e.ModeEdition = ModeEditionDocument.Export Then
                e.Cancel = True
                e.Handled = True
                Exit Sub '------------------------------------------>
            End If

            ' Handled is set only after a year routine has completed. For a year outside the list,
            ' nothing is written and Handled keeps whatever value the base call left.
            If _Annee = 2016 Then
                Write2016(e)
                e.Handled = True
            ElseIf _Annee = 2017 Then
                Write2017(e)
                e.Handled = True
            ElseIf _Annee = 2018 Then
                Write2018(e)
                e.Handled = True
            ElseIf _Annee = 2019 Then
                Write2019(e)
                e.Handled = True
            ElseIf _Annee = 2020 Then
                Write2020(e)
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Fills the 2016 template in five steps: the sub-mailing field, the date, the address
        ''' block, the payment sentence, then the census sentence and the ovine and caprine counts.
        ''' The fields are filled in a fixed order, and the date depends on the edition mode.
        ''' </summary>
        Private Shared Sub Write2016(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            'ENTITES
            Dim cotisation As Cotisation = e.DataEntity
            ' The herd number shown on the letter comes from the invoice's Tiers, while the postal
            ' address comes from the Cotisation's own Tiers.
            Dim facture As Facture = cotisation.Facture
            Dim adresse As IAdresse = cotisation.Tiers.AdresseCourrier
            Dim cheptel As String = facture.Tiers.FormattedNumeroTiers

            'EDITION DU COURRIER
            With e.Document

                ' This field is always written as an empty string, so the template's placeholder
                ' never reaches the printed letter.
                .FormFieldSetValue("InfoMiseSousPli", String.Empty)
                ' On a re-edition the date recorded in the edit history is printed, so a reprint
                ' keeps the original letter date. Any other mode prints today's date in the
                ' current culture's short date format.
                If e.ModeEdition = ModeEditionDocument.ReEdition Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString) 'DATE
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString) 'DATE
                End If

                ' Each name passed to FormFieldSetValue refers to a form field in the template
                ' chosen by OnLoadingDocuments for this year.
                .FormFieldSetValue("Cheptel", cheptel) 'CHEPTEL
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1) 'NOM
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString) 'ADRESSE AVEC RETOURS LIGNES
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune) 'CODE POSTAL ET VILLE

                ' Starts empty, so a TypeFacture other than "F" or "P" still writes
                ' LibelleAppelCotis, but as an empty field.
                Dim typePaiement As String = String.Empty
                ' "F" produces a pay-by wording that uses the invoice payment deadline. "P"
                ' produces a direct-debit wording that uses the settlement date of the invoice's
                ' DemandeFacturation.
                If cotisation.TypeFacture = "F" Then
                    typePaiement = "l’appel de cotisation ovine/caprine pour l’année 2016 à régler avant le {0}".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
                ElseIf cotisation.TypeFacture = "P" Then
                    ' The debit date is read through facture.DemandeFacturation, so this branch
                    ' depends on that object being present, while the "F" branch does not.
                    typePaiement = "l'avis de prélèvement de votre cotisation ovine/caprine 2016, dont la somme sera prélevée sur votre compte le {0}".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
                End If
                ' Written after the branches, so exactly one LibelleAppelCotis value is set per
                ' letter, whichever branch ran.
                .FormFieldSetValue("LibelleAppelCotis", typePaiement)

                ' Unlike the herd figures below, this count is formatted with the parameterless
                ' ToNumberString overload.
                .FormFieldSetValue("NbDocCirc", cotisation.NombreDocumentCirculationOC.ToNumberString) 'DOCS PRESENTÉS

                Dim infoDernierRec As String
                Dim dateRecensement As Date
                ' With no census year on record, a fixed sentence about a flat 5,00 € HT amount
                ' replaces the census explanation.
                If cotisation.AnneeRecensementOC Is Nothing Then
                    infoDernierRec = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.V.O Equarissage est par conséquent " & _
                                     "basée sur un forfait de 5,00 € HT."
                Else
                    ' The date is the day after the census year's DernierJour. If
                    ' AnneeRecensementOC is 2015 and its DernierJour is 31/12/2015,
                    ' dateRecensement becomes 01/01/2016.
                    dateRecensement = cotisation.AnneeRecensementOC.DernierJour.AddDays(1)
                    ' The placeholders use year + 1, that first-day date, and the year itself. For
                    ' a 2015 census, the text names the 2016 census, adults present on the first
                    ' day of 2016, and animals fattened in 2015.
                    infoDernierRec = ("A ce jour, le dernier recensement que vous nous avez transmis correspond à celui de {0} (Adultes présents au {1} + " & _
                                     "animaux engraissés en {2}). Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.").ToFormatInvariant((cotisation.AnneeRecensementOC + 1).Notation4Chiffres, dateRecensement.ToShortDateString, cotisation.AnneeRecensementOC.Notation4Chiffres)
                End If
                ' InfoDernierRec is written in both branches, so the field is never left holding
                ' template text.
                .FormFieldSetValue("InfoDernierRec", infoDernierRec)

                ' The ovine counts are formatted with argument 0, and the UBE figures below use
                ' argument 2. Breeding ewes are split into milk and meat, followed by animals
                ' fattened the previous year and the total of breeders.
                .FormFieldSetValue("REOVLA", cotisation.OvinsLaitReproducteurs.ToNumberString(0)) '2016-Cheptel
                .FormFieldSetValue("REOVVI", cotisation.OvinsViandeReproducteurs.ToNumberString(0)) ' 2016-Cheptel
                .FormFieldSetValue("ENGOVI", cotisation.OvinsEngraissesAnneePassee.ToNumberString(0))  '2015-Cheptel
                .FormFieldSetValue("REOV", cotisation.TotalOvinsReproducteurs.ToNumberString(0))
                ' Three UBE values follow: one for breeders, one for fattening and one for the
                ' ovine total. Each is read ready-made from the Cotisation and none is computed in
                ' this class.
                .FormFieldSetValue("UbeRepOv", cotisation.UbeOvinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngOv", cotisation.UbeOvinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeOvi", cotisation.UbeTotalOvins.ToNumberString(2))

                ' The caprine block repeats the ovine layout field for field, with the same 0 and
                ' 2 arguments and the same order.
                .FormFieldSetValue("RECALA", cotisation.CaprinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("RECAVI", cotisation.CaprinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGCAP", cotisation.CaprinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("RECA", cotisation.TotalCaprinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepCa", cotisation.UbeCaprinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngCa", cotisation.UbeCaprinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeCap", cotisation.UbeTotalCaprins.ToNumberString(2))

            End With
        End Sub

        ''' <summary>
        ''' Has the same structure and field list as Write2016. Only the year written into the two
        ''' payment sentences differs.
        ''' </summary>
        Private Shared Sub Write2017(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            'ENTITES
            Dim cotisation As Cotisation = e.DataEntity
            Dim facture As Facture = cotisation.Facture
            Dim adresse As IAdresse = cotisation.Tiers.AdresseCourrier
            Dim cheptel As String = facture.Tiers.FormattedNumeroTiers

            'EDITION DU COURRIER
            With e.Document

                .FormFieldSetValue("InfoMiseSousPli", String.Empty)
                If e.ModeEdition = ModeEditionDocument.ReEdition Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString) 'DATE
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString) 'DATE
                End If

                .FormFieldSetValue("Cheptel", cheptel) 'CHEPTEL
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1) 'NOM
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString) 'ADRESSE AVEC RETOURS LIGNES
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune) 'CODE POSTAL ET VILLE

                Dim typePaiement As String = String.Empty
                If cotisation.TypeFacture = "F" Then
                    ' The year 2017 is part of the literal text rather than taken from _Annee. A
                    ' new year's routine therefore needs its own string.
                    typePaiement = "l’appel de cotisation ovine/caprine pour l’année 2017 à régler avant le {0}".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
                ElseIf cotisation.TypeFacture = "P" Then
                    typePaiement = "l'avis de prélèvement de votre cotisation ovine/caprine 2017, dont la somme sera prélevée sur votre compte le {0}".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
                End If
                .FormFieldSetValue("LibelleAppelCotis", typePaiement)

                .FormFieldSetValue("NbDocCirc", cotisation.NombreDocumentCirculationOC.ToNumberString) 'DOCS PRESENTÉS

                Dim infoDernierRec As String
                Dim dateRecensement As Date
                ' The census wording is the same as in 2016, including the C.V.O label and the
                ' 5,00 € HT flat amount.
                If cotisation.AnneeRecensementOC Is Nothing Then
                    infoDernierRec = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.V.O Equarissage est par conséquent " & _
                                     "basée sur un forfait de 5,00 € HT."
                Else
                    dateRecensement = cotisation.AnneeRecensementOC.DernierJour.AddDays(1)
                    infoDernierRec = ("A ce jour, le dernier recensement que vous nous avez transmis correspond à celui de {0} (Adultes présents au {1} + " & _
                                     "animaux engraissés en {2}). Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.").ToFormatInvariant((cotisation.AnneeRecensementOC + 1).Notation4Chiffres, dateRecensement.ToShortDateString, cotisation.AnneeRecensementOC.Notation4Chiffres)
                End If
                ' InfoDernierRec is set in every case, with or without a census, before the herd
                ' figures are filled.
                .FormFieldSetValue("InfoDernierRec", infoDernierRec)

                .FormFieldSetValue("REOVLA", cotisation.OvinsLaitReproducteurs.ToNumberString(0)) '2016-Cheptel
                .FormFieldSetValue("REOVVI", cotisation.OvinsViandeReproducteurs.ToNumberString(0)) ' 2016-Cheptel
                .FormFieldSetValue("ENGOVI", cotisation.OvinsEngraissesAnneePassee.ToNumberString(0))  '2015-Cheptel
                .FormFieldSetValue("REOV", cotisation.TotalOvinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepOv", cotisation.UbeOvinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngOv", cotisation.UbeOvinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeOvi", cotisation.UbeTotalOvins.ToNumberString(2))

                .FormFieldSetValue("RECALA", cotisation.CaprinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("RECAVI", cotisation.CaprinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGCAP", cotisation.CaprinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("RECA", cotisation.TotalCaprinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepCa", cotisation.UbeCaprinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngCa", cotisation.UbeCaprinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeCap", cotisation.UbeTotalCaprins.ToNumberString(2))

            End With
        End Sub

        ''' <summary>
        ''' Same as Write2017 apart from the literal year 2018 in the two payment sentences. The
        ''' template it fills is the 2018 file chosen in OnLoadingDocuments.
        ''' </summary>
        Private Shared Sub Write2018(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            'ENTITES
            Dim cotisation As Cotisation = e.DataEntity
            Dim facture As Facture = cotisation.Facture
            Dim adresse As IAdresse = cotisation.Tiers.AdresseCourrier
            Dim cheptel As String = facture.Tiers.FormattedNumeroTiers

            'EDITION DU COURRIER
            With e.Document

                .FormFieldSetValue("InfoMiseSousPli", String.Empty)
                If e.ModeEdition = ModeEditionDocument.ReEdition Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString) 'DATE
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString) 'DATE
                End If

                .FormFieldSetValue("Cheptel", cheptel) 'CHEPTEL
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1) 'NOM
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString) 'ADRESSE AVEC RETOURS LIGNES
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune) 'CODE POSTAL ET VILLE

                Dim typePaiement As String = String.Empty
                If cotisation.TypeFacture = "F" Then
                    ' The year in this sentence is fixed text and does not change with the
                    ' Facture's own dates.
                    typePaiement = "l’appel de cotisation ovine/caprine pour l’année 2018 à régler avant le {0}".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
                ElseIf cotisation.TypeFacture = "P" Then
                    typePaiement = "l'avis de prélèvement de votre cotisation ovine/caprine 2018, dont la somme sera prélevée sur votre compte le {0}".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
                End If
                .FormFieldSetValue("LibelleAppelCotis", typePaiement)

                .FormFieldSetValue("NbDocCirc", cotisation.NombreDocumentCirculationOC.ToNumberString) 'DOCS PRESENTÉS

                Dim infoDernierRec As String
                Dim dateRecensement As Date
                ' A missing census year again selects the flat-amount sentence, and the UBE fields
                ' are still filled from the Cotisation in both cases.
                If cotisation.AnneeRecensementOC Is Nothing Then
                    infoDernierRec = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.V.O Equarissage est par conséquent " & _
                                     "basée sur un forfait de 5,00 € HT."
                Else
                    dateRecensement = cotisation.AnneeRecensementOC.DernierJour.AddDays(1)
                    infoDernierRec = ("A ce jour, le dernier recensement que vous nous avez transmis correspond à celui de {0} (Adultes présents au {1} + " & _
                                     "animaux engraissés en {2}). Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.").ToFormatInvariant((cotisation.AnneeRecensementOC + 1).Notation4Chiffres, dateRecensement.ToShortDateString, cotisation.AnneeRecensementOC.Notation4Chiffres)
                End If
                .FormFieldSetValue("InfoDernierRec", infoDernierRec)

                .FormFieldSetValue("REOVLA", cotisation.OvinsLaitReproducteurs.ToNumberString(0)) '2016-Cheptel
                .FormFieldSetValue("REOVVI", cotisation.OvinsViandeReproducteurs.ToNumberString(0)) ' 2016-Cheptel
                .FormFieldSetValue("ENGOVI", cotisation.OvinsEngraissesAnneePassee.ToNumberString(0))  '2015-Cheptel
                .FormFieldSetValue("REOV", cotisation.TotalOvinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepOv", cotisation.UbeOvinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngOv", cotisation.UbeOvinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeOvi", cotisation.UbeTotalOvins.ToNumberString(2))

                .FormFieldSetValue("RECALA", cotisation.CaprinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("RECAVI", cotisation.CaprinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGCAP", cotisation.CaprinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("RECA", cotisation.TotalCaprinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepCa", cotisation.UbeCaprinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngCa", cotisation.UbeCaprinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeCap", cotisation.UbeTotalCaprins.ToNumberString(2))

            End With
        End Sub

        ''' <summary>
        ''' Same steps as the earlier years with 2019 in the payment text. The no-census sentence
        ''' now names C.I.E instead of C.V.O.
        ''' </summary>
        Private Shared Sub Write2019(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            'ENTITES
            Dim cotisation As Cotisation = e.DataEntity
            Dim facture As Facture = cotisation.Facture
            Dim adresse As IAdresse = cotisation.Tiers.AdresseCourrier
            Dim cheptel As String = facture.Tiers.FormattedNumeroTiers

            'EDITION DU COURRIER
            With e.Document

                .FormFieldSetValue("InfoMiseSousPli", String.Empty)
                If e.ModeEdition = ModeEditionDocument.ReEdition Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString) 'DATE
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString) 'DATE
                End If

                .FormFieldSetValue("Cheptel", cheptel) 'CHEPTEL
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1) 'NOM
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString) 'ADRESSE AVEC RETOURS LIGNES
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune) 'CODE POSTAL ET VILLE

                Dim typePaiement As String = String.Empty
                If cotisation.TypeFacture = "F" Then
                    ' For an "F" invoice, the deadline comes from facture.DateLimitePaiement and
                    ' is shown as a short date.
                    typePaiement = "l’appel de cotisation ovine/caprine pour l’année 2019 à régler avant le {0}".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
                ElseIf cotisation.TypeFacture = "P" Then
                    typePaiement = "l'avis de prélèvement de votre cotisation ovine/caprine 2019, dont la somme sera prélevée sur votre compte le {0}".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
                End If
                .FormFieldSetValue("LibelleAppelCotis", typePaiement)

                .FormFieldSetValue("NbDocCirc", cotisation.NombreDocumentCirculationOC.ToNumberString) 'DOCS PRESENTÉS

                Dim infoDernierRec As String
                Dim dateRecensement As Date
                If cotisation.AnneeRecensementOC Is Nothing Then
                    ' The only wording change from 2018 besides the year: the label reads C.I.E
                    ' while the 5,00 € HT flat amount is unchanged.
                    infoDernierRec = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.I.E Equarissage est par conséquent " & _
                                     "basée sur un forfait de 5,00 € HT."
                Else
                    ' The census date is computed the same way as in earlier years, as the day
                    ' after the census year's DernierJour.
                    dateRecensement = cotisation.AnneeRecensementOC.DernierJour.AddDays(1)
                    infoDernierRec = ("A ce jour, le dernier recensement que vous nous avez transmis correspond à celui de {0} (Adultes présents au {1} + " & _
                                     "animaux engraissés en {2}). Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.").ToFormatInvariant((cotisation.AnneeRecensementOC + 1).Notation4Chiffres, dateRecensement.ToShortDateString, cotisation.AnneeRecensementOC.Notation4Chiffres)
                End If
                .FormFieldSetValue("InfoDernierRec", infoDernierRec)

                .FormFieldSetValue("REOVLA", cotisation.OvinsLaitReproducteurs.ToNumberString(0)) '2016-Cheptel
                .FormFieldSetValue("REOVVI", cotisation.OvinsViandeReproducteurs.ToNumberString(0)) ' 2016-Cheptel
                .FormFieldSetValue("ENGOVI", cotisation.OvinsEngraissesAnneePassee.ToNumberString(0))  '2015-Cheptel
                .FormFieldSetValue("REOV", cotisation.TotalOvinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepOv", cotisation.UbeOvinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngOv", cotisation.UbeOvinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeOvi", cotisation.UbeTotalOvins.ToNumberString(2))

                .FormFieldSetValue("RECALA", cotisation.CaprinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("RECAVI", cotisation.CaprinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGCAP", cotisation.CaprinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("RECA", cotisation.TotalCaprinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepCa", cotisation.UbeCaprinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngCa", cotisation.UbeCaprinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeCap", cotisation.UbeTotalCaprins.ToNumberString(2))

            End With
        End Sub

        ''' <summary>
        ''' Same as Write2019 with 2020 in the payment text, and it keeps the C.I.E wording. This is
        ''' the last year that OnDocumentBeginWriteData dispatches.
        ''' </summary>
        Private Shared Sub Write2020(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            'ENTITES
            Dim cotisation As Cotisation = e.DataEntity
            Dim facture As Facture = cotisation.Facture
            Dim adresse As IAdresse = cotisation.Tiers.AdresseCourrier
            Dim cheptel As String = facture.Tiers.FormattedNumeroTiers

            'EDITION DU COURRIER
            With e.Document

                .FormFieldSetValue("InfoMiseSousPli", String.Empty)
                If e.ModeEdition = ModeEditionDocument.ReEdition Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString) 'DATE
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString) 'DATE
                End If

                .FormFieldSetValue("Cheptel", cheptel) 'CHEPTEL
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1) 'NOM
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString) 'ADRESSE AVEC RETOURS LIGNES
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune) 'CODE POSTAL ET VILLE

                Dim typePaiement As String = String.Empty
                If cotisation.TypeFacture = "F" Then
                    ' For 2020 the pay-by wording again embeds the literal year and the invoice's
                    ' payment deadline.
                    typePaiement = "l’appel de cotisation ovine/caprine pour l’année 2020 à régler avant le {0}".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
                ElseIf cotisation.TypeFacture = "P" Then
                    typePaiement = "l'avis de prélèvement de votre cotisation ovine/caprine 2020, dont la somme sera prélevée sur votre compte le {0}".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
                End If
                .FormFieldSetValue("LibelleAppelCotis", typePaiement)

                .FormFieldSetValue("NbDocCirc", cotisation.NombreDocumentCirculationOC.ToNumberString) 'DOCS PRESENTÉS

                Dim infoDernierRec As String
                Dim dateRecensement As Date
                If cotisation.AnneeRecensementOC Is Nothing Then
                    ' Same flat-amount sentence as 2019, with the C.I.E label.
                    infoDernierRec = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.I.E Equarissage est par conséquent " & _
                                     "basée sur un forfait de 5,00 € HT."
                Else
                    dateRecensement = cotisation.AnneeRecensementOC.DernierJour.AddDays(1)
                    infoDernierRec = ("A ce jour, le dernier recensement que vous nous avez transmis correspond à celui de {0} (Adultes présents au {1} + " & _
                                     "animaux engraissés en {2}). Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.").ToFormatInvariant((cotisation.AnneeRecensementOC + 1).Notation4Chiffres, dateRecensement.ToShortDateString, cotisation.AnneeRecensementOC.Notation4Chiffres)
                End If
                ' Written after the census branch, so the field holds one of the two sentences
                ' before the herd counts start.
                .FormFieldSetValue("InfoDernierRec", infoDernierRec)

                .FormFieldSetValue("REOVLA", cotisation.OvinsLaitReproducteurs.ToNumberString(0)) '2016-Cheptel
                .FormFieldSetValue("REOVVI", cotisation.OvinsViandeReproducteurs.ToNumberString(0)) ' 2016-Cheptel
                .FormFieldSetValue("ENGOVI", cotisation.OvinsEngraissesAnneePassee.ToNumberString(0))  '2015-Cheptel
                .FormFieldSetValue("REOV", cotisation.TotalOvinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepOv", cotisation.UbeOvinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngOv", cotisation.UbeOvinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeOvi", cotisation.UbeTotalOvins.ToNumberString(2))

                .FormFieldSetValue("RECALA", cotisation.CaprinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("RECAVI", cotisation.CaprinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGCAP", cotisation.CaprinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("RECA", cotisation.TotalCaprinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepCa", cotisation.UbeCaprinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngCa", cotisation.UbeCaprinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeCap", cotisation.UbeTotalCaprins.ToNumberString(2))

            End With
        End Sub

        ''' <summary>
        ''' The only addition to the base behavior is setting the Handled flag. Nothing written by
        ''' the year routines is cleared here, and e is not null-checked, unlike the other
        ''' overrides.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            ' Set after the base call, so this override leaves e marked handled whatever the base
            ' did.
            e.Handled = True
        End Sub

    End Class

End Namespace
