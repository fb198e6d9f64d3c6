' Fills a year-specific Word letter announcing the sheep/goat contribution for one Cotisation
' entity, and only for the years 2013, 2014 and 2015. The year given to the constructor drives
' every step. OnLoadingDocuments picks that year's template file, then OnDocumentBeginWriteData
' routes the entity to Write2013, Write2014 or Write2015, which set the template's form fields by
' name. The three writers share the address, billing-mode and census logic and differ in wording,
' in the duplicated fields of 2013, and in the 2015 rendering-establishment lookup and flat-fee
' rule. For any other year no template path is set here, nothing is written and Description
' returns an error marker.
Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.References
Imports Lordaren.Facturation.Objets

Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Imports WordDocument = GallaTor.Office.Interop.WordDocument

Namespace Editions.Documents.FenbeLor

    Friend NotInheritable Class Doc_Lettre_Cotis_OvineCaprine_FenbeLor
        Inherits LordarenWordDocument(Of Cotisation)

        ''' <summary>
        ''' Year chosen at construction; every override compares it with the integer literals 2013,
        ''' 2014 and 2015, so the class produces output only for those three values.
        ''' </summary>
        Private ReadOnly _Annee As Annee

        Public Sub New(nombreExemplaires As Int32, annee As Annee)
            MyBase.New(nombreExemplaires)
            ' A missing year is rejected up front because every later override reads _Annee
            ' without a null check.
            If annee Is Nothing Then Throw New ArgumentNullException(NameOf(annee))
            _Annee = annee
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                ' Only the three handled years get a readable label with the year embedded; any
                ' other year falls through to the error marker.
                Select Case _Annee
                    Case 2013, 2014, 2015
                        Return "Lettre - Appel Cotisation Ovine/Caprine - Année {0}".ToFormatInvariant(_Annee)
                End Select
                Return "!! ERROR !!"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If
            ' The base handler runs first and the template path is overwritten afterwards, so for
            ' 2013 to 2015 the per-year file under ModeleDirectory wins; for any other year
            ' ModeleFileName keeps whatever the base left.
            MyBase.OnLoadingDocuments(e)
            If _Annee = 2013 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2013\COTIS_CARAE_Courrier Ovins-Caprins 2013.doc"
            ElseIf _Annee = 2014 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2014\COTIS_CARAE_Courrier Ovins-Caprins 2014.doc"
            ElseIf _Annee = 2015 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2015\COTIS_CARAE_Courrier Ovins-Caprins 2015.doc"
            End If
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)
            ' In Interactif and ErreurImprimante modes no field is written: the write is flagged
            ' both cancelled and handled, and the method returns before any year-specific writer
            ' runs.
            Select Case e.ModeEdition
                Case ModeEditionDocument.Interactif, ModeEditionDocument.ErreurImprimante
                    e.Cancel = True
                    e.Handled = True
                    Return
            End Select
            ' Each writer is followed by Handled = True; if the year matches no branch, no field
            ' is written and Handled keeps the value the base call left.
            If _Annee = 2013 Then
                Write2013(e)
                e.Handled = True
            ElseIf _Annee = 2014 Then
                Write2014(e)
                e.Handled = True
            ElseIf _Annee = 2015 Then
                Write2015(e)
                e.Handled = True
            End If
        End Sub

#Region " Rédaction du document d'appel 2013 "

        ''' <summary>
        ''' Fills the 2013 template from the Cotisation, its Facture and the breeder's address;
        ''' field names must match the template's form fields exactly. Unlike the later years, it
        ''' repeats the herd number, name and postcode/town into Cheptel2, NomEleveur2 and CPVille2,
        ''' and its billing sentence refers to 2012.
        ''' </summary>
        Private Shared Sub Write2013(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' Entité de données pour laquelle est généré le document
            Dim cotis As Cotisation = e.DataEntity
            Dim facture As Facture = cotis.Facture
            ' The breeder's mailing address is used when set; otherwise the Tiers itself serves as
            ' the address, which requires Tiers to implement IAdresse.
            Dim adresse As IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, IAdresse))
            ' The herd number is read from the invoice's Tiers rather than cotis.Tiers, and is
            ' reused for both Cheptel fields.
            Dim numeroTiers As String = facture.Tiers.FormattedNumeroTiers
            With e.Document
                ' Date d'édition
                If e.ModeEdition = ModeEditionDocument.Historique Then
                    ' In Historique mode the date of the recorded edition is printed, so
                    ' reprinting from history reproduces the original letter date instead of
                    ' today's.
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
                End If
                .FormFieldSetValue("Cheptel", numeroTiers)
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                Dim libMode As String = String.Empty
                ' TypeFacture selects the sentence: "F" quotes the invoice's payment deadline, and
                ' "P" quotes the direct-debit date from DemandeFacturation; any other code leaves
                ' libMode empty, and the field is set to an empty string.
                Select Case cotis.TypeFacture
                    Case "F"
                        libMode = "comme en 2012, l’appel de cotisation ovine/caprine pour l’année 2013 à régler avant le {0}".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
                    Case "P"
                        libMode = "l'avis de prélèvement de votre cotisation ovine/caprine 2013, dont la somme sera prélevée sur votre compte le {0}".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
                End Select
                .FormFieldSetValue("LibelleAppelCotis", libMode)
                .FormFieldSetValue("NbDocCirc", cotis.NombreDocumentCirculationOC.ToNumberString)
                .FormFieldSetValue("Cheptel2", numeroTiers)
                .FormFieldSetValue("NomEleveur2", adresse.Destinataire1)
                .FormFieldSetValue("CPVille2", adresse.CodePostalCommune)
                Dim libelleRecensement As String
                ' When AvecForfaitCie is set, the letter explains a 3,00 € HT flat fee, worded by
                ' whether any census year exists. Otherwise it points to the UBE breakdown and
                ' reads AnneeRecensementOC.Notation4Chiffres directly, so that branch expects a
                ' census year to be present.
                If cotis.AvecForfaitCie Then
                    If cotis.AnneeRecensementOC Is Nothing Then
                        libelleRecensement = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.V.O Equarissage est par conséquent basée sur un forfait de 3,00 € HT."
                    Else
                        libelleRecensement = "A ce jour, le dernier recensement que vous nous avez transmis correspond à l'année {0}. Cependant, ce recensement ne comportant ni reproducteurs, ni animaux engraissés, vous êtes redevable d'un forfait de 3,00 € HT.".ToFormat(cotis.AnneeRecensementOC.Notation4Chiffres)
                    End If
                Else
                    libelleRecensement = "A ce jour, le dernier recensement que vous nous avez transmis correspond à l'année {0}. Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.".ToFormat(cotis.AnneeRecensementOC.Notation4Chiffres)
                End If
                .FormFieldSetValue("InfoDernierRec", libelleRecensement)
                ' Head counts are passed to ToNumberString with 0 and UBE figures with 2; this
                ' ovine block is followed by an identical caprine block using the matching
                ' properties.
                .FormFieldSetValue("REOVLA", cotis.OvinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("REOVVI", cotis.OvinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGOVI", cotis.OvinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("REOV", cotis.TotalOvinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepOv", cotis.UbeOvinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngOv", cotis.UbeOvinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeOvi", cotis.UbeTotalOvins.ToNumberString(2))
                .FormFieldSetValue("RECALA", cotis.CaprinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("RECAVI", cotis.CaprinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGCAP", cotis.CaprinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("RECA", cotis.TotalCaprinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepCa", cotis.UbeCaprinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngCa", cotis.UbeCaprinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeCap", cotis.UbeTotalCaprins.ToNumberString(2))
            End With
        End Sub

#End Region

#Region " Rédaction du document d'appel 2014 "

        ''' <summary>
        ''' Same field set and logic as Write2013, applied to the 2014 template, but without the
        ''' 2012 reference in the billing sentence and without the duplicated Cheptel2, NomEleveur2
        ''' and CPVille2 fields.
        ''' </summary>
        Private Shared Sub Write2014(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' Entité de données pour laquelle est généré le document
            Dim cotis As Cotisation = e.DataEntity
            Dim facture As Facture = cotis.Facture
            Dim adresse As IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, IAdresse))
            Dim numeroTiers As String = facture.Tiers.FormattedNumeroTiers
            With e.Document
                ' Date d'édition
                If e.ModeEdition = ModeEditionDocument.Historique Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
                End If
                .FormFieldSetValue("Cheptel", numeroTiers)
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                Dim libMode As String = String.Empty
                Select Case cotis.TypeFacture
                    Case "F"
                        libMode = "l’appel de cotisation ovine/caprine pour l’année 2014 à régler avant le {0}".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
                    Case "P"
                        libMode = "l'avis de prélèvement de votre cotisation ovine/caprine 2014, dont la somme sera prélevée sur votre compte le {0}".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
                End Select
                .FormFieldSetValue("LibelleAppelCotis", libMode)
                .FormFieldSetValue("NbDocCirc", cotis.NombreDocumentCirculationOC.ToNumberString)
                Dim libelleRecensement As String
                ' The 3,00 € HT flat-fee wording is kept for 2014 and still depends on
                ' AvecForfaitCie, with the same expectation of a census year in the non-flat-fee
                ' branch.
                If cotis.AvecForfaitCie Then
                    If cotis.AnneeRecensementOC Is Nothing Then
                        libelleRecensement = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.V.O Equarissage est par conséquent basée sur un forfait de 3,00 € HT."
                    Else
                        libelleRecensement = "A ce jour, le dernier recensement que vous nous avez transmis correspond à l'année {0}. Cependant, ce recensement ne comportant ni reproducteurs, ni animaux engraissés, vous êtes redevable d'un forfait de 3,00 € HT.".ToFormat(cotis.AnneeRecensementOC.Notation4Chiffres)
                    End If
                Else
                    libelleRecensement = "A ce jour, le dernier recensement que vous nous avez transmis correspond à l'année {0}. Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.".ToFormat(cotis.AnneeRecensementOC.Notation4Chiffres)
                End If
                .FormFieldSetValue("InfoDernierRec", libelleRecensement)
                .FormFieldSetValue("REOVLA", cotis.OvinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("REOVVI", cotis.OvinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGOVI", cotis.OvinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("REOV", cotis.TotalOvinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepOv", cotis.UbeOvinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngOv", cotis.UbeOvinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeOvi", cotis.UbeTotalOvins.ToNumberString(2))
                .FormFieldSetValue("RECALA", cotis.CaprinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("RECAVI", cotis.CaprinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGCAP", cotis.CaprinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("RECA", cotis.TotalCaprinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepCa", cotis.UbeCaprinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngCa", cotis.UbeCaprinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeCap", cotis.UbeTotalCaprins.ToNumberString(2))
            End With
        End Sub

#End Region

#Region " Rédaction du document d'appel 2015 "

        ''' <summary>
        ''' Fills the 2015 template. Compared with 2014, it also looks up the rendering
        ''' establishment for the herd and prints its name. It chooses the census sentence from the
        ''' presence of a census year alone and quotes a 5,00 € HT flat fee.
        ''' </summary>
        Private Shared Sub Write2015(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' Entité de données pour laquelle est généré le document
            Dim cotis As Cotisation = e.DataEntity
            Dim facture As Facture = cotis.Facture
            Dim adresse As IAdresse = If(cotis.Tiers.AdresseCourrier, DirectCast(cotis.Tiers, IAdresse))
            Dim numeroTiers As String = facture.Tiers.FormattedNumeroTiers
            ' The herd identifier is built from the invoice's raw NumeroTiers, whereas the printed
            ' Cheptel field uses the formatted number.
            Dim idCheptel As New IdentifiantCheptel(facture.NumeroTiers)
            With e.Document
                ' The rendering establishment is looked up for today's date, or for the original
                ' edition date in Historique mode.
                Dim dateEquarissage As Date = If(e.ModeEdition = ModeEditionDocument.Historique, e.EditHistoView.DateHeureEdition, Date.Now)
                ' Load is given both the herd and the chosen date; the returned establishment's
                ' name fills InfoMiseSousPli before any other field.
                Dim equarissage As EquarissageCommune = EquarissageCommune.Load(idCheptel, dateEquarissage)
                .FormFieldSetValue("InfoMiseSousPli", equarissage.NomEtablissementEquarissage)
                ' Date d'édition
                If e.ModeEdition = ModeEditionDocument.Historique Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
                End If
                .FormFieldSetValue("Cheptel", numeroTiers)
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                Dim libMode As String = String.Empty
                Select Case cotis.TypeFacture
                    Case "F"
                        libMode = "l’appel de cotisation ovine/caprine pour l’année 2015 à régler avant le {0}".ToFormatInvariant(facture.DateLimitePaiement.ToShortDateString)
                    Case "P"
                        libMode = "l'avis de prélèvement de votre cotisation ovine/caprine 2015, dont la somme sera prélevée sur votre compte le {0}".ToFormatInvariant(facture.DemandeFacturation.DateReglement.ToShortDateString)
                End Select
                .FormFieldSetValue("LibelleAppelCotis", libMode)
                .FormFieldSetValue("NbDocCirc", cotis.NombreDocumentCirculationOC.ToNumberString)
                Dim libelleRecensement As String
                ' Unlike 2013 and 2014, AvecForfaitCie is not consulted: no census year gives the
                ' 5,00 € HT flat-fee sentence, and any census year gives the UBE breakdown
                ' sentence.
                If cotis.AnneeRecensementOC Is Nothing Then
                    libelleRecensement = "A ce jour, aucun recensement ne nous a été transmis pour votre cheptel. Votre C.V.O Equarissage est par conséquent basée sur un forfait de 5,00 € HT."
                Else
                    libelleRecensement = "A ce jour, le dernier recensement que vous nous avez transmis correspond à l'année {0}. Le calcul du nombre d'UBE à partir de ce recensement est détaillé ci-dessous.".ToFormat(cotis.AnneeRecensementOC.Notation4Chiffres)
                End If
                .FormFieldSetValue("InfoDernierRec", libelleRecensement)
                .FormFieldSetValue("REOVLA", cotis.OvinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("REOVVI", cotis.OvinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGOVI", cotis.OvinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("REOV", cotis.TotalOvinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepOv", cotis.UbeOvinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngOv", cotis.UbeOvinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeOvi", cotis.UbeTotalOvins.ToNumberString(2))
                .FormFieldSetValue("RECALA", cotis.CaprinsLaitReproducteurs.ToNumberString(0))
                .FormFieldSetValue("RECAVI", cotis.CaprinsViandeReproducteurs.ToNumberString(0))
                .FormFieldSetValue("ENGCAP", cotis.CaprinsEngraissesAnneePassee.ToNumberString(0))
                .FormFieldSetValue("RECA", cotis.TotalCaprinsReproducteurs.ToNumberString(0))
                .FormFieldSetValue("UbeRepCa", cotis.UbeCaprinsReproducteurs.ToNumberString(2))
                .FormFieldSetValue("UbeEngCa", cotis.UbeCaprinsEngraissement.ToNumberString(2))
                .FormFieldSetValue("UbeCap", cotis.UbeTotalCaprins.ToNumberString(2))
            End With
        End Sub

#End Region

        ''' <summary>
        ''' Calls the base reset and then marks the event handled, adding no field clearing of its
        ''' own.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class

End Namespace
