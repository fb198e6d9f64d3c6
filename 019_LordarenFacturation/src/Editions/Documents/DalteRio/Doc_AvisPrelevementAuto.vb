' Fills a Word template for an automatic direct-debit notice from a Facture. OnLoadingDocuments
' sets the template path. OnDocumentBeginWriteData resolves which address to print and the edition
' date, writes the header, bank and dairy-controller fields, then fills the article, VAT and total
' tables. Both the write handler and the reset handler clear the tables through NettoyageTableaux,
' which leaves one empty data row each so rows can be inserted below index 2. No reminder rank is
' computed here; earlier editions affect only the printed date.
Imports GallaTor.Common.DateTimeConstantes
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Namespace Editions.Documents.DalteRio

    ''' <summary>
    ''' Avis de prélèvement automatique<para />
    ''' </summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' Modif modèle avec erreur de NomEleveur -> pas trouvé. Sur la demande on doit appeler destinataire et non nomeleveur futur amendement à creer <- 14/02/2023
    ''' Modification de l'edition des avis de prélèvement suite au passage CL en prestation<- 05/01/2023
    ''' </history>
    Friend NotInheritable Class Doc_AvisPrelevementAuto
        Inherits LordarenWordDocument(Of Facture)
#Region "Constantes" '-------------------------------------------------------------------------------------------------------------
#End Region
#Region "Variables" '-------------------------------------------------------------------------------------------------------------
#End Region
#Region "Propriétés" '------------------------------------------------------------------------------------------------------------
#End Region
#Region "Evènements" '------------------------------------------------------------------------------------------------------------
#End Region
#Region "Constructeurs" '--------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Nouvelle instance
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub
#End Region
#Region "Destructeur" '----------------------------------------------------------------------------------------------------------
#End Region
#Region "Méthodes Public" '------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Description
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Avis de prélèvement E.D.E"
            End Get
        End Property
#End Region
#Region "Méthodes Partagées" '---------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Evènement avant le chargement du modèle de document<para />
        ''' </summary>
        ''' <param name="e">Paramètres de l'évènement</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)
            ' Set after the base call so this path replaces the base value; the template is taken
            ' from the Facturation subfolder of ModeleDirectory.
            e.ModeleFileName = ModeleDirectory & "\Facturation\EDE_Avis de prelevement.doc"
        End Sub
        ''' <summary>
        ''' Evènement avant l'édition du doc<para />
        ''' </summary>
        ''' <param name="e">Paramètres de l'évènement</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentBeginWriteData(e)
            'Vars
            Dim dt_Edition As DateTime
            Dim str_libelleprestation As String
            'Code -->
            Dim facture As Facture = e.DataEntity
            ' Prestation may be Nothing, and each later use tests it before reading its label or
            ' category.
            Dim prestation As Prestation = facture.Prestation
            Dim cheptel As Cheptel = Nothing
            Dim str_cheptel_reference As String
            Dim facturee As GallaTor.Objets.Core.IAdresse
            'Init des vars
            str_cheptel_reference = facture.Tiers.FormattedNumeroTiers
            ' A tiers is tried as a Cheptel only when its number is typed Cheptel. TryCast gives
            ' Nothing if the object is not one, and the fallback below then applies.
            If facture.Tiers.NumeroTiers.TypeTiers = Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel Then
                cheptel = TryCast(facture.Tiers, Cheptel)
            End If
            ' The mailing fields use the herd's postal address when a Cheptel was found and the
            ' invoice's own address through IAdresse otherwise. The …Fact fields further down
            ' always use the invoice's address.
            facturee = If(cheptel Is Nothing, CType(facture, GallaTor.Objets.Core.IAdresse), cheptel.AdresseCourrier)
            'Calcul des totaux
            facture.RecalculTotaux()
            'Tip/Détermination du rang de l'edition --->
            If facture.EditionAvisPrelevement Is Nothing Then
                ' With no earlier notice the date is today. Otherwise the initial edition date is
                ' reused, so later editions carry the same date.
                dt_Edition = Date.Now
            Else
                dt_Edition = facture.EditionAvisPrelevement.SuiviInitial.DateHeureEdition
            End If
            'Infos document -->
            With e.Document
                .FormFieldSetValue("NumAvis", facture.LibelleNumeroOrdreComplet)
                .FormFieldSetValue("NumTitre", facture.LibelleNumeroTitreComplet)
                Dim cmd As Commande = facture.Commande
                If cmd Is Nothing Then
                    ' An invoice without an order prints ' - ' where the order number would go.
                    .FormFieldSetValue("NumCommande", " - ")
                Else
                    .FormFieldSetValue("NumCommande", cmd.LibelleNumeroCommandeComplet)
                End If
                .FormFieldSetValue("DtSaisie", facture.DateCreation.ToShortDateString)
                .FormFieldSetValue("NomEleveur", facturee.Destinataire1)
                .FormFieldSetValue("Adresse", facturee.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", facturee.CodePostalCommune)
                .FormFieldSetValue("DtEdition", dt_Edition.ToShortDateString)
                .FormFieldSetValue("NumTiers", str_cheptel_reference)
                If String.IsNullOrEmpty(facture.Tiers.CodeBellemex) Then
                    .FormFieldSetValue("NumCompta", "")
                Else
                    ' The accounting code is shown in parentheses only when it is present;
                    ' otherwise the field is emptied.
                    .FormFieldSetValue("NumCompta", "(" & facture.Tiers.CodeBellemex & ")")
                End If
                .FormFieldSetValue("NomEleveurFact", facture.Destinataire1)
                .FormFieldSetValue("AdresseFact", facture.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVilleFact", facture.CodePostalCommune)
                ' The notice label has four cases, with X as the service label and Y as the month
                ' label. With both it reads 'X - Y'; with only Y it reads Y; with only X it reads
                ' X; with neither it is a single space.
                If String.IsNullOrEmpty(facture.LibelleAnneeMoisCL) Then
                    str_libelleprestation = If(prestation Is Nothing, " ", prestation.LibellePrestationForPrint)
                Else
                    str_libelleprestation = If(prestation Is Nothing, facture.LibelleAnneeMoisCL, prestation.LibellePrestationForPrint & " - " & facture.LibelleAnneeMoisCL)
                End If
                .FormFieldSetValue("TypeAvis", str_libelleprestation)
                ' The due date comes from the billing request's settlement date, not from a date
                ' on the invoice itself.
                .FormFieldSetValue("DtEcheance", facture.DemandeFacturation.DateReglement.ToShortDateString)
                If facture.AdhesionPrelevement IsNot Nothing Then
                    ' Bank name and full RIB are followed by a period; without a direct-debit
                    ' membership only the period is written.
                    .FormFieldSetValue("InfoBanque", facture.AdhesionPrelevement.NomBanque & " n°" & facture.AdhesionPrelevement.RibComplet & ".")
                Else
                    .FormFieldSetValue("InfoBanque", ".")
                End If
                'Controleur Laitier
                str_libelleprestation = " " 'par défaut
                ' str_libelleprestation is reused here with a default of one space. The controller
                ' line is written only when the invoice has a sector code, its prestation has
                ' category 'CLAIT' and that sector exists, giving 'Votre contrôleur laitier :
                ' <numéro> - <nom>'.
                If Not String.IsNullOrEmpty(facture.SecteurCL) Then
                    If Not prestation Is Nothing Then
                        If prestation.CodeCategorie = "CLAIT" Then
                            Dim sect As Secteur = Nothing
                            ' SecteurExists is tested first so GetSecteur is called only for a
                            ' known sector code.
                            If Secteur.SecteurExists(facture.SecteurCL) Then sect = Secteur.GetSecteur(facture.SecteurCL)
                            If Not sect Is Nothing Then
                                str_libelleprestation = "Votre contrôleur laitier : " & sect.NumeroSecteur & " - " & sect.NomControleur
                            End If
                        End If
                    End If
                End If
                .FormFieldSetValue("ControleurLaitier", str_libelleprestation)
                'Articles
                NettoyageTableaux(e.Document)
                'Lignes de la table articles facturés
                If facture.Articles.Count > 1 Then
                    ' NettoyageTableaux left a single data row at index 2, so Count - 1 added rows
                    ' give rows 2 to Count + 1; zero or one article adds none.
                    .TableauAjouterLignesDessous("Tableau_Articles", 2, facture.Articles.Count - 1)
                End If
                'Lignes de la table TVA
                If facture.GroupesTva.Count > 1 Then
                    .TableauAjouterLignesDessous("Tableau_TVA", 2, facture.GroupesTva.Count - 1)
                End If
                'MAJ de la table articles facturés
                Dim int_i As Integer = 0
                ' Any decimal quantity switches every row to two decimals; otherwise quantities
                ' are printed as whole numbers.
                Dim format As String = If(facture.Articles.NombreElementsContainsDecimales, "N2", "N0")
                For Each article As Article In facture.Articles
                    .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 1, article.NombreElement.ToCustomString(format))
                    ' Observations are left out for 'CLAIT' invoices, tested on the invoice's
                    ' CodeCategoriePrestation rather than on the prestation. Otherwise they follow
                    ' the label on a new line, in parentheses.
                    If String.IsNullOrEmpty(article.Observations) Or facture.CodeCategoriePrestation = "CLAIT" Then
                        .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 2, article.TarifArticleLibelle)
                    Else
                        .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 2, article.TarifArticleLibelle & Environment.NewLine & "(" & article.Observations & ")")
                    End If
                    .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 3, article.TarifArticleMontantUnitHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 4, article.Net.HT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_Articles", 2 + int_i, 5, article.TarifArticleCodeTva)
                    int_i += 1
                Next
                'MAJ de la table tva
                Dim list_gt As New List(Of GroupeTva)
                ' GroupesTva is keyed by integer. Its values are copied into a list and sorted by
                ' GroupeTva's own ordering, so the VAT rows come out in that order.
                For Each gt As KeyValuePair(Of Integer, GroupeTva) In facture.GroupesTva
                    list_gt.Add(gt.Value)
                Next
                list_gt.Sort()
                int_i = 0
                For Each gt As GroupeTva In list_gt
                    .TableauSetValeurCellule("Tableau_TVA", 2 + int_i, 1, gt.CodeTva)
                    .TableauSetValeurCellule("Tableau_TVA", 2 + int_i, 2, gt.TotalHT.ToCurrencyString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + int_i, 3, gt.TauxTva.ToPourcentString(2))
                    .TableauSetValeurCellule("Tableau_TVA", 2 + int_i, 4, gt.TotalTva.ToCurrencyString(2))
                    int_i += 1
                Next
                'Total
                .TableauSetValeurCellule("Tableau_Total", 1, 2, facture.Net.HT.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 2, 2, facture.Net.Tva.ToCurrencyString(2))
                .TableauSetValeurCellule("Tableau_Total", 3, 2, facture.Net.Ttc.ToCurrencyString(2))
            End With
            ' Reached only after every field and table has been written.
            e.Handled = True
        End Sub
        ''' <summary>
        ''' Rappel de stockage des données de l'objet dans le document
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentResetWrittenData(e)
            ' Resets the tables to one empty data row each, the layout the write handler expects
            ' before inserting rows.
            NettoyageTableaux(e.Document)
            e.Handled = True
        End Sub
#End Region
#Region "Méthodes Private" '------------------------------------------------------------------------------------------------------
        ''' <summary>
        ''' Nettoyage des tableaux
        ''' </summary>
        ''' <remarks></remarks>
        Private Shared Sub NettoyageTableaux(doc As WordDocument)
            With doc
                'clear article facturé
                For int_i As Integer = .TableauNombreLignes("Tableau_Articles") To 3 Step -1
                    ' Deleting from the last row down to row 3 keeps the remaining indexes valid.
                    ' Row 2 stays as the data row and is only emptied.
                    .TableauSupprimeLigne("Tableau_Articles", int_i)
                Next
                .TableauEffaceContenuLigne("Tableau_Articles", 2)
                'clear tva
                For int_i As Integer = .TableauNombreLignes("Tableau_TVA") To 3 Step -1
                    .TableauSupprimeLigne("Tableau_TVA", int_i)
                Next
                .TableauEffaceContenuLigne("Tableau_TVA", 2)
                ' Only column 2 of the totals table is written by this class, so only that column
                ' is cleared.
                .TableauEffaceContenuColonne("Tableau_Total", 2)
            End With
        End Sub
#End Region
#Region "Objets" '---------------------------------------------------------------------------------------------------------------
#End Region
    End Class

End Namespace
