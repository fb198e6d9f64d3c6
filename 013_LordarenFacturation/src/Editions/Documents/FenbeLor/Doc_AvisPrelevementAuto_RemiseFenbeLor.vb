' Builds the Word notice of automatic direct debit for an invoice that carries a discount, with a
' pre-SEPA layout or a SEPA layout depending on the year given at construction. That year decides
' the Description text, the template that OnLoadingDocuments picks and the writer that
' OnDocumentBeginWriteData calls, so all three switch together. Each writer cancels the edition
' when the invoice has no discount rate (the SEPA writer also when it has no SEPA data). Otherwise
' it recomputes totals, fills the form fields and grows the articles and VAT tables.
' NettoyageTableaux shrinks those tables back to one empty data row before each fill and on reset,
' so every fill starts from the same table shape.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Core.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions

Namespace Editions.Documents.FenbeLor

  ''' <summary>
  ''' One instance is tied to one year for its whole life, because _Annee is read-only and set only
  ''' in the constructor.
  ''' </summary>
  Friend NotInheritable Class Doc_AvisPrelevementAuto_RemiseFenbeLor
    Inherits LordarenWordDocument(Of Facture)

#Region "Fields"
    ''' <summary>
    ''' Never Nothing after construction. Years up to 2013 select the pre-SEPA layout and later
    ''' years the SEPA one, and the same test is repeated in Description, OnLoadingDocuments and
    ''' OnDocumentBeginWriteData.
    ''' </summary>
    Private ReadOnly _Annee As Annee
#End Region

#Region "Public Constructors"

    ''' <summary>
    ''' The copy count goes to the base constructor unchanged, and that call runs before the year is
    ''' checked. A missing year is rejected here so the later year comparisons never meet Nothing.
    ''' </summary>
    Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
      MyBase.New(nombreExemplaires)

      If annee Is Nothing Then Throw New ArgumentNullException("annee")

      _Annee = annee
    End Sub

#End Region

#Region "Public Properties"

    Public Overrides ReadOnly Property Description As String
      Get
        ' The boundary is inclusive: 2013 gives the pre-SEPA label and 2014 the SEPA one. It must
        ' stay in step with the template choice and the writer dispatch.
        If _Annee <= 2013 Then
          Return "Avis de prélèvement Chambre de region Quarelia"
        Else
          Return "Avis de prélèvement SEPA Chambre de region Quarelia"
        End If
      End Get
    End Property

#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' The base handler runs first, and ModeleFileName is then overwritten, so any template name
    ''' the base set is replaced. Each template must contain the fields and tables its writer fills:
    ''' the SEPA one needs NumRUM, DtTitre and NumOctave, and the older one needs NumCompta.
    ''' </summary>
    Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")

      MyBase.OnLoadingDocuments(e)
      If _Annee <= 2013 Then
        e.ModeleFileName = ModeleDirectory & "\Facturation\RALLADOR_Avis de prelevement Remise.doc"
      Else
        e.ModeleFileName = ModeleDirectory & "\Facturation\RALLADOR_Avis de prelevement Remise SEPA.doc"
      End If
    End Sub

    ''' <summary>
    ''' Dispatches on the same year test as the template choice, so the chosen writer always matches
    ''' the loaded template. Handled is set afterwards on every path; on the cancel paths the
    ''' writers have already set Cancel, and this line leaves Cancel as it is.
    ''' </summary>
    Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
      MyBase.OnDocumentBeginWriteData(e)

      If _Annee <= 2013 Then
        Write_PrelNational(e)
      Else
        Write_Sepa(e)
      End If

      e.Handled = True
    End Sub

    ''' <summary>
    ''' Pre-SEPA writer. Bank details come from the invoice's direct-debit adhesion, and the title
    ''' number uses the complete label.
    ''' </summary>
    Private Shared Sub Write_PrelNational(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
      Dim fact = e.DataEntity
      Dim prest = fact.Prestation

      ' With a zero discount rate nothing is written: Cancel and Handled are set and the method
      ' returns before any field is touched.
      If fact.TauxRemiseFacture = 0 Then
        e.Cancel = True
        e.Handled = True
        Return
      End If

      Dim numCompte = fact.Tiers.FormattedNumeroTiers
      Dim cheptel As Elevage.Objets.Belterex.Cheptel = Nothing
      ' A third party whose number type is Cheptel gets its mail address from AdresseCourrier. If
      ' the type differs or TryCast yields Nothing, the invoice itself serves as the address
      ' through IAdresse. The invoice address is still printed separately in the "Fact" fields.
      If fact.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
        cheptel = TryCast(fact.Tiers, Elevage.Objets.Belterex.Cheptel)
      End If

      Dim adresseEnvoi As IAdresse = If(cheptel Is Nothing, CType(fact, IAdresse), cheptel.AdresseCourrier)

      ' Totals are recomputed before Net, GroupesTva and the article amounts are read below, so
      ' the tables and the totals show the same figures.
      fact.RecalculTotaux()

      ' Once the notice has been edited, the date of that first edition is printed again, so
      ' reprints keep the original date; otherwise the current date is used.
      Dim dateEdit = If(fact.EditionAvisPrelevement Is Nothing, DateTime.Now, fact.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

      With e.Document
        .FormFieldSetValue("NumAvis", fact.LibelleNumeroOrdreComplet)

        'data
        .FormFieldSetValue("NumTitre", fact.LibelleNumeroTitreComplet)
        Dim cmd = fact.Commande
        ' An invoice with no order prints " - " in place of the order number.
        If cmd Is Nothing Then
          .FormFieldSetValue("NumCommande", " - ")
        Else
          .FormFieldSetValue("NumCommande", cmd.LibelleNumeroCommandeComplet)
        End If
        .FormFieldSetValue("DtSaisie", fact.DateCreation.ToShortDateString)

        .FormFieldSetValue("NomEleveur", adresseEnvoi.Destinataire1)
        .FormFieldSetValue("Adresse", adresseEnvoi.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVille", adresseEnvoi.CodePostalCommune)
        .FormFieldSetValue("DtEdition", dateEdit.ToShortDateString)
        .FormFieldSetValue("NumTiers", numCompte)

        ' The code is printed in parentheses, for example "(ABC)", and the field is set to an
        ' empty string when the code is missing.
        If String.IsNullOrEmpty(fact.Tiers.CodeBellemex) Then
          .FormFieldSetValue("NumCompta", "")
        Else
          .FormFieldSetValue("NumCompta", "(" & fact.Tiers.CodeBellemex & ")") 'core0888
        End If

        .FormFieldSetValue("NomEleveurFact", fact.Destinataire1)
        .FormFieldSetValue("AdresseFact", fact.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVilleFact", fact.CodePostalCommune)

        Dim DescriptionPrestation As String
        ' With a print label "X" and a period label "Y" the description reads "X - Y"; with no
        ' period label it is just "X".
        If String.IsNullOrEmpty(fact.LibelleAnneeMoisCL) Then
          DescriptionPrestation = prest.LibellePrestationForPrint
        Else
          DescriptionPrestation = prest.LibellePrestationForPrint & " - " & fact.LibelleAnneeMoisCL
        End If
        .FormFieldSetValue("TypeAvis", DescriptionPrestation)
        ' The {0:P2} placeholder shows the rate as a percentage with two decimals, so 0.05 prints
        ' as 5.00 % (separators follow the current culture). The same rate feeds the message field
        ' below.
        .FormFieldSetValue("Remise", "Remise {0:P2}".ToFormat(fact.TauxRemiseFacture))
        .FormFieldSetValue("MessageRemise", "Une remise de {0:P2} vous a été accordée sur cette prestation car vous avez choisi de payer par prélèvement automatique.".ToFormat(fact.TauxRemiseFacture))
        .FormFieldSetValue("DtEcheance", fact.DemandeFacturation.DateReglement.ToShortDateString)

        'prélèvement
        If fact.AdhesionPrelevement IsNot Nothing Then
          .FormFieldSetValue("InfoBanque", fact.AdhesionPrelevement.NomBanque & " n° " & fact.AdhesionPrelevement.RibComplet & ".")
        Else
          .FormFieldSetValue("InfoBanque", ".")
        End If

        Dim controleurLaitier As String = " "
        ' The controller line is built only when a sector code exists, a prestation exists and its
        ' category is "CLAIT". The sector is fetched only after SecteurExists confirms it, and in
        ' every other case the field gets a single space.
        If Not String.IsNullOrEmpty(fact.SecteurCL) AndAlso prest IsNot Nothing AndAlso prest.CodeCategorie = "CLAIT" Then
          Dim secCL As Elevage.Objets.Belterex.Secteur = Nothing
          If Elevage.Objets.Belterex.Secteur.SecteurExists(fact.SecteurCL) Then
            secCL = Elevage.Objets.Belterex.Secteur.GetSecteur(fact.SecteurCL)
          End If
          If secCL IsNot Nothing Then
            controleurLaitier = "Votre contrôleur laitier : " & secCL.NumeroSecteur & " - " & secCL.NomControleur
          End If
        End If
        .FormFieldSetValue("ControleurLaitier", controleurLaitier)

        'NETTOYAGE
        NettoyageTableaux(e.Document)

        ' Cleaning left exactly one data row, row 2, so Count - 1 rows are added below it. For
        ' example, 4 articles add 3 rows, giving rows 2 to 5; 0 or 1 article adds none.
        If fact.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, fact.Articles.Count - 1)
        If fact.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, fact.GroupesTva.Count - 1)

        'COMPOSANTS
        Dim curLig = 0
        ' One format serves the whole quantity column: N2 when any quantity has decimals, N0
        ' otherwise. So 2 and 1.5 both print with two decimals.
        Dim ff = If(fact.Articles.NombreElementsContainsDecimales, "N2", "N0")
        For Each art In fact.Articles
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 1, art.NombreElement.ToCustomString(ff))
          ' Both sides of Or are evaluated. Observations are added on a second line in parentheses
          ' unless they are empty or the invoice category is "CLAIT".
          If String.IsNullOrEmpty(art.Observations) Or fact.CodeCategoriePrestation = "CLAIT" Then
            .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 2, art.TarifArticleLibelle)
          Else
            .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 2, ("{0}" & vbLf & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))
          End If
          ' Unit gross is shown with 2 decimals, unit total with 3 and line net with 2.
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 3, art.MontantUnitBrutHT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 4, art.MontantUnitTotalHT.ToCurrencyString(3))
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 5, art.Net.HT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 6, art.TarifArticleCodeTva)
          curLig += 1
        Next

        ' The VAT groups are key/value pairs, so their values are copied to a list and sorted with
        ' GroupeTva's default comparison. List.Sort throws if GroupeTva offers no such comparison.
        Dim listeGroupesTva = New List(Of GroupeTva)
        For Each kvp In fact.GroupesTva
          listeGroupesTva.Add(kvp.Value)
        Next
        listeGroupesTva.Sort()

        curLig = 0
        For Each groupe In listeGroupesTva
          .TableauSetValeurCellule("Tableau_TVA", 2 + curLig, 1, groupe.CodeTva)
          .TableauSetValeurCellule("Tableau_TVA", 2 + curLig, 2, groupe.TotalHT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_TVA", 2 + curLig, 3, groupe.TauxTva.ToPourcentString(2))
          .TableauSetValeurCellule("Tableau_TVA", 2 + curLig, 4, groupe.TotalTva.ToCurrencyString(2))
          curLig += 1
        Next

        ' Column 2 of the totals table holds, from row 1 to row 3, the net amount before tax, the
        ' tax and the amount with tax.
        .TableauSetValeurCellule("Tableau_Total", 1, 2, fact.Net.HT.ToCurrencyString(2))
        .TableauSetValeurCellule("Tableau_Total", 2, 2, fact.Net.Tva.ToCurrencyString(2))
        .TableauSetValeurCellule("Tableau_Total", 3, 2, fact.Net.Ttc.ToCurrencyString(2))

        ' A single article with HasCvo is enough to print the four mention fields, titled with the
        ' invoice's four-digit year. Otherwise all four are set to empty strings.
        Dim hasCvoAtm As Boolean = False
        For Each art In fact.Articles
          If art.HasCvo Then
            hasCvoAtm = True
            Exit For
          End If
        Next
        If hasCvoAtm Then
          .FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(fact.Annee.Notation4Chiffres))
          .FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
          .FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
          .FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
        Else
          .FormFieldSetValue("MentionATM_Titre", String.Empty)
          .FormFieldSetValue("MentionATM_1", String.Empty)
          .FormFieldSetValue("MentionATM_2", String.Empty)
          .FormFieldSetValue("MentionATM_3", String.Empty)
        End If

      End With

      ' Reached only on a successful fill; the cancel branch above sets Handled itself.
      e.Handled = True
    End Sub

    ''' <summary>
    ''' SEPA writer, with the same flow as the pre-SEPA one. It also requires SEPA data, splits the
    ''' title into number and date, prints the mandate reference, uses NumOctave instead of
    ''' NumCompta and shows IBAN and BIC. Shared steps must be changed in both writers.
    ''' </summary>
    Private Shared Sub Write_Sepa(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
      Dim fact = e.DataEntity
      Dim prest = fact.Prestation
      Dim sepa = fact.Sepa

      ' Same zero-discount cancel as in the pre-SEPA writer. It is checked before the SEPA data,
      ' and either condition alone stops the edition.
      If fact.TauxRemiseFacture = 0 Then
        e.Cancel = True
        e.Handled = True
        Return
      End If

      ' Without SEPA data there is no mandate or bank account to print, so the edition is
      ' cancelled before any field is written.
      If sepa Is Nothing Then
        e.Cancel = True
        e.Handled = True
        Return
      End If

      Dim numCompte = fact.Tiers.FormattedNumeroTiers
      Dim cheptel As Elevage.Objets.Belterex.Cheptel = Nothing
      If fact.Tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then
        cheptel = TryCast(fact.Tiers, Elevage.Objets.Belterex.Cheptel)
      End If

      Dim adresseEnvoi As IAdresse = If(cheptel Is Nothing, CType(fact, IAdresse), cheptel.AdresseCourrier)

      ' Recomputed before any amount or VAT group is read, as in the pre-SEPA writer.
      fact.RecalculTotaux()

      Dim dateEdit = If(fact.EditionAvisPrelevement Is Nothing, DateTime.Now, fact.EditionAvisPrelevement.SuiviInitial.DateHeureEdition)

      With e.Document
        .FormFieldSetValue("NumAvis", fact.LibelleNumeroOrdreComplet)

        'data
        .FormFieldSetValue("NumTitre", fact.LibelleNumeroTitre)
        .FormFieldSetValue("DtTitre", fact.LibelleDateTitre)
        Dim cmd = fact.Commande
        If cmd Is Nothing Then
          .FormFieldSetValue("NumCommande", " - ")
        Else
          .FormFieldSetValue("NumCommande", cmd.LibelleNumeroCommandeComplet)
        End If
        .FormFieldSetValue("DtSaisie", fact.DateCreation.ToShortDateString)

        ' The unique mandate reference comes from the SEPA data, which was checked to be present
        ' above.
        .FormFieldSetValue("NumRUM", sepa.ReferenceUniqueMandat)
        .FormFieldSetValue("NomEleveur", adresseEnvoi.Destinataire1)
        .FormFieldSetValue("Adresse", adresseEnvoi.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVille", adresseEnvoi.CodePostalCommune)
        .FormFieldSetValue("DtEdition", dateEdit.ToShortDateString)
        .FormFieldSetValue("NumTiers", numCompte)

        If String.IsNullOrEmpty(fact.Tiers.CodeBellemex) Then
          .FormFieldSetValue("NumOctave", "")
        Else
          .FormFieldSetValue("NumOctave", "(" & fact.Tiers.CodeBellemex & ")") 'core0888
        End If

        .FormFieldSetValue("NomEleveurFact", fact.Destinataire1)
        .FormFieldSetValue("AdresseFact", fact.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVilleFact", fact.CodePostalCommune)

        Dim DescriptionPrestation As String
        If String.IsNullOrEmpty(fact.LibelleAnneeMoisCL) Then
          DescriptionPrestation = prest.LibellePrestationForPrint
        Else
          DescriptionPrestation = prest.LibellePrestationForPrint & " - " & fact.LibelleAnneeMoisCL
        End If
        .FormFieldSetValue("TypeAvis", DescriptionPrestation)
        .FormFieldSetValue("Remise", "Remise {0:P2}".ToFormat(fact.TauxRemiseFacture))
        .FormFieldSetValue("MessageRemise", "Une remise de {0:P2} vous a été accordée sur cette prestation car vous avez choisi de payer par prélèvement automatique.".ToFormat(fact.TauxRemiseFacture))
        .FormFieldSetValue("DtEcheance", fact.DemandeFacturation.DateReglement.ToShortDateString)

        'prélèvement
        .FormFieldSetValue("InfoBanque", sepa.NomBanque & " IBAN : " & sepa.Iban & " - BIC : " & sepa.Bic & ".")

        Dim controleurLaitier As String = " "
        If Not String.IsNullOrEmpty(fact.SecteurCL) AndAlso prest IsNot Nothing AndAlso prest.CodeCategorie = "CLAIT" Then
          Dim secCL As Elevage.Objets.Belterex.Secteur = Nothing
          If Elevage.Objets.Belterex.Secteur.SecteurExists(fact.SecteurCL) Then
            secCL = Elevage.Objets.Belterex.Secteur.GetSecteur(fact.SecteurCL)
          End If
          If secCL IsNot Nothing Then
            controleurLaitier = "Votre contrôleur laitier : " & secCL.NumeroSecteur & " - " & secCL.NomControleur
          End If
        End If
        .FormFieldSetValue("ControleurLaitier", controleurLaitier)

        'NETTOYAGE
        NettoyageTableaux(e.Document)

        ' Grows the tables from the single data row left by cleaning: Count - 1 rows are added
        ' below row 2.
        If fact.Articles.Count > 1 Then .TableauAjouterLignesDessous("Tableau_Articles", 2, fact.Articles.Count - 1)
        If fact.GroupesTva.Count > 1 Then .TableauAjouterLignesDessous("Tableau_TVA", 2, fact.GroupesTva.Count - 1)

        'COMPOSANTS
        Dim curLig = 0
        Dim ff = If(fact.Articles.NombreElementsContainsDecimales, "N2", "N0")
        For Each art In fact.Articles
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 1, art.NombreElement.ToCustomString(ff))
          If String.IsNullOrEmpty(art.Observations) Or fact.CodeCategoriePrestation = "CLAIT" Then
            .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 2, art.TarifArticleLibelle)
          Else
            .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 2, ("{0}" & vbLf & "({1})").ToFormatInvariant(art.TarifArticleLibelle, art.Observations))
          End If
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 3, art.MontantUnitBrutHT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 4, art.MontantUnitTotalHT.ToCurrencyString(3))
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 5, art.Net.HT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_Articles", 2 + curLig, 6, art.TarifArticleCodeTva)
          curLig += 1
        Next

        Dim listeGroupesTva = New List(Of GroupeTva)
        For Each kvp In fact.GroupesTva
          listeGroupesTva.Add(kvp.Value)
        Next
        ' Sorted so that the VAT rows come in GroupeTva's own order rather than the order of the
        ' pairs.
        listeGroupesTva.Sort()

        curLig = 0
        For Each groupe In listeGroupesTva
          .TableauSetValeurCellule("Tableau_TVA", 2 + curLig, 1, groupe.CodeTva)
          .TableauSetValeurCellule("Tableau_TVA", 2 + curLig, 2, groupe.TotalHT.ToCurrencyString(2))
          .TableauSetValeurCellule("Tableau_TVA", 2 + curLig, 3, groupe.TauxTva.ToPourcentString(2))
          .TableauSetValeurCellule("Tableau_TVA", 2 + curLig, 4, groupe.TotalTva.ToCurrencyString(2))
          curLig += 1
        Next

        .TableauSetValeurCellule("Tableau_Total", 1, 2, fact.Net.HT.ToCurrencyString(2))
        .TableauSetValeurCellule("Tableau_Total", 2, 2, fact.Net.Tva.ToCurrencyString(2))
        .TableauSetValeurCellule("Tableau_Total", 3, 2, fact.Net.Ttc.ToCurrencyString(2))

        Dim hasCvoAtm As Boolean = False
        For Each art In fact.Articles
          If art.HasCvo Then
            hasCvoAtm = True
            Exit For
          End If
        Next
        If hasCvoAtm Then
          .FormFieldSetValue("MentionATM_Titre", "CVO EQUARISSAGE ATM {0} :".ToFormatInvariant(fact.Annee.Notation4Chiffres))
          .FormFieldSetValue("MentionATM_1", "Facturé au nom et pour le compte de l’ATM Ruminants, sise Tour Mattei – 207 Rue de Bercy – 75012 PARIS.")
          .FormFieldSetValue("MentionATM_2", "N° TVA ATM Ruminants : FR41798936274.")
          .FormFieldSetValue("MentionATM_3", "Option pour les débits autorisant les éleveurs à déduire la TVA.")
        Else
          .FormFieldSetValue("MentionATM_Titre", String.Empty)
          .FormFieldSetValue("MentionATM_1", String.Empty)
          .FormFieldSetValue("MentionATM_2", String.Empty)
          .FormFieldSetValue("MentionATM_3", String.Empty)
        End If

      End With

      e.Handled = True
    End Sub

    ''' <summary>
    ''' The base handler runs first, then both variable tables are shrunk to one empty row and the
    ''' totals column is emptied. Form fields are not cleared here.
    ''' </summary>
    Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")

      MyBase.OnDocumentResetWrittenData(e)
      NettoyageTableaux(e.Document)
      e.Handled = True
    End Sub

    ''' <summary>
    ''' Rows are deleted from the last one down to row 3, so deleting one does not shift the indices
    ''' still to be removed. With 5 rows it deletes 5, 4 and 3, then empties row 2. With 2 rows or
    ''' fewer the loop does nothing, and row 2 is only emptied, never deleted.
    ''' </summary>
    Private Shared Sub NettoyageTableaux(ByVal doc As WordDocument)
      With doc
        For i = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
          .TableauSupprimeLigne("Tableau_Articles", i)
        Next
        .TableauEffaceContenuLigne("Tableau_Articles", 2)

        For i = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
          .TableauSupprimeLigne("Tableau_TVA", i)
        Next
        .TableauEffaceContenuLigne("Tableau_TVA", 2)

        ' The whole of column 2 of the totals table is emptied, while its rows are kept.
        .TableauEffaceContenuColonne("Tableau_Total", 2)
      End With
    End Sub

#End Region

  End Class

End Namespace
