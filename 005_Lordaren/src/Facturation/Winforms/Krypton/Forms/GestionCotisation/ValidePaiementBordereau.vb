' Validates payments of the invoices in a bordereau. The user picks an organisme, a year, a
' species and a cotisation type, then locks a payment mode, which loads the matching invoices into
' the grid. While the mode is locked, there are two ways to validate. A scanned barcode is checked
' against the type and the amounts before it is saved. A double-click on a row toggles that
' invoice's validation. The fields _ModeLocked and _ModePaiement are shared by every handler:
' MajAffiche enables controls from them, the grid greys rows validated in another mode, and each
' validation records the locked mode.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Public NotInheritable Class ValidePaiementBordereau

#Region " Champs "
    ''' <summary>
    ''' Invoices loaded for the selected type. This is Nothing before a mode is locked and after it
    ''' is changed, which OnCompteElements shows as "N/A".
    ''' </summary>
    Private _ValidFactures As Objets.FactureValidationForBordereauCollection
    ''' <summary>
    ''' True between Btn_ValiderMode and Btn_ChangerMode. It gates double-click validation, barcode
    ''' entry and name search, and disables the filter controls.
    ''' </summary>
    Private _ModeLocked As Boolean
    ''' <summary>
    ''' Payment code taken from the mode combo when locking, for example "C" or "E". It is recorded
    ''' on each validated invoice and compared with the code already stored on invoices.
    ''' </summary>
    Private _ModePaiement As String
    ''' <summary>
    ''' Step added to the current row index in RechercheNom, so Down moves forward one row and Up
    ''' moves back one.
    ''' </summary>
    Private Enum DirectionRecherche As Integer
        Down = 1
        Up = -1
    End Enum
#End Region

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Starts cleared so the first scan is processed. CheckCode sets it while a scan is
        ' handled.
        _IsProcessingCodeBarre = False
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Rempli la combo des années
        ctlAnnee.FillAnnees(2004)

        ' The species combo is built from the dictionary's values, wrapped as reference items.
        Dim liste As Objets.DictionarySpecialized.CotisationEspeceDictionary = Objets.DictionarySpecialized.CotisationEspeceDictionary.NewInstance()
        Dim items As New GallaTor.UI.Specialized.RefDiversComboItemCollection()
        For Each def As Objets.RefFacturationDivers In Objets.RefFacturationDiversCollection.NewInstance(liste.Values)
            items.Add(def)
        Next
        cmbEspece.Initialize(CType(items, IEnumerable(Of GallaTor.UI.Core.IComboBindableItem)))

        'Effectue la mise à jour de l'affichage
        MajAffiche()
    End Sub

    ''' <summary>
    ''' Each width is stretched up to the control on its right, keeping a 10-pixel gap.
    ''' </summary>
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Plusieurs controles ont une largeur autosizable
        cmbTypeCotisation.Width = Btn_Fermer.Location.X - cmbTypeCotisation.Location.X - 10
        txtLectureCodeBarre.Width = KryptonGroup2.Width - txtLectureCodeBarre.Location.X - 10
        txtRechercheNom.Width = btnRechNomErase.Location.X - txtRechercheNom.Location.X - 10

    End Sub

#Region " Controles "

    ''' <summary>
    ''' In locked mode a double-click toggles validation of the current invoice: it validates an
    ''' unvalidated one and removes the validation from a validated one.
    ''' </summary>
    Private Sub dGrid_Cotisations_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGrid_Cotisations.DoubleClick
        If _ModeLocked Then
            Dim fact As FactureValidationForBordereau = TryCast(dBindFactures.Current, FactureValidationForBordereau)
            If fact IsNot Nothing Then
                'On ne traite que les factures validées dans le mode courant
                If Not (Not String.IsNullOrEmpty(fact.PaiementCodeTypeValidation) And fact.PaiementCodeTypeValidation <> _ModePaiement) Then
                    'On vérifie si la facture n'est pas déjà validée
                    If fact.PaiementDateValidation = New Date(0) Then
                        fact.EnregistreValidation(_ModePaiement)
                    Else
                        fact.OterValidation()
                    End If
                    ' The invoice is saved and then reloaded, so the row shows the stored state.
                    ' ResetCurrentItem repaints only that row, and CompteElements refreshes the
                    ' counters.
                    fact.SaveToDatabase()
                    fact.Reload()
                    dBindFactures.ResetCurrentItem()
                    CompteElements()
                End If
            End If
        End If
    End Sub

    Private Sub dGrid_Cotisations_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGrid_Cotisations.CellFormatting
        ' Header cells have a negative row or column index and carry no bound invoice.
        If Not (e.ColumnIndex < 0 Or e.RowIndex < 0) Then
            Dim fact As Objets.FactureValidationForBordereau = CType(dGrid_Cotisations.Rows(e.RowIndex).DataBoundItem, Objets.FactureValidationForBordereau)
            If fact IsNot Nothing Then
                ' Same rule as the double-click: rows validated in another mode get grey
                ' backgrounds, and all other rows keep the default colours.
                If fact.PaiementCodeTypeValidation <> _ModePaiement And Not String.IsNullOrEmpty(fact.PaiementCodeTypeValidation) Then
                    e.CellStyle.BackColor = Color.FromArgb(220, 220, 220)
                    e.CellStyle.SelectionBackColor = Color.FromArgb(170, 170, 170)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any key pressed in the grid sends focus back to the emptied barcode box, so the next scan is
    ''' typed there.
    ''' </summary>
    Private Sub dGrid_Cotisations_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dGrid_Cotisations.KeyDown
        txtLectureCodeBarre.Text = String.Empty
        txtLectureCodeBarre.Focus()
    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        Close()
    End Sub

    Private Sub Btn_ValiderMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ValiderMode.Click
        _ModeLocked = True
        ' SelectedValue is converted with ToString without a check, so a mode must be selected
        ' before locking.
        _ModePaiement = cmbModePaiement.SelectedValue.ToString

        Dim c As Objets.TypeCotisation = CType(cmbTypeCotisation.SelectedModel, Objets.TypeCotisation)
        If c IsNot Nothing Then
            'ON bloque une validation en espèce pour la compta de l'quarelia
            If c.OrganismePrestation.Comptabilite.EstComptabiliteCAQuarelia AndAlso _ModePaiement = "E" Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Validation d'espèces non autorisée", "Depuis le 01/01/2013, le service comptable de la chambre d'agriculture n'accepte plus de paiement en espèces. Ces paiements doivent être remplacés par des chèques avant transmission au service comptable.")
                Btn_ChangerMode_Click(Me, New EventArgs)
                Exit Sub
            End If

            'Lance la mise à jour de l'affichage
            MajAffiche()

            'On charge maintenant les factures
            LoadFactures()

            'On vérifie que l'on a trouvé au moins une facture
            If dBindFactures.Count = 0 Then
                ' When nothing matches, the mode is unlocked again so the user can change the
                ' filters.
                GallaTor.UI.Core.UserMessage.MessageInformation("Aucune facture trouvée !",
                                                                    "La recherche s'est terminée et aucune facture ne répondant aux critères n'a été trouvée.")
                Btn_ChangerMode_Click(Me, New EventArgs)
            Else
                ' Otherwise the reader box is emptied and focused, ready for the first scan.
                txtLectureCodeBarre.Text = String.Empty
                txtLectureCodeBarre.Focus()
            End If
        End If

    End Sub

    Private Sub Btn_ChangerMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ChangerMode.Click
        'Réinitialise le datasource
        _ValidFactures = Nothing
        ' Binding to the item type instead of Nothing keeps the grid's columns defined while it
        ' shows no rows.
        dBindFactures.DataSource = GetType(Objets.FactureValidationForBordereau)

        'Effectue la mise à jour de l'affichage
        _ModeLocked = False
        _ModePaiement = String.Empty
        MajAffiche()

        txtLectureCodeBarre.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Any change of species, year or organisme reloads the cotisation type list.
    ''' </summary>
    Private Sub cmbEspece_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEspece.ValueChanged
        LoadTypeCotisation()
    End Sub

    Private Sub cmbTypeCotisation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTypeCotisation.ValueChanged
        MajAffiche()
    End Sub

    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
        LoadTypeCotisation()
    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
        LoadTypeCotisation()
        ' Payment modes depend on the organisme (see EstGds below), so they are reloaded as well.
        LoadComboTypePaiement()
    End Sub

#End Region

    ''' <summary>
    ''' Charge les modes de paiement de l'organisme sélectionné
    ''' </summary>
    Private Sub LoadComboTypePaiement()
        ' With no organisme the mode combo is emptied, which leaves no mode to lock.
        If ctlOrganisme.Organisme Is Nothing Then
            cmbModePaiement.Clear()
            Exit Sub
        End If
        Dim codecotisations As New GallaTor.UI.Specialized.StringComboItemCollection
        Dim liste As New List(Of String)
        liste.Add("C") 'CHEQUE
        liste.Add("E") 'ESPECE
        liste.Add("V") 'VIREMENT
        liste.Add("M") 'MANDAT
        liste.Add("A") 'AUTRES
        liste.Add("L") 'LIASSE

        ' The "D" code is offered only when the organisme's EstGds is False.
        If Not ctlOrganisme.Organisme.EstGds Then
            liste.Add("D") 'DESTOCKAGE
        End If

        Dim codeTypePaiement As String() = liste.ToArray
        ' Values and labels come from the reference rows loaded for these codes, so only codes
        ' present there appear in the combo.
        For Each t As RefFacturationDivers In RefFacturationDiversCollection.Load("FATYPA", codeTypePaiement)
            codecotisations.Add(t.ValRef, t.LibRef, t)
        Next

        cmbModePaiement.Initialize(CType(codecotisations, IEnumerable(Of GallaTor.UI.Core.IComboBindableItem)))
    End Sub

    ''' <summary>
    ''' Met à jour l'affichage
    ''' </summary>
    Private Sub MajAffiche()
        ' This is Nothing whenever the type combo is empty or has no selection.
        Dim type As TypeCotisation = CType(cmbTypeCotisation.SelectedModel, TypeCotisation)

        ctlOrganisme.Enabled = Not _ModeLocked
        ctlAnnee.ListeEnabled = Not _ModeLocked
        cmbModePaiement.ListeEnabled = Not _ModeLocked
        cmbEspece.ListeEnabled = Not _ModeLocked

        ' Locking needs a selected type as well as an unlocked state.
        Btn_ValiderMode.Enabled = Not _ModeLocked And type IsNot Nothing
        Btn_ChangerMode.Enabled = _ModeLocked
        txtLectureCodeBarre.TextEnabled = _ModeLocked
        ' Without a type, the reader box accepts one character; with a type, it accepts 255.
        txtLectureCodeBarre.MaxLength = If(type Is Nothing, 1, 255)

        ' The search controls and counters depend on the same lock and row state, so they are
        ' refreshed on every display update.
        MajAfficheRechercheNom()
        CompteElements()
    End Sub

    ''' <summary>
    ''' Charge la liste des valeurs possibles pour les Types de cotisations
    ''' </summary>
    Private Sub LoadTypeCotisation()
        ' A missing year, organisme or species, or an empty result, all jump to label_cleartype.
        ' It empties the type combo and refreshes the display, which disables Btn_ValiderMode.
        If ctlAnnee.Annee Is Nothing OrElse ctlOrganisme.Organisme Is Nothing Then GoTo label_cleartype

        'charge les cotisations types en fonction de l'espece
        Dim espece As RefFacturationDivers = TryCast(cmbEspece.SelectedModel, RefFacturationDivers)
        If espece Is Nothing Then GoTo label_cleartype

        Dim liste As New GallaTor.UI.Specialized.IntegerComboItemCollection()

        ' Types are filtered by the species code ValRef, the year and the organisme.
        For Each t As Objets.TypeCotisation In Objets.TypeCotisationCollection.Load(espece.ValRef, ctlAnnee.Annee, ctlOrganisme.Organisme)
            liste.Add(t.IdTypeCotisation, t.Libelle, t)
        Next

        'et puis on affiche!
        If liste Is Nothing OrElse liste.Count = 0 Then GoTo label_cleartype
        cmbTypeCotisation.Initialize(CType(liste, IEnumerable(Of GallaTor.UI.Core.IComboBindableItem)))
        CompteElements()
        MajAffiche()
        Exit Sub

label_cleartype:
        'Pas de cotisation à cette espece cette année
        cmbTypeCotisation.Clear()
        MajAffiche()
    End Sub

#Region " Chargement des cotisations "

    Private Sub LoadFactures()
        ' Without a selected type, nothing is loaded and the previous binding stays.
        Dim type As Objets.TypeCotisation = TryCast(cmbTypeCotisation.SelectedModel, Objets.TypeCotisation)
        If type Is Nothing Then Exit Sub
        ' A Nothing result binds the grid to the bare item type, as Btn_ChangerMode does, so the
        ' grid shows no rows.
        _ValidFactures = Objets.FactureValidationForBordereauCollection.Load(type,
                                                                             AddressOf HandleBaseFormEvents)

        'On charge la liste des factures
        If _ValidFactures Is Nothing Then
            'Aucune donnée trouvée
            dBindFactures.DataSource = GetType(Objets.FactureValidationForBordereau)
        Else
            ' The collection is told the locked mode so that CurrentModeNombreValide, shown in
            ' txtNbValides, counts validations in that mode. SelectNone runs before the list is
            ' bound.
            _ValidFactures.CurrentModeValidation = _ModePaiement
            _ValidFactures.SelectNone()
            dBindFactures.DataSource = _ValidFactures
        End If

        ' Refreshed after binding, so the search controls see the new row count.
        MajAffiche()
    End Sub

    ''' <summary>
    ''' Runs through CompteElements. The status line shows the number of rows in the binding source.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
        MyBase.OnCompteElements(e)

        StatusSetInfo(GallaTor.UI.Core.FormIcons.Information,
                      "Nb cotisations : {0}", dBindFactures.Count)

        txtNbValides.Text = If(_ValidFactures Is Nothing, "N/A", _ValidFactures.CurrentModeNombreValide.ToNumberString())
    End Sub

    ''' <summary>
    ''' Status text shown while the invoice query runs.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        StatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe,
                        "Recherche des cotisations ...")
    End Sub

    ''' <summary>
    ''' Status text shown while the loaded rows are read.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        StatusSetInfo(GallaTor.UI.Core.FormIcons.Import,
                        "Chargement des cotisations ...")
    End Sub

#End Region

#Region " Lecteur Code barre "
    ''' <summary>
    ''' Set while CheckCode runs. LostFocus and Enter or Tab can each trigger CheckCode, for example
    ''' when the message box takes focus, and the flag turns the second call into a no-op. Both exit
    ''' paths clear it.
    ''' </summary>
    Private _IsProcessingCodeBarre As Boolean

    Private Sub txtLectureCodeBarre_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLectureCodeBarre.LostFocus
        CheckCode()
    End Sub

    Private Sub txtLectureCodeBarre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLectureCodeBarre.KeyDown
        ' Enter or Tab ends a reading. The key is marked handled and the code is checked at once.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            e.Handled = True
            CheckCode()
        End If
    End Sub

    ''' <summary>
    ''' A scan is parsed, then checked in turn against the selected type, the loaded invoices, the
    ''' amounts and any existing validation. Every failure sets ErrorMessage and jumps to the shared
    ''' error label.
    ''' </summary>
    Private Sub CheckCode()
        ' Empty or whitespace-only text is ignored.
        If Not String.IsNullOrEmpty(txtLectureCodeBarre.Text.Trim) AndAlso Not _IsProcessingCodeBarre Then
            _IsProcessingCodeBarre = True

            'Recherche du type de cotisation en cours
            Dim ci As New CodeBarreCotisationElements()
            ' ci exists before the type check so the missing-type path has a message to show. The
            ' parse result replaces it afterwards.
            Dim type As Objets.TypeCotisation = CType(cmbTypeCotisation.SelectedModel, Objets.TypeCotisation)
            If type Is Nothing Then
                ci.ErrorMessage = "Le type de cotisation courant n'est pas correctement configuré."
                GoTo erreur
            End If

            CursorSetHourglass()

            'Recherche de la facture
            'Récupération du montant dans le code barre
            ci = CodeBarreCotisationHelper.ParseSequenceCodeBarre(txtLectureCodeBarre.Text)
            ' When parsing fails, flow falls through to the error label and shows the parser's own
            ' ErrorMessage.
            If Not ci.HasError Then

                'Pour raison de compatibilité. Désormais si ModeStockage='C' ou 'O' alors ces 2 types de cotisation sont TROIS PERMETTEURS (Data = 60)
                If ci.CodeTypeCotisation = 53 Then
                    ci.CodeTypeCotisation = 60
                End If

                ' On a mismatch, a known code names its organisme and label in the message; an
                ' unknown code gets a generic message.
                If ci.CodeTypeCotisation <> type.IdTypeCotisation Then
                    'Mauvaise type de cotisation
                    If TypeCotisation.TypeCotisationExists(ci.CodeTypeCotisation) Then
                        ci.ErrorMessage = "Le code barre saisi correspond à une autre catégorie de cotisation, à savoir : {0} <{1}>.".ToFormatInvariant( _
                                            TypeCotisation.GetTypeCotisation(ci.CodeTypeCotisation).Organisme.LibelleCourt, _
                                            TypeCotisation.GetTypeCotisation(ci.CodeTypeCotisation).Libelle)
                    Else
                        ci.ErrorMessage = "Le code barre saisi correspond à une catégorie de cotisation inconnue."
                    End If
                    GoTo erreur
                End If

                'On récupère la facture
                Dim qlist As IEnumerable(Of FactureValidationForBordereau) = From f In _ValidFactures Where f.NumeroOrdre = ci.FactureNumeroOrdre Select f
                If Not qlist.Any Then
                    ci.ErrorMessage = "Le code barre saisi (cotisation n°{0:D5}) ne correspond à aucune cotisation en attente de validation. Cette cotisation est peut-être déjà payée ou annulée.".ToFormatInvariant(ci.FactureNumeroOrdre)
                    GoTo erreur
                End If

                Dim fact As FactureValidationForBordereau = qlist(0)
                ' Version2 barcodes carry two amounts, and either may equal the invoice total TTC.
                ' Other versions are compared with the net TTC.
                If ci.CodeBarreVersion = CodeBarreCotisationVersion.Version2 Then
                    If fact.Total.Ttc <> ci.Montant1 And fact.Total.Ttc <> ci.Montant3 Then
                        ci.ErrorMessage = "Les montants stockés dans code barre saisi ({0:C2} et {1:C2}) ne peuvent être rapprochés du montant actuel ({3:C2}) de la cotisation n°{2:D5}.".ToFormat(ci.Montant1, ci.Montant3, ci.FactureNumeroOrdre, fact.Total.Ttc)
                        GoTo erreur
                    End If
                Else
                    If fact.Net.Ttc <> ci.Montant1 Then
                        ci.ErrorMessage = "Le montant stocké dans code barre saisi ({0:C2}) ne correspond pas au montant actuel ({2:C2}) de la cotisation n°{1:D5}.".ToFormat(ci.Montant1, ci.FactureNumeroOrdre, fact.Net.Ttc)
                        GoTo erreur
                    End If
                End If

                'OK, le code barre est bon, on valide la cotisation
                If Not String.IsNullOrEmpty(fact.PaiementCodeTypeValidation) Then
                    'La facture est déjà validée ... Erreur
                    ci.ErrorMessage = "La cotisation n°{0:D5} est déjà validée en mode <{1}>.".ToFormat(ci.FactureNumeroOrdre, fact.LibelleModePaiement)
                Else
                    'Ici normalement tout est fait donc on lance la validation
                    fact.EnregistreValidation(_ModePaiement)
                    fact.SaveToDatabase()

                    'On met à jour la ligne du grid
                    Dim line As Integer = _ValidFactures.FindObjectIndexByDatabasePrimaryKey(fact.IdFacture)
                    If line <> -1 Then
                        dBindFactures.Position = line
                        dBindFactures.ResetCurrentItem()
                    End If
                    CompteElements()

                    'Fin de la procedure normale
                    CursorSetDefaut()
                    txtLectureCodeBarre.Text = String.Empty
                    If Not txtLectureCodeBarre.Focused() Then txtLectureCodeBarre.Focus()
                    _IsProcessingCodeBarre = False
                    Exit Sub

                End If
            End If

' DoEvents lets pending UI work run before the modal message. Afterwards the counters, cursor,
' text and focus are reset as on success, and the flag is cleared.
erreur:
            'procédure d'erreur
            Application.DoEvents()
            GallaTor.UI.Core.UserMessage.MessageCritical("Lecture Code Barre non valide !", ci.ErrorMessage)
            CompteElements()
            CursorSetDefaut()
            txtLectureCodeBarre.Text = String.Empty
            If Not txtLectureCodeBarre.Focused() Then txtLectureCodeBarre.Focus()
            _IsProcessingCodeBarre = False
        End If
    End Sub
#End Region

#Region " Recherche de nom "
    Private Sub MajAfficheRechercheNom()
        ' The search box is usable only when locked with rows loaded; the buttons also need some
        ' text.
        txtRechercheNom.TextEnabled = _ModeLocked And dBindFactures.Count > 0
        Dim enabled As Boolean = Not String.IsNullOrEmpty(txtRechercheNom.Text) And _ModeLocked And dBindFactures.Count > 0
        btnRechNomErase.Enabled = enabled
        btnRechNomDown.Enabled = enabled
        btnRechNomUp.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Walks rows from the current one in the direction sens until column 5's text contains the
    ''' search text, comparing both in upper case. For example, from row 3 going Down it tests rows
    ''' 4, 5 and so on. Going past the last row (Rows.Count - 1) or before row 0 shows a message and
    ''' moves to the last or first row.
    ''' </summary>
    Private Sub RechercheNom(ByVal sens As DirectionRecherche)
        Dim texte As String = txtRechercheNom.Text.ToUpper
        ' CurrentRow is read without a check; the search buttons are enabled only when rows exist.
        Dim linestart As Integer = dGrid_Cotisations.CurrentRow.Index
        Dim autre As String
        ' After a successful search, the not-found message speaks of another cotisation.
        If _RechercheSuccess Then autre = "autre " Else autre = String.Empty
        Do
            ' The step comes before the test, so the current row itself is never matched again.
            linestart += sens
            If linestart > dGrid_Cotisations.Rows.Count - 1 Or linestart < 0 Then
                'On est arrivé à la fin ou au début de liste
                If sens = DirectionRecherche.Down Then
                    GallaTor.UI.Core.UserMessage.MessageInformation("Aucune correspondance trouvée.",
                                                                      ("Fin de liste atteinte !" & Environment.NewLine & Environment.NewLine & "Aucune {1}cotisation avec un nom contenant '{0}' n'a été trouvée.").ToFormatInvariant(texte, autre))
                    dBindFactures.Position = dBindFactures.Count - 1
                Else
                    GallaTor.UI.Core.UserMessage.MessageInformation("Aucune correspondance trouvée.",
                                                                      ("Début de liste atteint !" & Environment.NewLine & Environment.NewLine & "Aucune {1}cotisation avec un nom contenant '{0}' n'a été trouvée").ToFormatInvariant(texte, autre))
                    dBindFactures.Position = 0
                End If
                Exit Sub
            End If
        Loop While Not dGrid_Cotisations.Rows(linestart).Cells(5).Value.ToString.ToUpper.Contains(texte)

        ' Moving the binding position selects the matched row in the grid.
        dBindFactures.Position = linestart
        _RechercheSuccess = True
    End Sub

    Private Sub btnRechNomDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRechNomDown.Click
        RechercheNom(DirectionRecherche.Down)
    End Sub
    Private Sub btnRechNomUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRechNomUp.Click
        RechercheNom(DirectionRecherche.Up)
    End Sub
    ''' <summary>
    ''' Cleared whenever the search text changes or is erased, so only repeated searches of the same
    ''' text use the "autre" wording.
    ''' </summary>
    Private _RechercheSuccess As Boolean = False
    Private Sub txtRechercheNom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRechercheNom.TextChanged
        MajAfficheRechercheNom()
        _RechercheSuccess = False
    End Sub

    Private Sub btnRechNomErase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRechNomErase.Click
        txtRechercheNom.Text = String.Empty
        txtRechercheNom.Focus()
        _RechercheSuccess = False
        MajAfficheRechercheNom()
    End Sub

#End Region

End Class
End Namespace
