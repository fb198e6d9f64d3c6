' Fills a Word invoice template for a livestock contribution call from a Facture and its
' cotisation complement. Writing merges the selected articles from the contribution and from its
' ATM transfer into one list. It also groups them by VAT sector, then fills header fields, the
' articles table, the VAT summary table and the totals table. Each template table keeps one data
' row (row 2), which is cleared and extended to as many rows as needed before filling.
' NettoyageTableaux removes those extra rows and contents, both before each write and on reset, so
' the tables return to their single-row state.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.FenbeLor
''' <summary>
''' The year passed to the constructor only feeds Description; the values written into the document
''' use the invoice's own Annee and its complement's Annee.
''' </summary>
Friend NotInheritable Class Doc_AppelCotisationTransfertDetteCvoFenbeLor
    Inherits BaseMultiDepartementWordDocument(Of Objets.Facture)
   Private ReadOnly _Annee As Annee

#Region "Constructeurs"
   Public Sub New(nombreExemplaires As Integer, annee As Annee)
      MyBase.New(nombreExemplaires)
      ' The null check runs after the base constructor, because MyBase.New must be the first
      ' statement.
      If annee Is Nothing Then Throw New ArgumentNullException("annee")
      _Annee = annee
   End Sub
#End Region ' Constructeurs

#Region "Proprietes"
   Public Overrides ReadOnly Property Description As String
      Get
         Return "COPIE ANNULEE : Appel Cotisation Elevage Quarelia - Année {0}".ToFormatInvariant(_Annee)
      End Get
   End Property
#End Region ' Proprietes

#Region "Evennements standards"
   Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnLoadingDocuments(e)
      ' The base handler runs first, so this assignment decides the template file used for this
      ' document, relative to ModeleDirectory.
      e.ModeleFileName = ModeleDirectory & "\Cotisation\COTIS_CARAE_Facture Cvo Annulee.doc"
   End Sub

   Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Objets.Facture, WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentBeginWriteData(e)

      ' Préparation des données pour l'édition.
      Dim numeroTiers As String
      Dim dateEdition As Date
      With e.DataEntity
         With e.DataEntity.ComplementCotisation
            With .TypeCotisation
               ' Numéro Tiers formaté.
               numeroTiers = e.DataEntity.Tiers.FormattedNumeroTiers

               ' Recaclul des totaux.
               e.DataEntity.RecalculTotaux()

               ' Date d'édition.
               dateEdition = e.DataEntity.EditionAppelCotisation.SuiviInitial.DateHeureEdition

               '*****
               '* Type de cotisation.
               '*****
               Dim libelleTypeCotisation As String
               Dim espece As String
               Dim especeMAJ As String
               ' The species code picks three labels: the title label, a lowercase phrase for
               ' Espece2 and a short form for Espece3. For example, BO with sub-type FOIP gives
               ' "Bovins (Forfait)". Any other code writes #ERROR# into all three fields instead
               ' of failing.
               Select Case .Espece.ValRef
                  Case "BO"
                     libelleTypeCotisation = "Bovins"
                     espece = "bovine"
                     especeMAJ = "Bovine"
                     If .CodeSousTypeCotisation = "FOIP" Then
                        libelleTypeCotisation &= " (Forfait)"
                     End If
                  Case "OC"
                     libelleTypeCotisation = "Ovins / Caprins"
                     espece = "ovine / caprine"
                     especeMAJ = "Ovi./Cap."
                  Case Else
                     libelleTypeCotisation = "#ERROR#"
                     espece = "#ERROR#"
                     especeMAJ = "#ERROR#"
               End Select
               ' Regroupement par code TVA de tous les articles à facturer.
               Dim regroupement As New GroupeTvaDictionary
               ' Liste des articles à facturer.
               Dim listeCotisationArticle As New List(Of CotisationArticle)
               ' Regroupe tous les articles à facturer (Cotisation + CVO)
               For Each ca As CotisationArticle In e.DataEntity.ComplementCotisation.ArticlesTous.Values
                  ' Only articles flagged Selectionne are billed. Each one goes both to the list
                  ' that drives the articles table and to the VAT grouping, so the two tables
                  ' describe the same articles.
                  If ca.Selectionne Then
                     listeCotisationArticle.Add(ca)
                     regroupement.AddArticle(ca)
                  End If
               Next ca
               ' ATM transfer articles are appended after the contribution articles, so they print
               ' below them in the articles table.
               For Each ca As CotisationArticle In e.DataEntity.ComplementCotisation.CotisationTransfertAtm.ArticlesTous.Values
                  If ca.Selectionne Then
                     listeCotisationArticle.Add(ca)
                     regroupement.AddArticle(ca)
                  End If
               Next ca

               ' Calcul du total sur les articles sélectionnés.
               Dim montantsSelectionnes As New Montant
               ' Totals are summed from the selected articles' Net amounts, so unselected articles
               ' never count. For example, nets of 100 HT and 20 HT give 120 HT for both
               ' Montant1's base and Tableau_Total.
               For Each ca As CotisationArticle In listeCotisationArticle
                  montantsSelectionnes.Add(ca.Net)
               Next ca

               With e.Document
                  ' Numéro Tiers.
                  .FormFieldSetValue("Cheptel1", numeroTiers)

                  ' Numéro Ordre Facture.
                  .FormFieldSetValue("NumFact1", e.DataEntity.LibelleNumeroOrdreComplet)

                  ' Gestion des colones "Libellé1 & Libellé2"
                  ' Permet d'afficher le libellé du second articles ATM dans une
                  ' seconde colonne.
                  Dim afficheLibelleAtm As Boolean = False
                  ' One article with CVO is enough to print the whole ATM mention block, so the
                  ' loop stops at the first hit.
                  For Each ca As CotisationArticle In listeCotisationArticle
                     If ca.HasCvo Then
                        afficheLibelleAtm = True
                        Exit For
                     End If
                  Next ca
                  If afficheLibelleAtm Then
                     .FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(e.DataEntity.ComplementCotisation.Annee.Notation4Chiffres))
                     .FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
                     .FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
                     .FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")

                  Else
                     ' The four ATM fields are explicitly emptied so the block stays blank when no
                     ' selected article carries CVO.
                     .FormFieldSetValue("MentionATM_Titre", String.Empty)
                     .FormFieldSetValue("MentionATM_1", String.Empty)
                     .FormFieldSetValue("MentionATM_2", String.Empty)
                     .FormFieldSetValue("MentionATM_3", String.Empty)
                  End If
                  ' Entete de la facture (adresse).
                  .FormFieldSetValue("NomEleveur1", e.DataEntity.Destinataire1)
                  .FormFieldSetValue("Adresse", e.DataEntity.AdresseSeuleFormatted.ToPrintString)
                  .FormFieldSetValue("CPVille1", e.DataEntity.CodePostalCommune)

                  ' Date d'édition.
                  .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
                  ' Date prélèvement.
                  .FormFieldSetValue("Annee1", e.DataEntity.Annee.Notation4Chiffres)
                  ' Années & Espèces.
                  .FormFieldSetValue("Espece1", libelleTypeCotisation)
                  .FormFieldSetValue("Annee2", e.DataEntity.Annee.Notation4Chiffres)
                  .FormFieldSetValue("Espece2", espece)
                  ' Montant TTC de l'appel cotisation.
                  .FormFieldSetValue("Montant1", montantsSelectionnes.Ttc.ToCurrencyString(2))

                  ' Supression et préparation des tableaux.
                  NettoyageTableaux(e.Document)
                  ' Génération dynamique des lignes.
                  If listeCotisationArticle.Count > 1 Then
                     ' Row 2 is the template's only data row, and Count - 1 rows are added beneath
                     ' it. For example, three articles add two rows and fill rows 2 to 4. The
                     ' cleanup just above ensures the table starts from that single row, so extra
                     ' rows never accumulate.
                     .TableauAjouterLignesDessous("Tableau_Articles",
                                                  2, (listeCotisationArticle.Count - 1))
                  End If
                  ' The VAT table follows the same rule, with one row per distinct VAT sector in
                  ' the grouping.
                  If regroupement.Count > 1 Then
                     .TableauAjouterLignesDessous("Tableau_TVA",
                                                  2, (regroupement.Count - 1))
                  End If

                  ' Remplissage des informations dans les tableaux.
                  ' Tableau des articles à facturer.
                  Dim indexLigne As Integer = 0
                  ' Format pour les cases "Nombre".
                  Dim formatNombre As String = If(e.DataEntity.Articles.NombreElementsContainsDecimales, "N2", "N0")
                  ' The n-th article goes to table row 2 + n. The N2 or N0 count format is chosen
                  ' from the invoice's Articles collection rather than from this list, so every
                  ' row shares it. Column 5 looks up the article's VAT group by sector id, which
                  ' is present because every listed article was also added to regroupement.
                  For Each cotisArticle As CotisationArticle In listeCotisationArticle
                     ' [1] : Nombre.
                     .TableauSetValeurCellule("Tableau_Articles",
                                              2 + indexLigne, 1, cotisArticle.NombreElement.ToCustomString(formatNombre))
                     ' [2] : Libellé.
                     If String.IsNullOrEmpty(cotisArticle.Observations) Then
                        .TableauSetValeurCellule("Tableau_Articles",
                                                 2 + indexLigne, 2, cotisArticle.TarifArticleLibelle)
                     Else
                        ' When observations exist, the label cell holds the tariff label, then the
                        ' observation in parentheses on a new paragraph through vbCr.
                        .TableauSetValeurCellule("Tableau_Articles",
                                                 2 + indexLigne, 2, ("{0}" & vbCr & "({1})").ToFormatInvariant(cotisArticle.TarifArticleLibelle, cotisArticle.Observations))
                     End If
                     ' [3] : Montant unitaire.
                     .TableauSetValeurCellule("Tableau_Articles",
                                              2 + indexLigne, 3, cotisArticle.TarifArticleMontantUnitHT.ToCurrencyString(2))
                     ' [4] : Total H.T.
                     .TableauSetValeurCellule("Tableau_Articles",
                                              2 + indexLigne, 4, cotisArticle.Net.HT.ToCurrencyString(2))
                     ' [5] : Code TVA.
                     .TableauSetValeurCellule("Tableau_Articles",
                                              2 + indexLigne, 5, regroupement(cotisArticle.TarifArticleCodeIdSecteurTva).CodeTva)
                     indexLigne += 1
                  Next cotisArticle
                  ' Tableau récapitulatif TVA.
                  Dim listTva As New List(Of GroupeTva)
                  ' Groups are copied into a list and sorted with GroupeTva's own ordering, so the
                  ' VAT rows do not follow dictionary order.
                  For Each kvp As KeyValuePair(Of Integer, GroupeTva) In regroupement
                     listTva.Add(kvp.Value)
                  Next kvp
                  listTva.Sort()
                  ' The row counter restarts because the VAT table also starts its data at row 2.
                  indexLigne = 0
                  For Each tva As GroupeTva In listTva
                     ' [1] : Code Tva.
                     .TableauSetValeurCellule("Tableau_TVA",
                                              2 + indexLigne, 1, tva.CodeTva)
                     ' [2] : Total H.T.
                     .TableauSetValeurCellule("Tableau_TVA",
                                              2 + indexLigne, 2, tva.TotalHT.ToCurrencyString(2))
                     ' [3] : Taux TVA.
                     .TableauSetValeurCellule("Tableau_TVA",
                                              2 + indexLigne, 3, tva.TauxTva.ToPourcentString(2))
                     ' [4] : Montant Tva.
                     .TableauSetValeurCellule("Tableau_TVA",
                                              2 + indexLigne, 4, tva.TotalTva.ToCurrencyString(2))
                     indexLigne += 1
                  Next tva
                  ' Tableau des totaux.
                  .TableauSetValeurCellule("Tableau_Total",
                                           1, 2, montantsSelectionnes.HT.ToCurrencyString(2))
                  ' Tableau_Total has fixed rows for HT, VAT and TTC, in that order, all written
                  ' in column 2, which is the column NettoyageTableaux clears.
                  .TableauSetValeurCellule("Tableau_Total",
                                           2, 2, montantsSelectionnes.Tva.ToCurrencyString(2))
                  .TableauSetValeurCellule("Tableau_Total",
                                           3, 2, montantsSelectionnes.Ttc.ToCurrencyString(2))

                  ' Date Limite de paiement
                  .FormFieldSetValue("DtLimite", e.DataEntity.DateLimitePaiement.ToShortDateString)

                  ' Informations clés.
                  .FormFieldSetValue("Espece3", especeMAJ)
                  .FormFieldSetValue("Annee3", e.DataEntity.Annee.Notation4Chiffres)

                  ' Pied de page (Numéro & étiquette).
                  .FormFieldSetValue("NumFactSeul", e.DataEntity.LibelleNumeroOrdre)
               End With
            End With
         End With
      End With

      ' Document traité.
      e.Handled = True
   End Sub

   ''' <summary>
   ''' On reset, only the table changes are undone here; the form fields keep the values written.
   ''' </summary>
   Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Objets.Facture, WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentResetWrittenData(e)

      ' Nettoyage des modifications apportées par le document.
      NettoyageTableaux(e.Document)

      ' Document traité.
      e.Handled = True
   End Sub
#End Region ' Evennements standards

#Region "Methodes génériques"
   ''' <summary>
   ''' Restores each dynamic table to its header plus one blank data row 2. Rows are deleted from
   ''' the last one down to row 3, so each deletion leaves the indices still to visit unchanged. For
   ''' example, with 5 rows, rows 5, 4 and 3 are removed. With 2 rows or fewer, the loop does
   ''' nothing and only the row clear applies.
   ''' </summary>
   Private Shared Sub NettoyageTableaux(doc As WordDocument)
      With doc
         ' Suppression des lignes ajoutées.
         For indexLigne As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
            .TableauSupprimeLigne("Tableau_Articles", indexLigne)
         Next indexLigne
         ' Nettoye la première ligne.
         .TableauEffaceContenuLigne("Tableau_Articles", 2)

         ' Suppression des lignes ajoutées.
         For indexLigne As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
            .TableauSupprimeLigne("Tableau_TVA", indexLigne)
         Next indexLigne
         ' Nettoye la première ligne.
         .TableauEffaceContenuLigne("Tableau_TVA", 2)

         ' Tableau des Totaux.
         .TableauEffaceContenuColonne("Tableau_Total", 2)

      End With
   End Sub
#End Region ' Methodes génériques

End Class
End Namespace
