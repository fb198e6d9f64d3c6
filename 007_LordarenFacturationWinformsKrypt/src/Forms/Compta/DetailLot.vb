Imports GallaTor
Imports GallaTor.Common
Imports GallaTor.Extensions
Imports GallaTor.UI
Imports GallaTor.UI.Core
Imports GallaTor.Winforms
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Objets
Imports Lordaren.Bellemex.Objets
Imports GallaTor.Objets.Core
Imports System.Collections.ObjectModel

Namespace Forms.Compta

    ''' <summary>
    ''' Form permettant d'afficher les factures regroupées dans une demande de prestation, une demande de facturation
    ''' ou un bordereau.
    ''' </summary>
    Public NotInheritable Class DetailLot
        Inherits BaseForm

#Region "Champs privés"

        Private ReadOnly _PrestAttFact As Lordaren.Facturation.Objets.AttenteFacturation
        Private ReadOnly _DemFacturation As Lordaren.Facturation.Objets.DemandeFacturation
        Private ReadOnly _Bord As Lordaren.Facturation.Objets.Bordereau
        Private ReadOnly _BordCvo As Lordaren.Facturation.Objets.BordereauAtm
        Private _Imputations As Lordaren.Facturation.Objets.BilanImputationComptaDictionary
        Private _Tarifications As Lordaren.Facturation.Objets.TarifArticleForStatsDictionary
        Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker
        Private _Factures As Lordaren.Facturation.Objets.FactureCollection

#End Region

#Region "Constructeur"

        ''' <summary>
        ''' Constructeur pour visualiser les factures attachées à une prestation à facturer.
        ''' </summary>
        ''' <param name="attFact">Prestation à facturer dont on veut voir le détail.</param>
        ''' <exception cref="System.ArgumentNullException">Le paramètre <paramref name="attFact"/> vaut <strong>null</strong>.</exception>
        Public Sub New(ByVal attFact As AttenteFacturation, ByVal factureUIWorker As IEditionFactureUIWorker)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Validation des paramètres.
            If attFact Is Nothing Then
                Throw New System.ArgumentNullException("attFact")
            End If
            If factureUIWorker Is Nothing Then
                Throw New System.ArgumentNullException("factureUIWorker")
            End If

            ' Initialise les membres.
            _FactureUIWorker = factureUIWorker

            ' Récupère la prestatioon à facturer.
            _PrestAttFact = attFact.Copy
            _DemFacturation = Nothing
            _Bord = Nothing
            _BordCvo = Nothing

            ' Indique si les factures doivent être affichées ou pas.
            _Factures = _PrestAttFact.Factures
            ' No bilan is passed here. InitForm(False) then collapses the bilan panel.
            Me.UpdateBilans(Nothing, Nothing)

            ' Affiche ou cache des colonnes.
            Me.colSelected.Visible = True
            ' These selection controls are made visible only in this constructor. OnCompteElements
            ' uses ctlMultiSelect.Visible to choose which status text to show.
            Me.ctlMultiSelect.Visible = True
            Me.txtNbFactMaxToSelect.Visible = True
            ' The grid is left editable so the Selected checkbox can be toggled. The other columns
            ' are read-only in the designer.
            Me.dGrid_Factures.ReadOnly = False

            ' Initialise le formulaiore.
            Me.InitForm(False)

            ' Ajuste le libellé de la feneêtre.
            Me.Text = "Prestation à facturer - Détail des factures"

            ' Ajuste les libellés de la bannière.
            Me.BanniereTitre = "Liste des factures à facturer."
            Me.BanniereTexte =
                "La liste ci-dessous regroupe l'ensemble des factures à facturer pour cette prestation. Il suffit de sélectionner les factures qui devront être intégrés à cette demande de facturation."

            ' Modifie le libellé du bouton.
            Me.btnRetirerFacture.Text = "xxxxx"

        End Sub
        ''' <summary>
        ''' Constructeur pour visualiser le détail d'une collection de factures ou d'un lot.
        ''' </summary>
        ''' <param name="factCol">Collection de factures dont on veut voir le détail.</param>
        ''' <param name="bShowBilan">Booléen indiquant si l'on doit afficher les bilans
        ''' d'imputation comptable et de tarification.</param>
        ''' <exception cref="System.ArgumentNullException">Au moins un des paramètres <paramref name="factCol"/>
        ''' vaut <strong>null</strong>.</exception>
        Public Sub New(ByVal factCol As FactureCollection, ByVal bShowBilan As Boolean, ByVal factureUIWorker As IEditionFactureUIWorker)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Validation des paramètres.
            If factCol Is Nothing Then
                Throw New System.ArgumentNullException("factCol")
            End If
            If factureUIWorker Is Nothing Then
                Throw New System.ArgumentNullException("factureUIWorker")
            End If

            ' Initialise les membres.
            _FactureUIWorker = factureUIWorker

            ' Récupère la collection de factures (on ne prend pas de copie car on veut que les modifs apportées 
            ' à la collection soient répercutées sur l'objet du formulaire appelant).
            _PrestAttFact = Nothing
            _DemFacturation = Nothing
            _Bord = Nothing
            _BordCvo = Nothing
            ' No copy is taken here, so edits applied through MajFacture_FactureUpdated change the
            ' collection held by the calling form.
            _Factures = factCol

            ' Indique si les bilans doivent être affichés ou pas.
            If bShowBilan Then
                Me.UpdateBilans(factCol.ImputationsComptables, factCol.Tarifications)
            Else
                Me.UpdateBilans(Nothing, Nothing)
            End If

            ' Affiche ou cache des colonnes.
            Me.colSelected.Visible = False
            Me.ctlMultiSelect.Visible = False
            Me.txtNbFactMaxToSelect.Visible = False
            Me.dGrid_Factures.ReadOnly = True

            ' Initialise le formulaiore.
            Me.InitForm(bShowBilan)

            ' Donne un titre au formulaire.
            Me.Text = "Détail des factures"

            ' Ajuste les libellés de la bannière.
            Me.BanniereTitre = "Liste des factures"
            Me.BanniereTexte = "La liste ci-dessous regroupe l'ensemble des factures figurant dans ce regroupement."

            ' Modifie le libellé du bouton.
            Me.btnRetirerFacture.Text = "xxxxx"

        End Sub
        ''' <summary>
        ''' Constructeur pour visualiser les factures attchées à une demande de facturation.
        ''' </summary>
        ''' <param name="demFacturation">Demande de facturation dont on veut visualiser le détail.</param>
        ''' <exception cref="System.ArgumentNullException">Le paramètre <paramref name="demFacturation"/>
        ''' vaut <strong>null</strong>.</exception>
        Public Sub New(ByVal demFacturation As DemandeFacturation, ByVal factureUIWorker As IEditionFactureUIWorker)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Validation des paramètres.
            If demFacturation Is Nothing Then
                Throw New System.ArgumentNullException("demFacturation")
            End If
            If factureUIWorker Is Nothing Then
                Throw New System.ArgumentNullException("factureUIWorker")
            End If

            ' Initialise les membres.
            _FactureUIWorker = factureUIWorker

            ' Récupère une copie de la demande de facturation.
            _PrestAttFact = Nothing
            ' The form works on a copy. Removing an invoice recalculates and saves this copy, and
            ' the caller's demand object is left as it was.
            _DemFacturation = demFacturation.Copy
            _Bord = Nothing
            _BordCvo = Nothing
            _Factures = _DemFacturation.Factures
            Me.UpdateBilans(_DemFacturation.ImputationsComptables, _DemFacturation.Tarifications)

            ' Affiche ou cache des colonnes.
            Me.colSelected.Visible = False
            Me.ctlMultiSelect.Visible = False
            Me.txtNbFactMaxToSelect.Visible = False
            Me.dGrid_Factures.ReadOnly = True

            ' Initialise le formulaiore.
            Me.InitForm(True)

            ' Donne un titre au formulaire.
            Me.Text = "Demande de facturation - Détail des factures"

            ' Ajuste les libellés de la bannière.
            Me.BanniereTitre = "Liste des factures rattachée à la demande " & _DemFacturation.LibelleNumeroDemandeComplet
            Me.BanniereTexte =
                "La liste ci-dessous regroupe l'ensemble des factures rattachées à cette demande de facturation."

            ' Modifie le libellé du bouton.
            Me.btnRetirerFacture.Text = "Retirer la facture sélectionnée du lot"

        End Sub
        ''' <summary>
        ''' Constructeur pour visualiser les factures attachées à un bordereau.
        ''' </summary>
        ''' <param name="bord">Bordereau dont on veut visualiser le détail.</param>
        ''' <param name="factureUIWorker">L'UI worker utilisé pour éditer/supprimer la facture.</param>
        ''' <exception cref="System.ArgumentNullException">Le paramètre <paramref name="bord"/>
        ''' vaut <strong>null</strong>.</exception>
        Public Sub New(ByVal bord As Bordereau, ByVal factureUIWorker As IEditionFactureUIWorker)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Validation des paramètres.
            If bord Is Nothing Then
                Throw New System.ArgumentNullException("bord")
            End If
            If factureUIWorker Is Nothing Then
                Throw New System.ArgumentNullException("factureUIWorker")
            End If

            ' Initialise les membres.
            _FactureUIWorker = factureUIWorker

            ' Récupère une copie du bordereau.
            _PrestAttFact = Nothing
            _DemFacturation = Nothing
            _Bord = bord.Copy
            _BordCvo = Nothing
            _Factures = _Bord.Factures
            Me.UpdateBilans(_Bord.ImputationsComptables, _Bord.Tarifications)

            ' Affiche ou cache des colonnes.
            Me.colSelected.Visible = False
            Me.ctlMultiSelect.Visible = False
            Me.txtNbFactMaxToSelect.Visible = False
            Me.dGrid_Factures.ReadOnly = True

            ' Initialise le formulaiore.
            Me.InitForm(True)

            ' Donne un titre au formulaire.
            Me.Text = "Bordereau - Détail des factures"

            ' Ajuste les libellés de la bannière.
            Me.BanniereTitre =
                GallaTor.Extensions.StringExtensions.ToFormatInvariant(
                    "Liste des factures rattachée au bordereau {0}", _Bord.LibelleNumeroBordereauComplet)
            Me.BanniereTexte =
                "La liste ci-dessous regroupe l'ensemble des factures rattachées à ce bordereau."

            ' Modifie le libellé du bouton.
            Me.btnRetirerFacture.Text = "Retirer le paiement sélectionné du lot"

        End Sub
        ''' <summary>
        ''' Constructeur pour visualiser les factures attachées à un bordereau de reversement atm.
        ''' </summary>
        ''' <param name="bordCvo">Bordereau cotisations atm dont on veut visualiser le détail.</param>
        ''' <param name="factureUIWorker">L'UI worker utilisé pour éditer/supprimer la facture.</param>
        ''' <exception cref="System.ArgumentNullException">Le paramètre <paramref name="bordCvo"/>
        ''' vaut <strong>null</strong>.</exception>
        Public Sub New(ByVal bordCvo As BordereauAtm, ByVal factureUIWorker As IEditionFactureUIWorker)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Validation des paramètres.
            If bordCvo Is Nothing Then
                Throw New System.ArgumentNullException("bordCvo")
            End If
            If factureUIWorker Is Nothing Then
                Throw New System.ArgumentNullException("factureUIWorker")
            End If

            ' Initialise les membres.
            _FactureUIWorker = factureUIWorker

            ' Récupère une copie du bordereau de reversement.
            _PrestAttFact = Nothing
            _DemFacturation = Nothing
            _Bord = Nothing
            _BordCvo = bordCvo.Copy

            ' Affiche uniquement les factures ATM.
            _Factures = FactureCollection.NewInstance
            ' The collection is rebuilt from the invoices wrapped in the ATM bordereau's entries.
            ' It is never read from a Factures collection of its own, so every later use of
            ' Me.Factures sees only these invoices.
            Dim fact As BilanCvoFacture
            For Each fact In _BordCvo.Factures
                Me.Factures.Add(fact.Facture)
            Next
            ' Bilan imputations
            Dim imputs As New BilanImputationComptaDictionary(Me.Factures)
            ' Keys are gathered first and removed in a second loop, so the dictionary is never
            ' changed while its keys are being enumerated.
            Dim listToRemove As New List(Of String)
            For Each key In imputs.Keys
                ' Only the entries flagged IsCvo are kept. Imputations built from the same
                ' invoices for other purposes are dropped from this bilan.
                If imputs(key).IsCvo = False Then
                    listToRemove.Add(key)
                End If
            Next
            For Each keyToRemove In listToRemove
                imputs.Remove(keyToRemove)
            Next
            ' Bilan tarifications
            Dim tarifs As New TarifArticleForStatsDictionary(Me.Factures)
            ' A new list is used so keys removed from the imputations are not tried again on the
            ' tariffs.
            listToRemove = New List(Of String)
            For Each key In tarifs.Keys
                If tarifs(key).IsCvo = False Then
                    listToRemove.Add(key)
                End If
            Next
            For Each keyToRemove In listToRemove
                tarifs.Remove(keyToRemove)
            Next
            ' These bilans are computed here from the ATM invoices. They are not read from the
            ' bordereau object.
            Me.UpdateBilans(imputs, tarifs)

            ' Affiche ou cache des colonnes.
            Me.colSelected.Visible = False
            Me.ctlMultiSelect.Visible = False
            Me.txtNbFactMaxToSelect.Visible = False
            Me.dGrid_Factures.ReadOnly = True

            ' Initialise le formulaiore.
            Me.InitForm(True)

            ' Donne un titre au formulaire.
            Me.Text = "Bordereau de reversement ATM - Détail des factures"

            ' Ajuste les libellés de la bannière.
            Me.BanniereTitre =
                GallaTor.Extensions.StringExtensions.ToFormatInvariant(
                    "Liste des factures rattachée au bordereau de reversement ATM {0}", _BordCvo.LibelleNumeroBordereauAtmComplet)
            Me.BanniereTexte =
                "La liste ci-dessous regroupe l'ensemble des factures rattachées à ce bordereau."

            ' Modifie le libellé du bouton.
            Me.btnRetirerFacture.Text = "xxxxx"

        End Sub

        ''' <summary>
        ''' Initialise le formulaire.
        ''' </summary>
        Private Sub InitForm(ByVal showBilan As Boolean)

            ' Affiche ou cache des colonnes en fonction du type d'objet affiché.
            If _DemFacturation IsNot Nothing Then
                ' The Bellemex order columns and the button appear only for a demand flagged
                ' EstDemandeBellemex. Every other mode hides them.
                Me.colNumeroReferenceCommande.Visible = _DemFacturation.EstDemandeBellemex
                Me.colLibelleCommandeBellemexTotalTtc.Visible = _DemFacturation.EstDemandeBellemex
                Me.btnLinkCdeBellemex.Visible = _DemFacturation.EstDemandeBellemex
            Else
                Me.colNumeroReferenceCommande.Visible = False
                Me.colLibelleCommandeBellemexTotalTtc.Visible = False
                Me.btnLinkCdeBellemex.Visible = False
            End If

            ' Splitter après les bilans détaillés.
            Me.KryptonSplitContainer1.Panel1Collapsed = Not showBilan

            ' Fixe la taille du groupe contenant la liste des factures.
            Me.grpFactures.Height = Me.Height - Me.grpFactures.Top - 66

        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Retoure les factures affichées sur le formulaire.
        ''' </summary>
        Public ReadOnly Property Factures() As FactureCollection
            Get
                Return _Factures
            End Get
        End Property

#End Region

#Region "Méthodes Form"

        ''' <summary>
        ''' Gère le chargement du formulaire.
        ''' </summary>
        Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' The grid is bound to the live collection at load time, so RemoveCurrent also removes
            ' the invoice from Factures.
            Me.dBindFactures.DataSource = Me.Factures

            ' Compte les éléments.
            MyBase.CompteElements()

            ' Modifie l'état des boutons.
            Me.MajBoutons()

        End Sub

#End Region

#Region "Méthodes Boutons"

        ''' <summary>
        ''' Gestion du click sur le bouton <see cref="Btn_Fermer"/>.
        ''' </summary>
        Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
            Me.Close()
        End Sub
        ''' <summary>
        ''' Gestion du click sur le bouton Btn_ViewDetail du formulaire.
        ''' </summary>
        Private Sub Btn_ViewDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ViewDetail.Click
            Me.ViewFacture()
        End Sub
        ''' <summary>
        ''' Gestion du click sur le bouton de visualisation des commandes bellemex.
        ''' </summary>
        Private Sub btnLinkCdeBellemex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLinkCdeBellemex.Click

            ' Récupère la facture courante.
            Dim fact As Facture = CType(Me.dBindFactures.Current, Facture)

            ' Si une facture a été sélectionnée.
            If fact IsNot Nothing AndAlso fact.HasCommandesBellemex = True Then

                ' Si il n'y a qu'un seul lien cde bellemex associé à la facture, on l'affiche dans le navigateur web.
                If fact.CommandesBellemex.Count = 1 Then
                    ' When there is exactly one order link, it opens directly. The object returned
                    ' by OpenUrl is disposed as soon as the call returns.
                    Using Navigateur.OpenUrl(fact.CommandesBellemex.Item(0).LienHttpBellemex)
                    End Using
                Else
                    ' Si il y a plus d'un lien Bellemex, on affiche un choix à faire à l'utilisateur.
                    Using frm As New ChoixCdeBellemex(fact.CommandesBellemex)
                        ' When there are several links, the user picks one in a modal dialog that
                        ' is disposed on close.
                        frm.ShowDialog(InitialFormPosition.CenterDesktop, Me)
                    End Using
                End If
            End If

        End Sub
        ''' <summary>
        ''' Retire le bilan/paiement de la facture affichée du lot.
        ''' </summary>
        Private Sub btnRetirerFacture_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles btnRetirerFacture.Click

            ' Si un seul élément dans la liste, on ne fait rien.
            If Me.dBindFactures.Count > 1 Then

                ' Récupère la facture en cours.
                Dim fact As Facture = CType(dBindFactures.Current, Facture)
                ' The enclosing test leaves the batch with at least one invoice. With a single row
                ' the button does nothing even if it is enabled.
                If fact IsNot Nothing Then

                    ' Si c'est un lot de demandes de facturation.
                    If _DemFacturation IsNot Nothing Then
                        ' retire le bilan, enregistre de la facture, supprime la facture de la liste affichée à
                        ' l'écran puis recalcule le bilan du lot.
                        If fact.OterDemandeFacturationCA67() AndAlso fact.SaveToDatabase Then
                            ' The row is removed only when both calls return True. AndAlso skips
                            ' the save if the removal from the demand fails. Either failure leaves
                            ' the list, the demand and the bilans unchanged.
                            Me.dBindFactures.RemoveCurrent()
                            ' Met à jour les détails de la demande de facturation.
                            _DemFacturation.RecalculateBilan()
                            ' The grid row is already gone whatever this save returns. A failure
                            ' is reported to the user.
                            If Not _DemFacturation.SaveToDatabase() Then
                                UserMessage.MessageCritical("Erreur d'enregistrement", "La demande de facturation recalculée n'a pas pu être enregistrée.")
                            End If
                            ' The bilans are refreshed only after RecalculateBilan, so the totals
                            ' shown match the batch without the removed invoice.
                            Me.UpdateBilans(_DemFacturation.ImputationsComptables, _DemFacturation.Tarifications)
                            MyBase.CompteElements()
                        End If
                    End If

                    ' Si c'est un lot de paiements dans un bordereau.
                    If _Bord IsNot Nothing Then
                        ' retire le paiements, enregistre de la facture, supprime la facture de la liste affichée à
                        ' l'écran puis recalcule tous les bilans du bordereau.
                        For Each pmt As Paiement In fact.Paiements
                            ' Only payments attached to this bordereau are reset to 0. Payments
                            ' belonging to other bordereaux on the same invoice keep their code.
                            If pmt.CodeBordereau = _Bord.IdBordereau Then
                                pmt.CodeBordereau = 0
                            End If
                        Next
                        ' The invoice is saved even when none of its payments matched this
                        ' bordereau.
                        If fact.SaveToDatabase Then
                            Me.dBindFactures.RemoveCurrent()
                            ' Met à jour les détails du bordereau.
                            _Bord.CalculerTotaux()
                            If Not _Bord.SaveToDatabase() Then
                                UserMessage.MessageCritical("Erreur d'enregistrement", "Le bordereau recalculé n'a pas pu être enregistré.")
                            End If
                            Me.UpdateBilans(_Bord.ImputationsComptables, _Bord.Tarifications)
                            MyBase.CompteElements()
                        End If
                    End If
                End If
            End If

        End Sub

#End Region

#Region "Méthodes ctlMultiSelect"

        ''' <summary>
        ''' Gestion de l'évènement SelectAll du contrôle <see cref="ctlMultiSelect"/>.
        ''' </summary>
        Private Sub ctlMultiSelect_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles ctlMultiSelect.SelectAll

            ' Si le nombre maximum est à 0, on ne limite pas le nombre de sélections.
            If Me.txtNbFactMaxToSelect.Value = 0 Then
                ' A value of 0 means no limit. The designer keeps the value between 0 and 9999
                ' with no decimals, so CInt below cannot overflow.
                Me.Factures.SelectAll()
            Else

                ' Initialise avec le nombre maximum d'éléments à sélectionner.
                Dim nb As Integer = CInt(Me.txtNbFactMaxToSelect.Value)

                ' Sélectionne tous les éléments.
                For Each fact As Facture In Me.Factures
                    ' Selection starts from the first invoice in list order. Invoices that were
                    ' already selected count toward the limit, and those past the limit are not
                    ' deselected. With a limit of 3 and 10 invoices, invoices 1 to 3 are set and
                    ' the loop stops.
                    fact.Selected = True

                    ' Limite le nombre d'éléments à sélectionner.
                    nb -= 1
                    ' The counter drops after each selection, so a limit of 1 selects exactly one
                    ' invoice.
                    If nb <= 0 Then
                        Exit For
                    End If
                Next

            End If

            ' Rafraichit l'affichage des données.
            Me.dBindFactures.ResetBindings(False)

            ' Compte les éléments.
            MyBase.CompteElements()

        End Sub
        ''' <summary>
        ''' Gestion de l'évènement SelectNone du contrôle <see cref="ctlMultiSelect"/>.
        ''' </summary>
        Private Sub ctlMultiSelect_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles ctlMultiSelect.SelectNone

            Me.Factures.SelectNone()

            ' Rafraichit l'affichage des données.
            Me.dBindFactures.ResetBindings(False)

            ' Met à jour les boutons.
            MyBase.CompteElements()

        End Sub

#End Region

#Region "Méthodes Privées"

        ''' <summary>
        ''' Initialise les bilans de tarification et de TVA.
        ''' </summary>
        ''' <param name="imputations">Le bilan imputations comptables.</param>
        ''' <param name="tarifications">Le bilan tarifications.</param>
        Private Sub UpdateBilans(
            ByVal imputations As BilanImputationComptaDictionary,
            ByVal tarifications As TarifArticleForStatsDictionary)

            ' Met à jour les membres locaux pour mettre à jour l'état des boutons.
            _Imputations = imputations
            _Tarifications = tarifications

            ' --- FEUILLET 1 : TARIFICATIONS

            ' Si un bilan a été défini, on l'affiche.
            ' Sinon, on affiche un set de propriétés bidon --> seules les colonnes sont affichées.
            If _Tarifications Is Nothing Then
                ' Binding to the type gives an empty list that still shows the columns.
                Me.dbindTarifications.DataSource = GetType(TarifArticleForStats)
            Else
                ' The tariff lines are sorted by IdTarifArticle so their order does not depend on
                ' dictionary order.
                Me.dbindTarifications.DataSource = From t In _Tarifications.Values Order By t.IdTarifArticle
            End If

            ' --- FEUILLET 2 : IMPUTATIONS COMPTABLES

            ' Si un bilan a été défini, on l'affiche.
            ' Sinon, on affiche un set de propriétés bidon --> seules les colonnes sont affichées.
            If _Imputations Is Nothing Then
                Me.dBindImputationsComptables.DataSource = GetType(BilanImputationCompta)
            Else
                ' When no imputations are given, the two totals keep whatever text they already
                ' had.
                Me.dBindImputationsComptables.DataSource = _Imputations.Values
                ' The totals are the sum of the imputation lines. For example, lines of 100.00 and
                ' 50.00 HT give a Total HT of 150.00.
                Dim totalHt As Decimal = _Imputations.Values.Sum(Function(i) i.SommeHT)
                Dim totalTva As Decimal = _Imputations.Values.Sum(Function(i) i.SommeTva)

                Me.txtTotalHT.Text = totalHt.ToCurrencyString(2)
                Me.txtTvaCollectee.Text = totalTva.ToCurrencyString(2)
            End If

        End Sub
        ''' <summary>
        ''' visualise le détail de la facture sélectionnée.
        ''' </summary>
        Private Sub ViewFacture()

            ' Si une facture a été sélectionnée.
            If dBindFactures.Current IsNot Nothing Then

                Me.CursorSetHourglass()

                ' On récupère la facture affichée.
                Dim fact As Facture = CType(dBindFactures.Current, Facture)

                ' Affiche le formulaire de saisie.
                Using frm As New MajFacture(fact, _FactureUIWorker)
                    ' The handler is removed before the dialog is disposed, so the child form
                    ' keeps no reference to this form.
                    AddHandler frm.FactureUpdated, AddressOf Me.MajFacture_FactureUpdated
                    frm.ShowDialog(InitialFormPosition.CenterDesktop, Me)
                    RemoveHandler frm.FactureUpdated, AddressOf Me.MajFacture_FactureUpdated
                End Using

                Me.CursorSetDefaut()
            End If

        End Sub
        ''' <summary>
        ''' Gestion de l'état des boutons.
        ''' </summary>
        Private Sub MajBoutons()

            ' The remove button is shown only for a billing demand or a bordereau. In the other
            ' modes it stays hidden.
            Me.btnRetirerFacture.Visible = Me._DemFacturation IsNot Nothing Or Me._Bord IsNot Nothing

            Dim fact As Facture = CType(Me.dBindFactures.Current, Facture)
            If fact Is Nothing Then
                Me.btnLinkCdeBellemex.Enabled = False
                Me.btnRetirerFacture.Enabled = False
            Else
                Me.btnLinkCdeBellemex.Enabled = fact.HasCommandesBellemex
                If _DemFacturation Is Nothing Then
                    If _Bord Is Nothing Then
                        Me.btnRetirerFacture.Enabled = False
                    Else
                        ' The enable rule counts payments held by the bordereau, not rows in the
                        ' grid. It stays disabled once the bordereau has a validation.
                        Me.btnRetirerFacture.Enabled = (Not _Bord.HasValidation) And (_Bord.NombrePaiements > 1)
                    End If
                Else
                    ' The remove button is enabled only while the demand has no validation and
                    ' still holds more than one invoice.
                    Me.btnRetirerFacture.Enabled = (Not _DemFacturation.HasValidation) And (_DemFacturation.NombreFactures > 1)
                End If
            End If

        End Sub

#End Region

#Region "Méthodes Héritées"

        ''' <summary>
        ''' Gère le comptage des éléments.
        ''' </summary>
        Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
            ' Every call to CompteElements ends in MajBoutons, so button state follows any count
            ' update.
            MyBase.OnCompteElements(e)

            ' The selection counter and the selected total are shown only in the pending-service
            ' mode. That is the only mode where ctlMultiSelect is made visible.
            If Me.ctlMultiSelect.Visible Then
                Me.ctlMultiSelect.LinkedElementsCount = Me.dBindFactures.Count
                MyBase.StatusSetInfo(
                    FormIcons.Information, "Nb factures : {0} - Nb factures sélectionnées : {1}",
                    Me.Factures.Count, Me.Factures.NombreTotalSelectionne)
            Else
                MyBase.StatusSetInfo(FormIcons.Information, "Nb factures : {0}", Me.Factures.Count)
            End If

            ' Modifie l'état des boutons.
            MajBoutons()

        End Sub

#End Region

#Region "Evènements MajFacture"

        ''' <summary>
        ''' Gestion de l'évènement <c>FactureUpdated</c> du formulaire de mise à jour de la facture.
        ''' </summary>
        Private Sub MajFacture_FactureUpdated(
            ByVal sender As Object, ByVal e As FactureUpdatedEventArgs)

            Try
                ' Met à jour la facture dans la liste.
                If e.Action <> ActionRealiseSurObjet.Aucune Then
                    ' Aucune means nothing changed on the invoice, so the collection is left as it
                    ' is. The grid is still refreshed.
                    Me.Factures.UpdateElement(e.CurrentFacture, e.Action)
                End If

                ' Actualise l'affiche des factures.
                Me.dBindFactures.ResetBindings(False)

            Catch ex As ArgumentNullException
                ' Errors from the update are shown to the user and not rethrown. The dialog that
                ' raised the event keeps running.
                UserMessage.MessageException(ex)
            Catch ex2 As UpdateEntityCollectionException(Of Facture)
                UserMessage.MessageException(ex2)
            End Try

        End Sub

#End Region

#Region "Evènements Controles"

        ''' <summary>
        ''' Gère le double click sur les données du tableau.
        ''' </summary>
        Private Sub dGrid_Factures_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) _
            Handles dGrid_Factures.DoubleClick

            Me.ViewFacture()

        End Sub
        ''' <summary>
        ''' Gère le commit de la case à cocher.
        ''' </summary>
        Private Sub dGrid_Factures_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) _
            Handles dGrid_Factures.CurrentCellDirtyStateChanged

            ' Change l'état du champ sélectionné.
            If TypeOf DirectCast(sender, DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
                ' A checkbox edit is otherwise committed only when the cell is left. Committing at
                ' once updates Selected before the selection count is refreshed.
                Me.dGrid_Factures.CommitEdit(DataGridViewDataErrorContexts.Commit)

                ' Compte les éléments.
                MyBase.CompteElements()

                ' This redraws the current row after the commit so the checkbox shows the stored
                ' value.
                Me.dBindFactures.ResetCurrentItem()
            End If

        End Sub
        ''' <summary>
        ''' Gestion de l'affichage des cellules.
        ''' </summary>
        Private Sub dGrid_Factures_CellFormatting(
            ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) _
            Handles dGrid_Factures.CellFormatting

            ' Header cells carry an index of -1 and have no bound invoice, so they are skipped.
            If Not (e.ColumnIndex < 0 Or e.RowIndex < 0) Then

                Dim fact As Facture = CType(dGrid_Factures.Rows(e.RowIndex).DataBoundItem, Facture)

                If fact IsNot Nothing Then
                    Dim column As String = dGrid_Factures.Columns(e.ColumnIndex).Name

                    Select Case column
                        Case "colLibelleCommandeBellemexTotalTtc"
                            ' And evaluates both flags. The warning colours apply only when the
                            ' invoice has orders whose amount is flagged as inconsistent.
                            If fact.HasCommandesBellemex And fact.CommandesBellemexMontantIncoherent Then
                                e.CellStyle.BackColor = Color.LightPink
                                e.CellStyle.ForeColor = Color.DarkRed
                                e.CellStyle.SelectionBackColor = Color.Pink
                                e.CellStyle.SelectionForeColor = Color.White
                            End If
                    End Select
                End If

            End If

        End Sub
        ''' <summary>
        ''' Gestion de l'événement de changement d'élément.
        ''' </summary>
        Private Sub dBindFactures_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles dBindFactures.CurrentChanged

            ' Button state follows the current row. With no current invoice, both action buttons
            ' are disabled.
            Me.MajBoutons()

        End Sub

#End Region

    End Class

End Namespace
