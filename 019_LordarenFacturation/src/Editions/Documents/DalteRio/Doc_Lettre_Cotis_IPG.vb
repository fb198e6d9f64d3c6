Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.DalteRio
    ''' <summary>
    ''' Word letter for one Cotisation. The year given at construction picks both the template file
    ''' and the routine that fills it, so those two year lists must stay in step.
    ''' </summary>
    Friend NotInheritable Class Doc_Lettre_Cotis_IPG
        Inherits LordarenWordDocument(Of Cotisation)

#Region " Membres "

        Private ReadOnly _Annee As Annee

#End Region  'Membres


#Region " Méthodes "

#Region " Constructeurs "

        ''' <summary>
        ''' The year is required because both the template and the content depend on it. The copy
        ''' count goes to the base.
        ''' </summary>
        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            MyBase.New(nombreExemplaires)
            If annee Is Nothing Then
                Throw New ArgumentNullException(NameOf(annee))
            End If
            _Annee = annee
        End Sub

#End Region  'Constructeurs

#Region " Surcharges "

        Public Overrides ReadOnly Property Description() As String
            Get
                ' The year is shown with four digits and invariant formatting.
                Return "Lettre - Appel Cotisation I.P.G - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnLoadingDocuments(e)

            ' Only 2006, 2007 and 2008 have a template here. For any other year ModeleFileName
            ' keeps whatever the base call left in it.
            If _Annee = 2006 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2006\COTIS_EDE_Courrier 2006.doc"
            ElseIf _Annee = 2007 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2007\COTIS_EDE_Courrier 2007.doc"
            ElseIf _Annee = 2008 Then
                e.ModeleFileName = ModeleDirectory & "\Cotisation\2008\COTIS_EDE_Courrier 2008.doc"
            End If
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)

            'Si c'est une edition par simple réference, on fait rien
            If e.ModeEdition = ModeEditionDocument.Reference Then
                e.Cancel = True
                e.Handled = True
            ElseIf _Annee = 2006 Then
                Write2006(e)
                e.Handled = True
            ElseIf _Annee = 2007 Then
                Write2007(e)
                e.Handled = True
            ElseIf _Annee = 2008 Then
                Write2008(e)
                e.Handled = True
            End If
        End Sub

#Region " Méthodes "

        ''' <summary>
        ''' Fills the 2006 template's form fields. Only this year counts the tag verification page,
        ''' the CPL or large herd pages and the N98 list pages in the page total.
        ''' </summary>
        Private Shared Sub Write2006(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            Dim cotis As Cotisation = e.DataEntity
            Dim facture As Facture = cotis.Facture
            Dim nbPages As Integer
            Dim cheptelNumero As String = facture.Tiers.FormattedNumeroTiers

            'Compte le Nb total de n° N98 non détruits Disponibles
            'Pour afficher
            Dim cheptel As Cheptel = TryCast(facture.Tiers, Cheptel)
            ' A Tiers that is not a Cheptel, or that has no N98 stock, counts as zero, so no tag
            ' verification page and no N98 list pages are added for it.
            Dim detN As Integer = If(cheptel Is Nothing OrElse cheptel.StockN98Disponible Is Nothing,
                                     0, cheptel.StockN98Disponible.Count)
            'En test dans le nouveau FactureComparer 06/09/07 seulement

            'On traite
            With e.Document
#Region " Entête "

                ' A duplicate repeats the edition date from the history so the reprint matches the
                ' first print. Any other mode takes today's date.
                If e.ModeEdition = ModeEditionDocument.Duplicata Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
                End If
                .FormFieldSetValue("Cheptel1", cheptelNumero)
                If Not String.IsNullOrEmpty(facture.SecteurCL) Then
                    .FormFieldSetValue("Secteur", "Sect. : " & facture.SecteurCL)
                Else
                    .FormFieldSetValue("Secteur", "")
                End If
                'Nb Pages
                nbPages = 1 'Page de garde
                nbPages += 1 '2° page
                ' The tag verification page is printed for non-members, and for members who still
                ' hold unused N98 numbers.
                If cotis.AdherantNotificationElectronique = False _
                  Or detN > 0 Then
                    'Si l"n'adhère pas au système de notif electronique ou que d'anciennes boucles non detruites, on imprime la page de verification des boucles nc98
                    nbPages += 1
                End If
                ' The cattle book is printed recto verso, so its sheet count is rounded up: 7
                ' pages give 4 sheets, 8 pages also give 4.
                If cotis.AdherantNotificationElectronique = False Then
                    'On ajoute au Nb de page le nombre de pages du nouveau livre des bovins
                    If cotis.NombrePagesLivreBovins Mod 2 > 0 Then
                        'S'il reste une page non imprimée, on l'imprime recto verso
                        nbPages += CInt(Math.Truncate(cotis.NombrePagesLivreBovins / 2) + 1)
                    Else
                        nbPages += cotis.NombrePagesLivreBovins \ 2
                    End If
                End If
                ' Categorie must hold at least three characters, since Substring(0, 3) throws
                ' otherwise. "Or" evaluates both sides. Two pages are added for a CPL category or
                ' for a herd of 40 head or more.
                If cotis.Categorie.Substring(0, 3) = "CPL" Or cotis.NombreBovins > 39 Then
                    nbPages += 2
                End If
                'pages suivantes detruites Nc98
                nbPages += If(detN Mod 70 > 0, CInt(Math.Truncate(detN / 70) + 1), detN \ 70)

                ' The page total is written with invariant formatting after the "P: " prefix.
                .FormFieldSetValue("NbPages", "P: " & nbPages.ToNumberInvariantString)
#End Region  'Entête

#Region " Destinataire "

                .FormFieldSetValue("NomEleveur", facture.Destinataire1)
                .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", facture.CodePostalCommune)
#End Region  'Destinataire

#Region " Corps "

                .FormFieldSetValue("Categorie", cotis.Categorie)
                If cotis.AdherantNotificationElectronique Then
                    'Adherant à EDE, il reçoit livre des bovins en autoprint
                    .FormFieldSetValue("InfoLivre", "Vous trouverez en plus dans ce courrier une notice d’information IPG relative à la vérification de la liste de boucles en stock (liste jointe à ce courrier, si vous possédez des boucles pour les naissances).")
                    .FormFieldSetValue("InfoLivre2", "")
                    'Champs cochés V ou X liés à l'autoprint zone livre des bovins
                    .ShapeSetVisible(1, False)
                    .ShapeSetVisible(2, True)
                    .FormFieldSetValue("CommandeLivre", "mon livre des bovins - 2005")
                    .FormFieldSetValue("CkLivre", "q")
                    'Info complémentaire pour la déclaration
                    .FormFieldSetValue("InfoNotif", "(En cas de problème sur Est-Elevage ou d’ordinateur)")

                Else
                    'Impression normale
                    .FormFieldSetValue("InfoLivre", "Nous vous fournissons également le livre des bovins 2005, qui sert de base de calcul pour la cotisation IPG.")
                    .FormFieldSetValue("InfoLivre2", "Vous trouverez en plus dans ce courrier une notice d’information IPG relative au livre des bovins et à la vérification de la liste de boucles en stock (liste jointe à ce courrier, si vous possédez des boucles pour les naissances).")

                    'Champs cochés V ou X liés à l'autoprint zone livre des bovins
                    .ShapeSetVisible(1, True)
                    .ShapeSetVisible(2, False)
                    .FormFieldSetValue("CommandeLivre", "")
                    .FormFieldSetValue("CkLivre", "")
                    'Info complémentaire pour la déclaration
                    .FormFieldSetValue("InfoNotif", "")
                End If
                .FormFieldSetValue("DtLimite", facture.DateLimitePaiement.ToShortDateString)
                ' Category and head count are joined with invariant formatting, as in "CPL - 45".
                .FormFieldSetValue("CatEtNb", "{0} - {1}".ToFormatInvariant(cotis.Categorie, cotis.NombreBovins))
                'Comme la page de garde
                .FormFieldSetValue("Cheptel2", cheptelNumero)
                .FormFieldSetValue("NomEleveur2", facture.Destinataire1)
#End Region  'Corps

            End With
        End Sub

        ''' <summary>
        ''' Fills the 2007 template's form fields and adds the movement counts, the rates and the
        ''' discount wording. The page total covers only the two fixed pages and the cattle book.
        ''' </summary>
        Private Shared Sub Write2007(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            Dim cotis As Cotisation = e.DataEntity
            Dim facture As Facture = cotis.Facture
            Dim nbPages As Integer
            Dim cheptelNumero As String = facture.Tiers.FormattedNumeroTiers
            Dim remiseCPEDE As String = String.Empty

            'On traite
            With e.Document

#Region " Entête "

                If e.ModeEdition = ModeEditionDocument.Duplicata Then
                    .FormFieldSetValue("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .FormFieldSetValue("DtEdition", Date.Now.ToShortDateString)
                End If
                .FormFieldSetValue("Cheptel1", cheptelNumero)
                If Not String.IsNullOrEmpty(facture.SecteurCL) Then
                    .FormFieldSetValue("Secteur", "Sect. : " & facture.SecteurCL)
                Else
                    .FormFieldSetValue("Secteur", "")
                End If
                'Nb Pages
                nbPages = 1 '1° Page
                nbPages += 1 '2° Page
                If cotis.AdherantNotificationElectronique = False Then
                    'On ajoute au Nb de page le nombre de pages du nouveau livre des bovins
                    nbPages += If(cotis.NombrePagesLivreBovins Mod 2 > 0,
                        CInt(Math.Truncate(cotis.NombrePagesLivreBovins / 2) + 1),
                        cotis.NombrePagesLivreBovins \ 2)

                End If
                .FormFieldSetValue("NbPages", "P: " & nbPages.ToNumberInvariantString)
#End Region  'Entête

#Region " Destinataire "

                .FormFieldSetValue("NomEleveur", facture.Destinataire1)
                .FormFieldSetValue("Adresse", facture.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", facture.CodePostalCommune)
#End Region  'Destinataire

#Region " Corps "

                'Adherant à EDE, il reçoit livre des bovins en autoprint
                If cotis.AdherantNotificationElectronique Then
                    ' Members get " - INT" after their category on this line, while CatEtNb below
                    ' keeps the bare category.
                    .FormFieldSetValue("Categorie", cotis.Categorie & " - INT")

                    'Champs cochés V ou X liés à l'autoprint zone livre des bovins
                    .ShapeSetVisible(1, False)
                    .ShapeSetVisible(2, True)
                    .FormFieldSetValue("CommandeLivre", "mon livre des bovins - 2006")
                    .FormFieldSetValue("CkLivre", "q")
                    'Info complémentaire pour la déclaration
                    .FormFieldSetValue("InfoNotif", "(En cas de problème sur Est-Elevage ou d’ordinateur)")

                Else
                    .FormFieldSetValue("Categorie", cotis.Categorie)

                    'Champs cochés V ou X liés à l'autoprint zone livre des bovins
                    .ShapeSetVisible(1, True)
                    .ShapeSetVisible(2, False)
                    .FormFieldSetValue("CkLivre", "")
                    'Info complémentaire pour la déclaration
                    .FormFieldSetValue("InfoNotif", "")
                End If

                .FormFieldSetValue("CatEtNb", "{0} - {1}".ToFormatInvariant(cotis.Categorie, cotis.NombreBovins))
                'Comme la page de garde
                .FormFieldSetValue("Cheptel2", cheptelNumero)
                .FormFieldSetValue("NomEleveur2", facture.Destinataire1)

                .FormFieldSetValue("NbPapier", cotis.NombreMouvementPapier.ToNumberString)
                .FormFieldSetValue("NbElectronique", cotis.NombreMouvementElectronique.ToNumberString)
                If cotis.NombreMouvementIgnore > 0 Then
                    ' Ignored foreign purchases are shown next to the counts. As the wording says,
                    ' they are left out of the rate.
                    .FormFieldSetValue("InfoNbIgnore", "+ " & cotis.NombreMouvementIgnore.ToNumberString & " achats d’animaux étrangers ignorés dans le calcul du taux.")
                Else
                    .FormFieldSetValue("InfoNbIgnore", "")
                End If
                .FormFieldSetValue("TxPapier", cotis.TauxMouvementPapier.ToPourcentString(2))
                .FormFieldSetValue("TxElec", cotis.TauxMouvementElectronique.ToPourcentString(2))
                ' The rate bands are exactly 0, above 0 and below 0.8, 0.8 up to below 0.9, and
                ' 0.9 or more. A negative rate matches none of them and leaves InfoRemise empty.
                ' The discount is 0.2 per head, so 45 head give 9.00; in 2007 that amount is only
                ' quoted to non-members with no electronic movement.
                If cotis.TauxMouvementElectronique = 0D Then
                    'Cas 1 : aucun mouvement électronique
                    If cotis.AdherantNotificationElectronique Then
                        'Remarque : Dans le cas ou il est adherant, on indique le taux exact
                        remiseCPEDE = "Avec " & cotis.TauxMouvementElectronique.ToPourcentString(2) & " de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation."

                    Else
                        remiseCPEDE = "N'étant pas inscrit à un service de déclaration par internet, vous ne bénéficiez pas de la remise de cotisation. " _
                             & "Cette remise aurait représenté " & (0.2D * cotis.NombreBovins).ToCurrencyString(2) & " cette année."
                    End If
                ElseIf cotis.TauxMouvementElectronique > 0D And CDbl(cotis.TauxMouvementElectronique) < 0.8 Then
                    'Cas 2 : avec un taux de mvt électronique inférieur à 80%

                    remiseCPEDE = "Avec " & cotis.TauxMouvementElectronique.ToPourcentString(2) & " de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation."

                ElseIf 0.8 <= CDbl(cotis.TauxMouvementElectronique) And CDbl(cotis.TauxMouvementElectronique) < 0.9 Then
                    'Cas 3 : avec un taux de mvt electronique superieur à 0.8, et inferieus à 0.9 (seuil a 0.9 pour 2006/2007)
                    remiseCPEDE = "Avec " & cotis.TauxMouvementElectronique.ToPourcentString(2) & " de notifications saisies par internet, vous bénéficiez exceptionnellement cette année de la réduction de cotisation."

                ElseIf CDbl(cotis.TauxMouvementElectronique) >= 0.9 Then
                    'Cas 4 avec un taux de mvt electronique egal ou superieur à 90% (seuil applicable a partir de 2007)
                    remiseCPEDE = "Avec " & cotis.TauxMouvementElectronique.ToPourcentString(2) & " de notifications saisies par internet, vous bénéficiez de la réduction de cotisation."
                End If
                .FormFieldSetValue("InfoRemise", remiseCPEDE)
#End Region  'Corps

            End With
        End Sub

        ''' <summary>
        ''' Ecriture de la lettre pour 2008
        ''' </summary>
        ''' <param name="e">Données de l'écriture du document</param>
        '''<remarks>
        ''' 20/04/2010 : ajout mention pour achat de bêtes etrangères si taux de mvt électronique inférieur à 90%.
        '''</remarks>
        Private Shared Sub Write2008(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            ' The 2008 template is filled through bookmarks rather than form fields, so the
            ' bookmark names must match that template.
            Dim cotis As Cotisation = e.DataEntity
            Dim facture As Facture = cotis.Facture
            Dim nbPages As Integer
            Dim cheptelNumero As String = facture.Tiers.FormattedNumeroTiers
            Dim remiseCPEDE As String = String.Empty
            Dim achat As Boolean
            'On traite
            With e.Document

#Region " Entête "

                If e.ModeEdition = ModeEditionDocument.Duplicata Then
                    .BookmarkSetTexte("DtEdition", e.EditHistoView.DateHeureEdition.ToShortDateString)
                Else
                    .BookmarkSetTexte("DtEdition", Date.Now.ToShortDateString)
                End If
                .BookmarkSetTexte("Cheptel1", cheptelNumero)
                If Not String.IsNullOrEmpty(facture.SecteurCL) Then
                    .BookmarkSetTexte("Secteur", "Sect. : " & facture.SecteurCL)
                Else
                    .BookmarkSetTexte("Secteur", "")
                End If
                'Nb Pages
                nbPages = 1 '1° Page
                nbPages += 1 '2° Page
                If cotis.AdherantNotificationElectronique = False Then
                    'On ajoute au Nb de page le nombre de pages du nouveau livre des bovins
                    nbPages += If(cotis.NombrePagesLivreBovins Mod 2 > 0,
                        CInt(Math.Truncate(cotis.NombrePagesLivreBovins / 2) + 1),
                        cotis.NombrePagesLivreBovins \ 2)

                End If
                .BookmarkSetTexte("NbPages", "P: " & nbPages.ToNumberInvariantString)
#End Region  'Entête

#Region " Destinataire "

                .BookmarkSetTexte("NomEleveur", facture.Destinataire1)
                .BookmarkSetTexte("Adresse", facture.AdresseSeuleFormatted.ToPrintString)
                .BookmarkSetTexte("CPVille", facture.CodePostalCommune)
#End Region  'Destinataire

#Region " Corps "

                'Adherant à EDE, il reçoit livre des bovins en autoprint
                If cotis.AdherantNotificationElectronique Then
                    .BookmarkSetTexte("Categorie", cotis.Categorie & " - INT")

                    'Champs cochés V ou X liés à l'autoprint zone livre des bovins
                    .ShapeSetVisible(1, False)
                    .ShapeSetVisible(2, True)
                    .BookmarkSetTexte("CommandeLivre", "mon livre des bovins - 2007")
                    .BookmarkSetTexte("CkLivre", "q")
                    'Info complémentaire pour la déclaration
                    .BookmarkSetTexte("InfoNotif", "(En cas de problème sur Est-Elevage ou d’ordinateur)")

                Else
                    .BookmarkSetTexte("Categorie", cotis.Categorie)

                    'Champs cochés V ou X liés à l'autoprint zone livre des bovins
                    .ShapeSetVisible(1, True)
                    .ShapeSetVisible(2, False)
                    .BookmarkSetTexte("CommandeLivre", " ")
                    .BookmarkSetTexte("CkLivre", " ")
                    'Info complémentaire pour la déclaration
                    .BookmarkSetTexte("InfoNotif", " ")
                End If

                .BookmarkSetTexte("CatEtNb", "{0} - {1}".ToFormatInvariant(cotis.Categorie, cotis.NombreBovins))
                'Le cheptel et le nom de l'éleveur en pied de page
                .BookmarkSetTexte("Cheptel2", cheptelNumero)
                .BookmarkSetTexte("NomEleveur2", facture.Destinataire1)

                ' achat becomes true when any invoice article carries the tariff code REMEL. The
                ' loop keeps going after a match, and every article needs a TarifArticle.
                For Each art As Article In facture.Articles
                    If art.TarifArticle.CodeReference = "REMEL" Then
                        achat = True
                    End If
                Next

                .BookmarkSetTexte("NbPapier", cotis.NombreMouvementPapier.ToNumberString)
                .BookmarkSetTexte("NbElectronique", cotis.NombreMouvementElectronique.ToNumberString)
                If cotis.NombreMouvementIgnore > 0 Then
                    .BookmarkSetTexte("InfoNbIgnore", "+ " & cotis.NombreMouvementIgnore.ToNumberString & " achats d’animaux étrangers ignorés dans le calcul du taux.")
                Else
                    .BookmarkSetTexte("InfoNbIgnore", "")
                End If
                ' 2008 prints the rate labels supplied by Cotisation, while the band tests below
                ' still use the numeric rate.
                .BookmarkSetTexte("TxPapier", cotis.LibelleTauxMouvementPapier)
                .BookmarkSetTexte("TxElec", cotis.LibelleTauxMouvementElectronique)
                ' Unlike 2007 there is no 0.8 band. Any rate above 0 and below 0.9 falls into case
                ' 2, where achat alone decides the wording. The 0.2 per head amount is quoted in
                ' every band.
                If cotis.TauxMouvementElectronique = 0D Then
                    'Cas 1 : aucun mouvement électronique
                    If cotis.AdherantNotificationElectronique Then
                        'Remarque : Dans le cas ou il est adherant, on indique le taux exact
                        remiseCPEDE = "Avec " & cotis.LibelleTauxMouvementElectronique & " de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation qui aurait représenté " & (0.2D * cotis.NombreBovins).ToCurrencyString(2) & " cette année."

                    Else
                        remiseCPEDE = "N'étant pas inscrit à un service de déclaration par voie électronique, vous ne bénéficiez pas de la remise de cotisation. " _
                             & "Cette remise aurait représenté " & (0.2D * cotis.NombreBovins).ToCurrencyString(2) & " cette année."
                    End If
                ElseIf cotis.TauxMouvementElectronique > 0D And CDbl(cotis.TauxMouvementElectronique) < 0.9 Then
                    'Cas 2 : avec un taux de mvt électronique inférieur à 90%
                    If achat = True Then
                        remiseCPEDE = "Malgré seulement " & cotis.LibelleTauxMouvementElectronique & " de notifications saisies par internet, vous bénéficiez exceptionnellement de la réduction de cotisation qui représente " & (0.2D * cotis.NombreBovins).ToCurrencyString(2) & " cette année."
                    Else
                        remiseCPEDE = "Avec " & cotis.LibelleTauxMouvementElectronique & " de notifications saisies par internet, vous ne bénéficiez pas de la réduction de cotisation qui aurait représenté " & (0.2D * cotis.NombreBovins).ToCurrencyString(2) & " cette année."
                    End If

                ElseIf CDbl(cotis.TauxMouvementElectronique) >= 0.9 Then
                    'Cas 4 avec un taux de mvt electronique egal ou superieur à 90%
                    remiseCPEDE = "Avec " & cotis.LibelleTauxMouvementElectronique & " de notifications saisies par internet, vous bénéficiez de la réduction de cotisation qui représente " & (0.2D * cotis.NombreBovins).ToCurrencyString(2) & " cette année."
                End If
                .BookmarkSetTexte("InfoRemise", remiseCPEDE)
#End Region  'Corps

            End With
        End Sub

#End Region  'Méthodes

        ''' <summary>
        ''' The base reset runs first and the event is then marked handled. No field is cleared
        ''' here.
        ''' </summary>
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

#End Region  'Surcharges

#End Region  'Méthodes

    End Class
End Namespace
