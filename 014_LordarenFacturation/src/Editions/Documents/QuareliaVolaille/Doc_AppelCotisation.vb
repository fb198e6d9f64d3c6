' Produces the Word call-for-contribution documents for a contribution (Cotisation) and its
' invoice. The abstract base fills an invoice-style form. It works out the reminder rank and the
' edition date from the edition mode and the invoice's edition history, writes the mailing block
' twice and the payment stub, and rebuilds three named tables (articles, VAT groups, totals). To
' rebuild them, NettoyageTableaux first trims them back to one empty data row, and then one row is
' inserted per item. The same trimming runs on reset, so the tables return to that single-row
' shape. The letter class stands apart: it picks a per-year template in OnLoadingDocuments and
' writes only the addressee block and the edition date.
Imports Lordaren.Facturation.Objets

Imports GallaTor.Common
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop.WordExtensions
Imports GallaTor.UI.Core

Imports Lordaren.Core.Editions


Namespace Editions.Documents.QuareliaVolaille
   Friend MustInherit Class Doc_BaseAppelCotisationCotisationAtmVolaille
      Inherits BaseMultiDepartementWordDocument(Of Cotisation)

#Region " Privés "

      ''' <summary>
      ''' Set once by the derived document. Its value is compared with the two model numbers to
      ''' append (CHAIR) or (LABEL) to the year in Annee1; any other value leaves the bare year.
      ''' </summary>
      Private ReadOnly _NumModele As NumeroModeleDocument

#End Region

#Region " Constructeurs "

      ''' <summary>
      ''' Protected, so only derived documents choose the model number; nombreExemplaires goes
      ''' straight to the base constructor.
      ''' </summary>
      Protected Sub New(ByVal nombreExemplaires As Integer,
                        ByVal numModele As NumeroModeleDocument)
         MyBase.New(nombreExemplaires)
         _NumModele = numModele
      End Sub

#End Region

#Region " Méthodes surchargées "

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Evènement déclenché avant l'écriture des données. Inutile d'enveloper le reste 
      ''' de la méthode de cette routine car les données écrites ne doivent pas être
      ''' réinitialisées car elles ont déjà été imprimées ou sauvegardées.
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         MyBase.OnDocumentBeginWriteData(e)
         If e Is Nothing Then
            Throw New ArgumentNullException("e")
         End If

#Region " Initialisations "
         ' These names must match the table identifiers in the Word template. NettoyageTableaux
         ' repeats the same literals, so a rename has to be made in both places.
         Const TABLEAU_ARTICLES As String = "Tableau_Articles" ' CODE MAGIQUE AU MODELE WORD
         Const TABLEAU_TVA As String = "Tableau_TVA" ' CODE MAGIQUE AU MODELE WORD
         Const TABLEAU_TOTAL As String = "Tableau_Total" ' CODE MAGIQUE AU MODELE WORD
#End Region

#Region " Impression "
         Dim cotisationCourante As Cotisation = e.DataEntity
         Dim factureCourante As Facture = cotisationCourante.Facture
         Dim typeCotisationCourant As TypeCotisation = cotisationCourante.TypeCotisation
         ' Read before the TypeFacture test, so it is evaluated for every invoice, including ones
         ' that end up cancelled.
         Dim cheptel As String = factureCourante.Tiers.FormattedNumeroTiers

         ' Only invoices of type "F" are printed. For any other type the Else branch sets Cancel,
         ' and nothing in the document is written or cleared.
         If factureCourante.TypeFacture = "F" Then
            ' Que pour les factures
            If Not WindowsFont.CheckFont("Code 128") Then
               UserMessage.MessageCritical("Edition impossible",
                                           "L'édition de cet appel de cotisation n'est pas possible car " &
                                           "la police 'Code 128' n'est pas installée correctement sur votre poste.")
               e.Cancel = True
               e.Handled = True
               Exit Sub
            End If

            ' ~~~~~~~~~~~~~~~~~~~
            ' On calcule l'historique de l'édition
            ' ~~~~~~~~~~~~~~~~~~~
            ' La date de mise en facturation
            Dim dateMiseFacturation As Date
            ' Le rang du suivi
            Dim rang As Byte
            ' On recalcule les valeurs financières des paiements et donc les statuts.
            factureCourante.RecalculTotaux()
            ' With no edition history this is the first call. It gets rank 0 and is dated from
            ' DateMiseFacturation when the contribution type asks for it, otherwise from the
            ' current date.
            If factureCourante.EditionAppelCotisation Is Nothing Then
               dateMiseFacturation = If(typeCotisationCourant.UtiliserDateMiseFacturation, factureCourante.DateMiseFacturation, Date.Now)
               rang = 0
            Else
               ' A re-edition reproduces a past edition. The rank comes from the history entry,
               ' and so does the date, unless the type imposes DateMiseFacturation.
               If e.ModeEdition = ModeEditionDocument.Reedition Then
                  rang = e.EditHistoView.Rang
                  dateMiseFacturation = If(typeCotisationCourant.UtiliserDateMiseFacturation, factureCourante.DateMiseFacturation, e.EditHistoView.DateHeureEdition)
               ElseIf e.ModeEdition = ModeEditionDocument.EditionHasard Then
                  ' EditionHasard also reuses the history entry but always takes its edition
                  ' timestamp, ignoring UtiliserDateMiseFacturation.
                  rang = e.EditHistoView.Rang
                  dateMiseFacturation = e.EditHistoView.DateHeureEdition
               Else
                  ' Any other mode is a new reminder: dated now and one rank above the last
                  ' follow-up, e.g. a last rank of 1 gives 2. CByte raises OverflowException if
                  ' the last rank is already 255.
                  dateMiseFacturation = Date.Now
                  rang = CByte(factureCourante.EditionAppelCotisation.DernierSuivi.Rang + 1)
               End If
            End If

            Dim rangToString As String
            Dim suffixe As String
            Dim textRappel As String
            ' The rank drives the heading. Rank 0 leaves the number, suffix and RAPPEL text empty;
            ' 1 gives "1" + "er" + RAPPEL; 3 gives "3" + "ème" + RAPPEL. The same three values
            ' fill both Rg1/Exp1/Rap1 and Rg2/Exp2/Rap2.
            If rang = 0 Then
               rangToString = String.Empty
               suffixe = String.Empty
               textRappel = String.Empty
            ElseIf rang = 1 Then
               rangToString = rang.ToNumberString
               suffixe = "er"
               textRappel = "RAPPEL"
            Else
               rangToString = rang.ToNumberString
               suffixe = "ème"
               textRappel = "RAPPEL"
            End If

            With e.Document
               ' TABLEAU COURRIER
               .FormFieldSetValue("Cheptel1", cheptel)
               .FormFieldSetValue("NumFact1", factureCourante.LibelleNumeroOrdreComplet)
               .FormFieldSetValue("Rg1", rangToString)
               .FormFieldSetValue("Exp1", suffixe)
               .FormFieldSetValue("Rap1", textRappel)
               .FormFieldSetValue("NomEleveur1", factureCourante.Destinataire1)
               .FormFieldSetValue("Adresse", factureCourante.AdresseSeuleFormatted.ToPrintString)
               .FormFieldSetValue("CPVille1", factureCourante.CodePostalCommune)
               .FormFieldSetValue("DtEdition", dateMiseFacturation.ToShortDateString)

               If _NumModele = NumeroModeleDocument.AppelCotisationChairQuareliaVolaille Then
                  .FormFieldSetValue("Annee1", factureCourante.Annee.Notation4Chiffres & " (CHAIR)")
               ElseIf _NumModele = NumeroModeleDocument.AppelCotisationLabelQuareliaVolaille Then
                  .FormFieldSetValue("Annee1", factureCourante.Annee.Notation4Chiffres & " (LABEL)")
               Else
                  .FormFieldSetValue("Annee1", factureCourante.Annee.Notation4Chiffres)
               End If

               ' --> Effacement des lignes d'articles
               ' --> Effacement des lignes du tableau des tva
               NettoyageTableaux(e.Document)

               ' AJOUT DES LIGNES DU TABLEAU ARTICLES
               If factureCourante.Articles.Count > 1 Then
                  ' After cleanup the table keeps exactly one data row (row 2), so Count - 1 rows
                  ' are added beneath it; with 3 articles, rows 2, 3 and 4 receive them. One
                  ' article adds nothing, and zero articles leave row 2 blank.
                  .TableauAjouterLignesDessous(TABLEAU_ARTICLES, 2, factureCourante.Articles.Count - 1)
               End If
               ' AJOUT DES LIGNES DU TABLEAU TVA
               If factureCourante.GroupesTva.Count > 1 Then
                  ' Same sizing for VAT groups: one row per group, starting at row 2.
                  .TableauAjouterLignesDessous(TABLEAU_TVA, 2, factureCourante.GroupesTva.Count - 1)
               End If

               ' REMPLISSAGE DU TABLEAU DES ARTICLES
               Dim numLigneArticle As Integer = 0
               ' numLigneArticle is the zero-based item index, so row 2 + index lines up with the
               ' rows created above.
               For Each a As Article In factureCourante.Articles
                  ' For these two special tariff references the quantity is multiplied by 1000
                  ' before N0 formatting, e.g. 2.5 becomes 2500. The unit price below then gets
                  ' three decimals and a (les 1000) tag, where other articles get two.
                  If a.TarifArticleRefTypeSpecial = "CVOV" Or a.TarifArticleRefTypeSpecial = "CDVO" Then
                     .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 1, (a.NombreElement * 1000D).ToCustomString("N0"))
                  Else
                     ' Other articles show two decimals only when flagged
                     ' NombreElementAvecDecimales, otherwise a whole number.
                     If a.NombreElementAvecDecimales Then
                        .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 1, a.NombreElement.ToCustomString("N2"))
                     Else
                        .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 1, a.NombreElement.ToCustomString("N0"))
                     End If
                  End If
                  If String.IsNullOrEmpty(a.Observations) Then
                     .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 2, a.TarifArticleLibelle)
                  Else
                     ' An observation goes on a new line in parentheses under the tariff label;
                     ' vbCr is Word's paragraph break.
                     .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 2, ("{0}" & vbCr & "({1})").ToFormatInvariant(a.TarifArticleLibelle, a.Observations))
                  End If
                  If a.TarifArticleRefTypeSpecial = "CVOV" Or a.TarifArticleRefTypeSpecial = "CDVO" Then
                     .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 3, a.TarifArticleMontantUnitHT.ToCurrencyString(3) & " (les 1000)")
                  Else
                     .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 3, a.TarifArticleMontantUnitHT.ToCurrencyString(2))
                  End If
                  .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 4, a.Net.HT.ToCurrencyString(2))
                  .TableauSetValeurCellule(TABLEAU_ARTICLES, 2 + numLigneArticle, 5, a.TarifArticleCodeTva)
                  numLigneArticle += 1
               Next
               ' REMPLISSAGE DU TABLEAU TVA
               Dim listeGroupesTva As New List(Of GroupeTva)
               ' GroupesTva is enumerated as Integer-keyed pairs. Its values are copied into a
               ' list and sorted with GroupeTva's default comparison, so the rows follow that
               ' order rather than the dictionary's enumeration order.
               For Each tva As KeyValuePair(Of Integer, GroupeTva) In factureCourante.GroupesTva
                  listeGroupesTva.Add(tva.Value)
               Next
               listeGroupesTva.Sort()
               ' The counter is reused for the VAT table and reset so its rows also start at 2.
               numLigneArticle = 0
               For Each groupe As GroupeTva In listeGroupesTva
                  .TableauSetValeurCellule(TABLEAU_TVA, 2 + numLigneArticle, 1, groupe.CodeTva)
                  .TableauSetValeurCellule(TABLEAU_TVA, 2 + numLigneArticle, 2, groupe.TotalHT.ToCurrencyString(2))
                  .TableauSetValeurCellule(TABLEAU_TVA, 2 + numLigneArticle, 3, groupe.TauxTva.ToPourcentString(2))
                  .TableauSetValeurCellule(TABLEAU_TVA, 2 + numLigneArticle, 4, groupe.TotalTva.ToCurrencyString(2))
                  numLigneArticle += 1
               Next
               ' REMPLISSAGE DU TABLEAU TOTAL
               .TableauSetValeurCellule(TABLEAU_TOTAL, 1, 2, factureCourante.Net.HT.ToCurrencyString(2))
               .TableauSetValeurCellule(TABLEAU_TOTAL, 2, 2, factureCourante.Net.Tva.ToCurrencyString(2))
               .TableauSetValeurCellule(TABLEAU_TOTAL, 3, 2, factureCourante.Net.Ttc.ToCurrencyString(2))

               ' REMPLISSAGE DE LA ECHEANCE
               If rang = 0 Then
                  ' A first edition uses the invoice's own payment deadline.
                  .FormFieldSetValue("DtLimite", factureCourante.DateLimitePaiement.ToShortDateString)
               Else
                  ' A reminder's deadline is the edition date plus the delay
                  ' DonneDelaiPaiementRappel gives for that rank; a 15-day delay puts the limit 15
                  ' days after dateMiseFacturation.
                  .FormFieldSetValue("DtLimite", dateMiseFacturation.AddDays(Cotisation.DonneDelaiPaiementRappel(rang)).ToShortDateString)
               End If
               .FormFieldSetValue("Annee3", factureCourante.Annee.Notation4Chiffres)
               .FormFieldSetValue("NumFactSeul", factureCourante.LibelleNumeroOrdre)
               .FormFieldSetValue("Montant2", factureCourante.Net.Ttc.ToCurrencyString(2))
               ' 2EME PARTIE
               '    TABLEAU COURRIER
               .FormFieldSetValue("Annee4", factureCourante.Annee.Notation4Chiffres)
               .FormFieldSetValue("Rg2", rangToString)
               .FormFieldSetValue("Exp2", suffixe)
               .FormFieldSetValue("Rap2", textRappel)
               .FormFieldSetValue("Cheptel2", cheptel)
               .FormFieldSetValue("NumFact2", factureCourante.LibelleNumeroOrdreComplet)
               .FormFieldSetValue("NomEleveur2", factureCourante.Destinataire1)
               .FormFieldSetValue("CPVille2", factureCourante.CodePostalCommune)
               ' 2EME PARTIE
               '    TABLEAU TALON
               .FormFieldSetValue("Annee5", factureCourante.Annee.Notation4Chiffres)
               ' The stub amount is the same Net.Ttc shown in Montant2 and in the total table.
               .FormFieldSetValue("MontantTalon", factureCourante.Net.Ttc.ToCurrencyString(2))
               .FormFieldSetValue("CodeBarre", cotisationCourante.SequenceCodeBarrePourImpression)
            End With
         Else
            e.Cancel = True
         End If
         ' Reached both after writing and after a non-"F" cancel; only the font failure leaves
         ' earlier.
         e.Handled = True
#End Region

      End Sub

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Evènement déclenché en cas d'annulation de l'écriture de données.
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         MyBase.OnDocumentResetWrittenData(e)
         If e Is Nothing Then
            Throw New ArgumentNullException("e")
         End If

         ' Trimming undoes the rows inserted during a write and empties the totals column; form
         ' fields keep their written values.
         NettoyageTableaux(e.Document)
         e.Handled = True
      End Sub

#End Region

#Region " Méthodes privées "

      ''' <summary>
      ''' Deletes rows from the last one down to row 3, bottom-up so each index stays valid; a 5-row
      ''' table loses rows 5, 4, then 3. Rows 1 and 2 are kept and row 2 is emptied, the shape the
      ''' write step expects before inserting Count - 1 rows. A table of two rows or fewer skips the
      ''' loop.
      ''' </summary>
      Private Shared Sub NettoyageTableaux(ByVal doc As GallaTor.Office.Interop.WordDocument)
         With doc
            Const TABLEAU_ARTICLES As String = "Tableau_Articles" ' CODE MAGIQUE AU MODELE WORD
            For i As Integer = .TableauNombreLignes(TABLEAU_ARTICLES) To 3 Step -1
               .TableauSupprimeLigne(TABLEAU_ARTICLES, i)
            Next
            .TableauEffaceContenuLigne(TABLEAU_ARTICLES, 2)
            Const TABLEAU_TVA As String = "Tableau_TVA" ' CODE MAGIQUE AU MODELE WORD
            For i As Integer = .TableauNombreLignes(TABLEAU_TVA) To 3 Step -1
               .TableauSupprimeLigne(TABLEAU_TVA, i)
            Next
            .TableauEffaceContenuLigne(TABLEAU_TVA, 2)
            ' The total table keeps its rows; only column 2, where the amounts go, is cleared.
            .TableauEffaceContenuColonne("Tableau_Total", 2)
         End With
      End Sub

#End Region

   End Class

   ''' <summary>
   ''' Letter document tied to one campaign year given at construction. The year selects both the
   ''' description and the template, and only the addressee block and date are written.
   ''' </summary>
   Friend NotInheritable Class Doc_Lettre_AppelCotisationAtmVolaille
      Inherits LordarenWordDocument(Of Cotisation)

#Region " Privés "

      ''' <summary>
      ''' The constructor rejects Nothing but accepts any year. Only 2015 to 2024 get a description
      ''' and a template here.
      ''' </summary>
      Private ReadOnly _Annee As GallaTor.Objets.References.Annee

#End Region

#Region " Constructeurs "

      Public Sub New(ByVal nombreExemplaires As Integer,
                     ByVal annee As GallaTor.Objets.References.Annee)
         MyBase.New(nombreExemplaires)
         If annee Is Nothing Then
            Throw New ArgumentNullException("annee")
         End If
         _Annee = annee
      End Sub

#End Region

#Region " Propriétés surchargées "

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Retourne une description personnalisé du document. Cela peut être utile que
      ''' dans certains cas (document conditionné à une valeur), il est nécessaire
      ''' d'avoir une description paramétrable.
      ''' </summary>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Public Overrides ReadOnly Property Description As String
         Get
            ' Years 2015 to 2024 give the campaign description; any other year yields the "!!
            ' ERROR !!" marker text. The year list has to match the branches in
            ' OnLoadingDocuments.
            Select Case _Annee
               Case 2015, 2016, 2017, 2018, 2019, 2020, 2021, 2022, 2023, 2024 ' ATTENTION MODIFIER LES 2 DOC.
                  Return "Lettre - Appel Cotisation Atm Volaille - Campagne {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
               Case Else
                  Return "!! ERROR !!"
            End Select
         End Get
      End Property

#End Region

#Region " Méthodes surchargées "

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Evènement déclenché avant le chargement du document. Permet de paramétrer la 
      '''   vue.
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
         MyBase.OnLoadingDocuments(e)
         If e Is Nothing Then
            Throw New ArgumentNullException("e")
         End If
         ' Each supported year maps to its own folder and file under Cotisation. For a year
         ' outside 2015 to 2024 no branch matches, and ModeleFileName keeps whatever the base call
         ' left in it.
         If _Annee = 2015 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2015\COTIS_ALSVO_Courrier Volailles Campagne 2015.doc"
         ElseIf _Annee = 2016 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2016\COTIS_ALSVO_Courrier Volailles Campagne 2016.doc"
         ElseIf _Annee = 2017 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2017\COTIS_ALSVO_Courrier Volailles Campagne 2017.doc"
         ElseIf _Annee = 2018 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2018\COTIS_ALSVO_Courrier Volailles Campagne 2018.doc"
         ElseIf _Annee = 2019 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2019\COTIS_ALSVO_Courrier Volailles Campagne 2019.doc"
         ElseIf _Annee = 2020 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2020\COTIS_ALSVO_Courrier Volailles Campagne 2020.doc"
         ElseIf _Annee = 2021 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2021\COTIS_ALSVO_Courrier Volailles Campagne 2021.doc"
         ElseIf _Annee = 2022 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2022\COTIS_ALSVO_Courrier Volailles Campagne 2022.doc"
         ElseIf _Annee = 2023 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2023\COTIS_ALSVO_Courrier Volailles Campagne 2023.doc"
         ElseIf _Annee = 2024 Then
            e.ModeleFileName = ModeleDirectory & "\Cotisation\2024\COTIS_ALSVO_Courrier Volailles Campagne 2024.doc"
         End If
      End Sub

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Evènement déclenché avant l'écriture des données. Inutile d'enveloper le reste 
      ''' de la méthode de cette routine car les données écrites ne doivent pas être
      ''' réinitialisées car elles ont déjà été imprimées ou sauvegardées.
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         MyBase.OnDocumentBeginWriteData(e)
         ' Write never sets Cancel, so this letter is written for every contribution, whatever the
         ' invoice type.
         Write(e)
         e.Handled = True
      End Sub

      Private Shared Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         Dim cotisationCourante As Cotisation = e.DataEntity
         Dim factureCourante As Facture = cotisationCourante.Facture
         Dim typeCotisationCourant As TypeCotisation = cotisationCourante.TypeCotisation

         ' GESTION DU BLOC TIERS
         Dim cheptel As String = factureCourante.Tiers.FormattedNumeroTiers
         ' The mailing address is used when present; otherwise the third party itself serves as
         ' the address through DirectCast, which raises InvalidCastException if it does not
         ' implement IAdresse. The herd number comes from the invoice's third party and the
         ' address from the contribution's.
         Dim adresse As IAdresse = If(cotisationCourante.Tiers.AdresseCourrier, DirectCast(cotisationCourante.Tiers, IAdresse))

         ' Détermination de la date

         Dim dateMiseFacturation As Date = If(e.ModeEdition = ModeEditionDocument.Reedition,
                                              If(typeCotisationCourant.UtiliserDateMiseFacturation,
                                                 factureCourante.DateMiseFacturation,
                                                 e.EditHistoView.DateHeureEdition),
                                              If(typeCotisationCourant.UtiliserDateMiseFacturation,
                                                 factureCourante.DateMiseFacturation,
                                                 Date.Now)
                                             )
         ' The date follows the base document's rules without a rank. A re-edition uses the
         ' history timestamp and any other mode the current date, including EditionHasard, while
         ' UtiliserDateMiseFacturation replaces both with the invoice date.
         With e.Document
            ' TABLEAU COURRIER
            .FormFieldSetValue("Cheptel", cheptel)
            .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
            .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
            .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
            .FormFieldSetValue("DtEdition", dateMiseFacturation.ToShortDateString)
         End With
      End Sub

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Evènement déclenché en cas d'annulation de l'écriture de données.
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
         MyBase.OnDocumentResetWrittenData(e)
         ' Write touches no tables, so reset clears nothing and only marks the event handled.
         e.Handled = True
      End Sub

#End Region

   End Class


End Namespace
