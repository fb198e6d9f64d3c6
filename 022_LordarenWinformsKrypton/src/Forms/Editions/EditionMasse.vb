' Drives a mass-mailing edition: the user picks a year, an organisme, a département and a document
' model, searches for the recipients, ticks rows in a grid and prints. On load the year list is
' filled, the département control is set from the organisme and the document list is loaded.
' Changing the year, the organisme or a cattle-type box reloads the document list, while choosing
' a document or a département reloads the mailing. All of this revolves around
' UIWorker.Publipostage, which holds the loaded mailing and its selection counts. OnCompteElements
' is called after each change and sets which buttons are enabled and what the status bar shows.
#Region "Option"

Option Explicit On
Option Strict On


#End Region 'Option

#Region "Imports"

Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core.UI
Imports GallaTor.UI.Specialized
Imports GallaTor.Extensions

#End Region 'Imports

Namespace Forms.Editions

    ''' <summary>
    ''' Derived forms can change behaviour through the overridable hooks: FilterEditions,
    ''' OnRechercherClick, OnAnneeChanged, OnOrganismeChanged and OnDepartementChanged.
    ''' </summary>
    Public Class EditionMasse
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region "Attributes"

        ''' <summary>
        ''' First year offered in the year selector; the last year offered is the current calendar
        ''' year plus one.
        ''' </summary>
        Private ReadOnly _AnneeDepart As Integer
        ''' <summary>
        ''' Set only by the public constructor; the parameterless constructor leaves it Nothing.
        ''' </summary>
        Private _UIWorker As Lordaren.Core.UI.IEditionMasseUIWorker

#End Region 'Attributes

#Region "Constructeurs"

        ''' <summary>
        ''' The null check comes after InitializeComponent, so the controls already exist when the
        ''' exception is raised. When the worker shows the cattle-type panel, all four types start
        ''' checked; otherwise they all start unchecked.
        ''' </summary>
        Public Sub New(ByVal titreFenetre As String, ByVal anneeDepart As Integer, ByVal uiWorker As Lordaren.Core.UI.IEditionMasseUIWorker)
            MyBase.New()

            InitializeComponent()

            If (uiWorker Is Nothing) Then Throw New ArgumentNullException("uiWorker")

            Me.Text = titreFenetre
            _AnneeDepart = anneeDepart

            Me._UIWorker = uiWorker

            ckSuiviReponse.Visible = UIWorker.ShowSuiviReponse
            ckSuiviReponse.Checked = UIWorker.ShowSuiviReponse

            Pan_ElevageTypeCheptel.Visible = UIWorker.ShowTypeElevageBovinPanel
            ckElevHCP.Checked = UIWorker.ShowTypeElevageBovinPanel
            ckElevCPL.Checked = UIWorker.ShowTypeElevageBovinPanel
            ckElevCPV.Checked = UIWorker.ShowTypeElevageBovinPanel
            ckElevCPLV.Checked = UIWorker.ShowTypeElevageBovinPanel
        End Sub

        ''' <summary>
        ''' Used when no worker is supplied; Load and Activated return early in design mode, so they
        ''' do not touch the worker there.
        ''' </summary>
        Protected Sub New()
            MyBase.New()

            InitializeComponent()
        End Sub

#End Region 'Constructeurs

#Region "Propriétés"

        ''' <summary>
        ''' The grid is bound through dBind_Elements, so setting this replaces the rows shown.
        ''' </summary>
        Protected Property ElementsDataSource() As Object
            Get
                Return dBind_Elements.DataSource
            End Get
            Set(ByVal Value As Object)
                dBind_Elements.DataSource = Value
            End Set
        End Property

        Protected ReadOnly Property UIWorker() As Lordaren.Core.UI.IEditionMasseUIWorker
            Get
                Return Me._UIWorker
            End Get
        End Property

        Protected ReadOnly Property NombreMaxRecherche() As Integer
            Get
                Return Convert.ToInt32(txtNumMaxElev.Value)
            End Get
        End Property

        Protected ReadOnly Property Departement() As Departement
            Get
                Return ctlDepartement.Departement
            End Get
        End Property

        Protected ReadOnly Property Annee() As Annee
            Get
                Return ctlAnnee.Annee
            End Get
        End Property

        Protected ReadOnly Property Organisme() As Lordaren.InterServices.Objets.Organisme
            Get
                Return ctlOrganisme.Organisme
            End Get
        End Property

        Protected ReadOnly Property ElevHcp() As Boolean
            Get
                Return ckElevHCP.Checked
            End Get
        End Property

        Protected ReadOnly Property ElevCpl() As Boolean
            Get
                Return ckElevCPL.Checked
            End Get
        End Property

        Protected ReadOnly Property ElevCpv() As Boolean
            Get
                Return ckElevCPV.Checked
            End Get
        End Property

        Protected ReadOnly Property ElevCplv() As Boolean
            Get
                Return ckElevCPLV.Checked
            End Get
        End Property

#End Region 'Propriétés

#Region "Chargement de la page"

        Private Sub For_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
            If MyBase.DesignMode Then Return

            txtNumMaxElev.Focus()
        End Sub

        ''' <summary>
        ''' OnOrganismeChanged runs before LoadEditions so the département control already matches
        ''' the organisme when the editions are loaded.
        ''' </summary>
        Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If MyBase.DesignMode Then Return

            ctlAnnee.FillAnnees(Annee.GetAnnees(Me._AnneeDepart, DateTime.Now.Year + 1))

            OnOrganismeChanged()
            LoadEditions()
        End Sub

#End Region 'Chargement de la page

#Region "Rechercher"

        Private Sub btnRechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechercher.Click
            OnRechercherClick()
        End Sub

        ''' <summary>
        ''' The follow-up flag is copied from the checkbox just before printing, so a checkbox
        ''' hidden by ReloadCourrier still passes its value through. Events are connected only while
        ''' printing, and Finally disconnects them and resets the cursor even if Print throws.
        ''' </summary>
        Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
            If UIWorker.Publipostage Is Nothing Then Return

            UIWorker.Publipostage.AvecSuiviReponse = ckSuiviReponse.Checked
            MyBase.ConnectBaseFormEvents(UIWorker.Publipostage)
            Try
                UIWorker.Publipostage.Print()
            Finally
                MyBase.DisconnectBaseFormEvents(UIWorker.Publipostage)
                MyBase.CursorSetDefaut()
            End Try
        End Sub

        Private Sub btnFermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFermer.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Checkbox edits are committed at once, so the selected count updates without waiting for
        ''' the cell to lose focus; ResetCurrentItem redraws the row.
        ''' </summary>
        Private Sub Grid_Eleveur_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Grid_Eleveur.CurrentCellDirtyStateChanged
            If TypeOf CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is System.Windows.Forms.DataGridViewCheckBoxCell Then
                Grid_Eleveur.CommitEdit(DataGridViewDataErrorContexts.Commit)
                MyBase.CompteElements()
                dBind_Elements.ResetCurrentItem()
            End If
        End Sub

        ''' <summary>
        ''' Blocks letters, punctuation (including '-'), symbols (including '+') and spaces; digits
        ''' and control keys such as Backspace still reach the control.
        ''' </summary>
        Private Sub txtNumMaxElev_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumMaxElev.KeyPress
            If (Char.IsLetter(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsSymbol(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar)) Then
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Does nothing until a document has been chosen and a mailing loaded. If the search
        ''' throws, events are disconnected before the exception is rethrown; on success they stay
        ''' connected until the results are bound.
        ''' </summary>
        Protected Overridable Sub OnRechercherClick()
            If Not UIWorker.Publipostage Is Nothing Then
                MyBase.ConnectBaseFormEvents(UIWorker.Publipostage)

                Try
                    UIWorker.RechercherMasse(Me.NombreMaxRecherche, ctlDepartement.Departement, ckElevHCP.Checked, ckElevCPL.Checked, ckElevCPV.Checked, ckElevCPLV.Checked)
                Catch
                    MyBase.DisconnectBaseFormEvents(UIWorker.Publipostage)
                    Throw
                End Try


                ' Groups the found tiers on identifier and name together and keeps the groups
                ' whose count is not 1. Example: identifier 42 found twice with the same name
                ' gives the line "42 - name (2 fois)". The same identifier with two different
                ' names forms two groups of 1 and is not reported.
                Dim ti = From t In UIWorker.Items.Cast(Of Object).Select(Function(item) DirectCast(item, ITiersInformation)) _
                                    Group By NumTiers = t.IdentifiantTiers, NomTiers = t.DenominationTiers Into NbTiers = Count() _
                                    Select NumTiers, NomTiers, NbTiers _
                                    Where NbTiers <> 1 Order By NumTiers

                ' Only a warning: the list is still bound below, and the user is expected to
                ' untick the duplicate rows before printing.
                If (ti.Any()) Then
                    Dim sb As New System.Text.StringBuilder
                    sb.Append("La liste comporte des tiers qui apparaissent à plusieurs reprises." + System.Environment.NewLine + _
                            "Cette situation est sans doute la conséquence de doublons dans le base de données de la Chambre." + System.Environment.NewLine + _
                            "Décochez les lignes en doublons des tiers suivants ou corrigez le doublon directement dans la base Chambre avant de lancer cette édition de masse." + System.Environment.NewLine + _
                        "Les tiers concernés sont : " + System.Environment.NewLine)
                    For Each t In ti
                        sb.Append(("{0} - {1} ({2} fois)".ToFormatInvariant(t.NumTiers, t.NomTiers, t.NbTiers)) + System.Environment.NewLine)
                    Next

                    UserMessage.MessageWarning("ATTENTION : Présence de doublons dans la liste !", sb.ToString)
                End If


                ' Binding comes after the warning so the grid fills once the user has dismissed
                ' it; CompteElements then updates the counts and buttons.
                Me.ElementsDataSource = UIWorker.Items
                MyBase.DisconnectBaseFormEvents(UIWorker.Publipostage)

                MyBase.CompteElements()
            End If
        End Sub

        ''' <summary>
        ''' The Publipostage branches below run last, so they decide the final state of the search,
        ''' print and follow-up controls. Print is enabled only when at least one row is selected
        ''' and no print is in progress.
        ''' </summary>
        Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
            MyBase.OnCompteElements(e)

            If (Me.DesignMode) Then Return

            ' The maximum-count field can be edited only when the document list has at least one
            ' entry.
            txtNumMaxElev.TextEnabled = (cmbDocument.Count > 0)

            btnRechercher.Enabled = (cmbDocument.Count > 0)

            MultiSel_Liste.LinkedElementsCount = dBind_Elements.Count
            If UIWorker.Publipostage Is Nothing Then
                MyBase.StatusSetInfo(FormIcons.Information, "Nb éléments : {0}  -  Nb éléments sélect. : {1}", 0, 0)
                btnPrint.Enabled = False
                btnRechercher.Enabled = False
                ckSuiviReponse.Visible = False
            Else
                If Not UIWorker.Publipostage.IsPrinting Then
                    MyBase.StatusSetInfo(FormIcons.Information, "Nb éléments : {0}  -  Nb éléments sélect. : {1}", UIWorker.Publipostage.NombreTotal, UIWorker.Publipostage.NombreTotalSelectionne)
                    btnPrint.Enabled = (UIWorker.Publipostage.NombreTotalSelectionne <> 0)
                    btnRechercher.Enabled = True
                    ckSuiviReponse.Enabled = True
                Else
                    btnPrint.Enabled = False
                    btnRechercher.Enabled = False
                    ckSuiviReponse.Enabled = False
                End If

            End If
        End Sub

#End Region 'Rechercher

#Region "Courrier"

        ''' <summary>
        ''' Returns the list unchanged by default; an override that returns Nothing makes
        ''' LoadEditions clear the document list.
        ''' </summary>
        Protected Overridable Function FilterEditions(ByVal colEdit As IEnumerable(Of BaseModeleEdition)) As IEnumerable(Of BaseModeleEdition)
            Return colEdit
        End Function

        ''' <summary>
        ''' Does nothing unless both a year and an organisme are set, and then leaves the document
        ''' list as it was. Each model is added under its CodeModele, with Titre as its text and the
        ''' model itself attached. ReloadCourrier reads the attached model back from the combo box.
        ''' </summary>
        Protected Sub LoadEditions()
            If Not ctlAnnee.Annee Is Nothing AndAlso Not ctlOrganisme.Organisme Is Nothing Then
                Dim [enum] As IEnumerable(Of BaseModeleEdition)

                [enum] = UIWorker.LoadEditions(ctlAnnee.Annee, ctlOrganisme.Organisme)
                [enum] = FilterEditions([enum])
                If [enum] Is Nothing Then
                    cmbDocument.Clear()
                Else
                    Dim CombineElements As New IntegerComboItemCollection

                    For Each model In [enum]
                        CombineElements.Add(model.CodeModele, model.Titre, model)
                    Next
                    cmbDocument.Initialize(CombineElements)
                End If
                MyBase.CompteElements()
                cmbDocument.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Binding the source to the ITiersInformation type keeps the grid's columns but drops
        ''' earlier results, so any change of document or département empties the grid until the
        ''' next search.
        ''' </summary>
        Private Sub ReloadCourrier()
            If Not ctlAnnee.Annee Is Nothing Then
                Grid_Eleveur.AutoGenerateColumns = False
                dBind_Elements.DataSource = GetType(ITiersInformation)

                ' With no document selected, the mailing is reset, so OnCompteElements then
                ' disables printing and searching.
                If cmbDocument.SelectedModel Is Nothing Then
                    ckSuiviReponse.Visible = False
                    ckSuiviReponse.Checked = False
                    UIWorker.ResetPublipostage()
                Else
                    Dim courrier = DirectCast(cmbDocument.SelectedModel, BaseModeleEdition)

                    UIWorker.LoadPublipostage(courrier, ctlAnnee.Annee)

                    ' A mailing with follow-up either shows the box, when the user may choose, or
                    ' hides it but still checks it from ShowSuiviReponse, so the print step
                    ' receives the worker's default. A mailing without follow-up hides and
                    ' unchecks the box.
                    If _UIWorker.Publipostage.AvecSuiviReponse Then
                        If _UIWorker.Publipostage.AutoriseChoixSuivi Then
                            ckSuiviReponse.Visible = _UIWorker.ShowSuiviReponse
                            ckSuiviReponse.Checked = _UIWorker.ShowSuiviReponse
                        Else
                            ckSuiviReponse.Visible = False
                            ckSuiviReponse.Checked = _UIWorker.ShowSuiviReponse
                        End If
                    Else
                        ckSuiviReponse.Visible = False
                        ckSuiviReponse.Checked = False
                    End If
                End If

                MyBase.CompteElements()
            End If
        End Sub

        ''' <summary>
        ''' All four cattle-type boxes share this handler and reload the document list; the checked
        ''' types themselves are read only when a search is run.
        ''' </summary>
        Private Sub Ck_ElevCPLV_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckElevCPLV.CheckedChanged, ckElevHCP.CheckedChanged, ckElevCPL.CheckedChanged, ckElevCPV.CheckedChanged
            LoadEditions()
        End Sub

        Private Sub cmbDocument_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDocument.ValueChanged
            ReloadCourrier()
        End Sub

        ''' <summary>
        ''' Selecting all or none changes the mailing's selection directly, then the counts and the
        ''' print button are refreshed.
        ''' </summary>
        Private Sub MultiSel_Liste_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectAll
            UIWorker.Publipostage.SelectAll()
            MyBase.CompteElements()
        End Sub

        Private Sub MultiSel_Liste_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectNone
            UIWorker.Publipostage.SelectNone()
            MyBase.CompteElements()
        End Sub

#End Region 'Courrier

#Region "ANNEE"

        ''' <summary>
        ''' Empty hook for derived forms; it is called before the document list is reloaded.
        ''' </summary>
        Protected Overridable Sub OnAnneeChanged()

        End Sub

        Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
            OnAnneeChanged()
            LoadEditions()
        End Sub

#End Region 'ANNEE

#Region "ORGANISME"

        ''' <summary>
        ''' By default the département choices follow the selected organisme.
        ''' </summary>
        Protected Overridable Sub OnOrganismeChanged()
            ctlDepartement.InitializeFromOrganisme(ctlOrganisme.Organisme)
        End Sub

        Private Sub ctlOrganisme_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged
            OnOrganismeChanged()
            LoadEditions()
        End Sub

#End Region 'ORGANISME

#Region "Departement"

        ''' <summary>
        ''' Departement.Aucun clears the control; any other value initializes it from that zone.
        ''' </summary>
        Protected Sub UpdateDepartement(ByVal dept As Departement)
            If dept = GallaTor.Objets.References.Departement.Aucun Then
                ctlDepartement.Clear()
            Else
                ctlDepartement.InitializeFromZone(dept)
            End If
        End Sub

        Protected Overridable Sub OnDepartementChanged()

        End Sub

        ''' <summary>
        ''' The hook runs first, then the mailing is reloaded, which also empties the grid.
        ''' </summary>
        Private Sub ctlDepartement_DepartementChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlDepartement.DepartementChanged
            OnDepartementChanged()
            ReloadCourrier()
        End Sub

#End Region 'Departement

    End Class

End Namespace
