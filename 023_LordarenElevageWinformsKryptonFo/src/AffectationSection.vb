' Lets the user pick a year, an event, a group and a section through cascading combos, then move
' animals between the list of those not in any section and the list of those in the chosen
' section. Each combo's change handler reloads the next combo, and only a section change calls
' LoadBovins, which fills the two binding sources from _ColDispo and _ColAffecte. Single moves
' change those collections in place, while bulk moves and renumbering write to the database and
' then reload both lists. MajAffiche recomputes buttons and counts and must follow any list
' change. When built with a section, the combos are preset from that section and then locked.
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.ManifElevage
Imports Lordaren.Elevage.Data

Public NotInheritable Class AffectationSection


    ''' <summary>
    ''' Section given at construction, or Nothing for free browsing; when set, LoadCombos presets
    ''' every combo from it and disables them all.
    ''' </summary>
    Private ReadOnly _InitSection As Lordaren.Elevage.Objets.ManifElevage.Section
    ''' <summary>
    ''' Animals of the selected event and group that sit in no section; it backs dBindBovinsDispos
    ''' and is replaced by LoadBovins, then edited in place by the single add and remove methods.
    ''' </summary>
    Private _ColDispo As BovinPresenteCollection
    ''' <summary>
    ''' Animals of the selected section; it backs dBindBovinsAffectes, and CellFormatting indexes it
    ''' by grid row, so its order must match the rows shown.
    ''' </summary>
    Private _ColAffecte As BovinPresenteCollection
    ''' <summary>
    ''' True while LoadCombos sets the year, event and group combos itself; their change handlers
    ''' test it and do nothing, so the preset selections are not replaced by cascading reloads.
    ''' </summary>
    Private _IsLoading As Boolean

#Region " Constructeurs "

    ''' <summary>
    ''' With no initial section, LoadCombos selects the first year and leaves every combo enabled.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        Me.InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me._InitSection = Nothing
    End Sub

    ''' <summary>
    ''' Opens the form on a given section; the combos are filled from its group and event on Load
    ''' and then locked.
    ''' </summary>
    Public Sub New(ByVal sect As Lordaren.Elevage.Objets.ManifElevage.Section)

        ' Cet appel est requis par le Concepteur Windows Form.
        Me.InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me._InitSection = sect
    End Sub
#End Region

#Region " Méthodes privées "

    ''' <summary>
    ''' Years must be filled before LoadCombos assigns ctlAnnee.Annee, and MajAffiche reads the
    ''' selections that LoadCombos makes, hence this order.
    ''' </summary>
    Private Sub For_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ctlAnnee.FillAnnees(2006)
        Me.LoadCombos()
        Me.MajAffiche()
    End Sub

    Private Sub LoadCombos()

        If Not (Me._InitSection Is Nothing) Then
            Dim initAnnee As Integer
            Dim initManif As Integer
            Dim initSect As Integer

            Dim grp As Groupe = Me._InitSection.GroupeRace
            ' With no group the preset cannot be resolved, and the method returns before filling
            ' or locking any combo.
            If grp Is Nothing Then Exit Sub

            With grp
                Dim manif As Evenement = .Manifestation
                ' initAnnee holds the event id, not a year; it is passed on as the event to
                ' preselect, and initManif likewise holds the group id to preselect.
                initAnnee = manif.IdEvenement
                initManif = .IdGroupe
                initSect = Me._InitSection.IdSection

                ' Guarding only the year, event and group steps lets cmbSection_ValueChanged run
                ' for the preset section, which is what loads the animal lists.
                Me._IsLoading = True
                Me.ctlAnnee.Annee = manif.Annee

                'Chargement de la combo des manifestations
                Me.LoadComboManifestation(Me.ctlAnnee.Annee, initAnnee)
                ' The selected event, or its Type when nothing is selected, so the bound controls
                ' fall back to an empty schema instead of keeping a stale object.
                Me.dBindManifestation.DataSource = If(CObj(Me.cmbManifestation.GiveSelectedModel(Of Evenement)), GetType(Evenement))

                'Chargement de la combo des races
                Me.LoadComboRace(Me.cmbManifestation.GiveSelectedModel(Of Evenement), initManif)
                Me.dBindRace.DataSource = If(CObj(Me.cmbRace.GiveSelectedModel(Of Groupe)), GetType(Groupe))
                Me._IsLoading = False

                'Chargement de la combo des sections
                Me.LoadComboSection(Me.cmbRace.GiveSelectedModel(Of Groupe), initSect)
            End With
        Else
            'Chargement de la combo des années
            Me.ctlAnnee.SelectFirstItem()
        End If

        ' All four combos are locked when the form was opened on a fixed section and free
        ' otherwise.
        Me.ctlAnnee.ListeEnabled = (Me._InitSection Is Nothing)
        Me.cmbManifestation.ListeEnabled = (Me._InitSection Is Nothing)
        Me.cmbRace.ListeEnabled = (Me._InitSection Is Nothing)
        Me.cmbSection.ListeEnabled = (Me._InitSection Is Nothing)
    End Sub

    ''' <summary>
    ''' Zero means no preselection, so the combo uses its default initialization.
    ''' </summary>
    Private Sub LoadComboManifestation(ByVal an As Annee)
        Me.LoadComboManifestation(an, 0)
    End Sub

    ''' <summary>
    ''' Items are keyed by event id with the title as text; a null year clears the combo, and a
    ''' non-zero initManif selects that id.
    ''' </summary>
    Private Sub LoadComboManifestation(ByVal an As Annee, ByVal initManif As Integer)
        If an Is Nothing Then
            Me.cmbManifestation.Clear()
        Else
            Dim cbic As New GallaTor.UI.Specialized.IntegerComboItemCollection
            For Each item As Evenement In EvenementCollection.Load(an)
                cbic.Add(item.IdEvenement, item.Titre, item)
            Next

            If initManif = 0 Then
                Me.cmbManifestation.Initialize(cbic)
            Else
                Me.cmbManifestation.Initialize(cbic, initManif)
            End If
        End If
    End Sub

    Private Sub LoadComboRace(ByVal evt As Evenement)
        Me.LoadComboRace(evt, 0)
    End Sub

    ''' <summary>
    ''' Same pattern as the event combo: items keyed by group id, null event clears, non-zero
    ''' initRace preselects.
    ''' </summary>
    Private Sub LoadComboRace(ByVal evt As Evenement, ByVal initRace As Integer)
        If evt Is Nothing Then
            Me.cmbRace.Clear()
        Else
            Dim cbic As New GallaTor.UI.Specialized.IntegerComboItemCollection
            For Each item As Groupe In GroupeCollection.Load(evt)
                cbic.Add(item.IdGroupe, item.Titre, item)
            Next

            If initRace = 0 Then
                Me.cmbRace.Initialize(cbic)
            Else
                Me.cmbRace.Initialize(cbic, initRace)
            End If
        End If
    End Sub

    Private Sub LoadComboSection(ByVal rac As Groupe)
        Me.LoadComboSection(rac, 0)
    End Sub

    ''' <summary>
    ''' Items keyed by section id and labelled with the description; a null group clears, and a
    ''' non-zero initSection preselects.
    ''' </summary>
    Private Sub LoadComboSection(ByVal rac As Groupe, ByVal initSection As Integer)
        If rac Is Nothing Then
            Me.cmbSection.Clear()
        Else
            Dim cbic As New GallaTor.UI.Specialized.IntegerComboItemCollection
            For Each item As Section In SectionCollection.Load(rac, False)
                cbic.Add(item.IdSection, item.Description, item)
            Next

            If initSection = 0 Then
                Me.cmbSection.Initialize(cbic)
            Else
                Me.cmbSection.Initialize(cbic, initSection)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts both list counts in the status bar; reached through CompteElements from MajAffiche.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
        MyBase.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb de bovins non affectés : {0} - Nb de bovins affectés : {1}", Me.dBindBovinsDispos.Count, Me.dBindBovinsAffectes.Count)
        MyBase.OnCompteElements(e)
    End Sub

    ''' <summary>
    ''' Rebuilds both lists from the current combo selections; without a group or section both grids
    ''' are bound to the bare type and show no rows.
    ''' </summary>
    Private Sub LoadBovins()
        Dim evt As Evenement = Me.cmbManifestation.GiveSelectedModel(Of Evenement)
        Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)
        Dim sec As Section = Me.cmbSection.GiveSelectedModel(Of Section)

        If (rac Is Nothing) Or (sec Is Nothing) Then
            Me.dBindBovinsDispos.DataSource = GetType(BovinPresente)
            Me.dBindBovinsAffectes.DataSource = GetType(BovinPresente)
        Else
            ' Available animals come from the event and group with the HorsSection selection type,
            ' while assigned ones are loaded from the section alone.
            Me._ColDispo = BovinPresenteCollection.Load(evt, rac, TypeSelectionBovinPresente.HorsSection, Nothing)
            Me._ColAffecte = BovinPresenteCollection.Load(sec)

            Me.dBindBovinsDispos.DataSource = Me._ColDispo
            Me.dBindBovinsAffectes.DataSource = Me._ColAffecte

            Me.MajAffiche()
        End If
    End Sub

    ''' <summary>
    ''' Group buttons first, then section buttons, then the status bar counts.
    ''' </summary>
    Private Sub MajAffiche()
        Me.MajAfficheRaces()
        Me.MajAfficheSection()
        Me.CompteElements()
    End Sub

    ''' <summary>
    ''' Once the group's catalogue is sent, the send button hides, the cancel button and its date
    ''' appear, and renumbering, auto assignment and remove-all-sections are disabled; with no group
    ''' everything is hidden or disabled.
    ''' </summary>
    Private Sub MajAfficheRaces()
        Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)
        If rac Is Nothing Then
            Me.btnEnvoyerCatalogue.Visible = False
            Me.btnAnnulerEnvoiCatalogue.Visible = False
            Me.dtPickDtEnvoiCatalogue.Visible = False

            Me.btnRenumeroter.Enabled = False
            Me.btnAffectationAuto.Enabled = False
            Me.btnRemoveAllSections.Enabled = False
        Else
            Me.btnEnvoyerCatalogue.Visible = Not (rac.CatalogueEnvoye)
            Me.btnAnnulerEnvoiCatalogue.Visible = rac.CatalogueEnvoye
            Me.dtPickDtEnvoiCatalogue.Visible = rac.CatalogueEnvoye

            Me.btnRenumeroter.Enabled = Not (rac.CatalogueEnvoye)
            Me.btnAffectationAuto.Enabled = Not (rac.CatalogueEnvoye)
            Me.btnRemoveAllSections.Enabled = Not (rac.CatalogueEnvoye)
        End If
    End Sub

    ''' <summary>
    ''' Add buttons need at least one available animal and remove buttons at least one assigned
    ''' animal, counted on the binding sources, so this must run after bindings are refreshed.
    ''' </summary>
    Private Sub MajAfficheSection()
        If Me.cmbSection.SelectedModel Is Nothing Then
            Me.btnAddSection.Enabled = False
            Me.btnAddAllSection.Enabled = False
            Me.btnRemoveSection.Enabled = False
            Me.btnRemoveAllSection.Enabled = False
        Else
            Me.btnAddSection.Enabled = (Me.dBindBovinsDispos.Count > 0)
            Me.btnAddAllSection.Enabled = (Me.dBindBovinsDispos.Count > 0)
            Me.btnRemoveSection.Enabled = (Me.dBindBovinsAffectes.Count > 0)
            Me.btnRemoveAllSection.Enabled = (Me.dBindBovinsAffectes.Count > 0)
        End If
    End Sub

    ''' <summary>
    ''' Serves both auto assignment (onlyRemove False) and removal from every section of the group
    ''' (True); answering No returns False before any database work.
    ''' </summary>
    Private Function AffectationAuto(ByVal onlyRemove As Boolean) As Boolean
        If Not (onlyRemove) AndAlso (GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, "Attention !", _
                                                          "L'affectation automatique va répartir automatiquement les bovins dans les sections qui conviennent et procéder à la renumérotation. Votre ancienne répartition sera par conséquent modifiée, tout comme la numérotation actuelle des bovins." & _
                                                          Environment.NewLine & _
                                                          "Voulez-vous continuer ?" _
                                                          ) = GallaTor.UI.Core.UserMessageResponse.No) Then Return False

        If (onlyRemove) AndAlso (GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, "Attention !", _
                                                    "Cette action va supprimer les bovins de toutes les sections de la race sélectionnée." & _
                                                    Environment.NewLine & _
                                                    "Voulez-vous continuer ?" _
                                                    ) = GallaTor.UI.Core.UserMessageResponse.No) Then Return False

        Dim ok As Boolean = False
        Dim evt As Evenement = Me.cmbManifestation.GiveSelectedModel(Of Evenement)
        If evt Is Nothing Then Return False

        Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)
        If rac Is Nothing Then Return False

        ' Every save here, including the renumbering, shares one transaction; any failed save
        ' jumps to Erreur, where it is rolled back.
        Using db As EdeDataWorker = EdeDataWorker.NewInstance
            Dim transID As Guid = db.BeginTransaction

            ' Création d'un dictionnaire contenant toutes les sections de la race.
            ' On sait que Id unique par section
            Dim cs As SectionCollection = SectionCollection.Load(rac, False)
            If Not (cs Is Nothing) Then
                ' Section lookup by id for an animal's CodeSection; ToDictionary throws on
                ' duplicate keys, which is why the ids must be unique.
                Dim ds As Dictionary(Of Integer, Section) = cs.ToDictionary(Function(s) s.IdSection)

                ' On commence par la suppression de toutes les sections invalides
                Dim colBovinsInvalide As BovinPresenteCollection = BovinPresenteCollection.Load(rac)
                ' In removal mode every animal loaded for the group loses its section; otherwise
                ' only those whose current section, found by CodeSection, no longer passes
                ' EstValideSection.
                If (Not (colBovinsInvalide Is Nothing)) AndAlso (colBovinsInvalide.Count > 0) Then
                    For Each bp As BovinPresente In colBovinsInvalide
                        If (onlyRemove) Then
                            bp.RetirerSection(True)
                            If Not (bp.SaveToDatabase) Then GoTo Erreur
                        Else
                            If Not (bp.EstValideSection(ds(bp.CodeSection))) Then
                                bp.RetirerSection(True)
                                If Not (bp.SaveToDatabase) Then GoTo Erreur
                            End If
                        End If
                    Next
                End If

                If Not (onlyRemove) Then

                    ' On retire tous les bovins de la Race et de l'Evènement qui ne sont pas dans une section
                    Dim colBovinsDispos As BovinPresenteCollection = BovinPresenteCollection.Load(evt, rac, TypeSelectionBovinPresente.HorsSection, Nothing)

                    If colBovinsDispos Is Nothing Then GoTo Erreur

                    ' The progress bar counts animals, not tests: with 3 animals it goes 1, 2, 3,
                    ' whatever the number of sections.
                    Me.ProgressBarInitialize(colBovinsDispos.Count)
                    Dim pg As Integer = 1

                    For Each bp As BovinPresente In colBovinsDispos
                        ' Every section is tested in load order, and the loop keeps going after a
                        ' match, calling IntegerSection and saving for each section the animal
                        ' passes.
                        For Each s As Section In cs
                            Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Affectation du bovin {0} à une section en cours ...", bp.NumeroBovinComplet)
                            Me.ProgressBarSetValue(pg)

                            If (bp.EstValideSection(s)) Then
                                bp.IntegerSection(s)
                                If Not (bp.SaveToDatabase) Then GoTo Erreur
                            End If
                        Next
                        pg += 1
                    Next

                    Me.ResetAllStatusInfo()

                    ' Passing db makes the renumbering join this transaction instead of opening
                    ' its own, and False keeps it from prompting.
                    If Not (RenumeroterGroupe(False, db)) Then GoTo Erreur

                End If

                ' Commit happens only after every save and the renumbering have succeeded.
                db.CommitTransaction(transID)

                If (onlyRemove) Then
                    GallaTor.UI.Core.UserMessage.MessageInformation("Action terminée", "Le retrait des bovins de toutes les sections relatives à la race sélectionnée s'est terminée avec succés.")
                Else
                    GallaTor.UI.Core.UserMessage.MessageInformation("Affectation automatique terminée", "L'affectation automatique des bovins correspondant à la race sélectionnée s'est terminée avec succés.")
                End If

                ok = True
            End If

' Reached both by falling through and by GoTo; ok tells them apart, and if the section collection
' was Nothing, ok stays False and the work is rolled back.
Erreur:
            If Not (ok) Then
                If (onlyRemove) Then
                    GallaTor.UI.Core.UserMessage.MessageCritical("Traitement en erreur", "Le retrait des bovins de toutes les sections relatives à la race sélectionnée ne s'est pas déroulée correctement.")
                Else
                    GallaTor.UI.Core.UserMessage.MessageCritical("Affectation automatique en erreur", "L'affectation automatique ne s'est pas déroulée correctement.")
                End If
                Me.ResetAllStatusInfo()
                db.RollbackTransaction(transID)

            End If
        End Using

        ' Reloads the lists after commit or rollback so the grids match the database.
        Me.LoadBovins()
        Return ok
    End Function

    ''' <summary>
    ''' With parentDb the caller's worker and transaction are used and left to the caller
    ''' (AutomaticTrans True); without it, a worker and transaction are created here, committed or
    ''' rolled back here, and disposed at the end.
    ''' </summary>
    Private Function RenumeroterGroupe(ByVal showMessages As Boolean, ByVal parentDb As EdeDataWorker) As Boolean
        If (showMessages) AndAlso (GallaTor.UI.Core.UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.YesNo, "Attention !", _
                                 "La renumérotation des bovins va être réalisée. La numérotation actuelle des bovins sera par conséquent modifiée." & _
                                 Environment.NewLine & _
                                 "Voulez-vous continuer ?" _
                                 ) = GallaTor.UI.Core.UserMessageResponse.No) Then Return False

        Dim ok As Boolean = False
        Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)
        If rac Is Nothing Then Return False

        Dim db As EdeDataWorker
        Dim AutomaticTrans As Boolean
        If parentDb Is Nothing Then
            db = EdeDataWorker.NewInstance
            AutomaticTrans = False
        Else
            db = parentDb
            AutomaticTrans = True
        End If

        Dim transID As Guid
        If Not (AutomaticTrans) Then transID = db.BeginTransaction

        Dim ds As SectionCollection = SectionCollection.Load(rac, False)
        If Not (ds Is Nothing) Then
            Dim nbTotalBovins As Integer = rac.NombreBovins
            Dim sFormat As String
            ' Number width follows the group's animal count: 50 gives "00", 150 gives "000" (so 7
            ' becomes "007"), and 1200 gives "0000".
            If nbTotalBovins > 999 Then
                sFormat = "0000"
            ElseIf nbTotalBovins > 99 Then
                sFormat = "000"
            Else
                sFormat = "00"
            End If
            Me.ProgressBarInitialize(nbTotalBovins)
            Dim pg As Integer = 1

            Dim col As BovinPresenteCollection
            ' Numbering runs on across sections in load order: sections holding 3 and 2 animals
            ' get 01, 02, 03, then 04, 05.
            For Each s As Section In ds
                col = BovinPresenteCollection.Load(s)
                If col Is Nothing Then
                    GoTo Erreur
                Else
                    For Each bp As BovinPresente In col
                        Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Renumérotation du bovin {0} en cours ...", bp.NumeroBovinComplet)
                        Me.ProgressBarSetValue(pg)
                        ' InvariantCulture keeps the numbers independent of the user's regional
                        ' settings.
                        bp.NumeroOrdre = pg.ToString(sFormat, Globalization.CultureInfo.InvariantCulture)

                        If Not (bp.SaveToDatabase) Then
                            GoTo Erreur
                        End If

                        pg += 1
                    Next
                End If
            Next
            ' Commits only a transaction this method opened; a parent transaction is committed by
            ' its owner.
            If Not (AutomaticTrans) Then db.CommitTransaction(transID)
            Me.ResetAllStatusInfo()
            If showMessages Then GallaTor.UI.Core.UserMessage.MessageInformation("Renumérotation terminée", "La renumérotation de {0} bovin(s) s'est terminée avec succés.", nbTotalBovins)
            ok = True
        End If

' Same shared exit as in AffectationAuto; the rollback only touches a transaction opened here.
Erreur:
        If Not (ok) Then
            If showMessages Then GallaTor.UI.Core.UserMessage.MessageCritical("Renumérotation en erreur", "La renumérotation ne s'est pas déroulée correctement.")
            Me.ResetAllStatusInfo()
            If Not (AutomaticTrans) Then db.RollbackTransaction(transID)
        End If

        ' Only a worker created here is disposed; a parent worker belongs to the caller's Using
        ' block.
        If Not (AutomaticTrans) Then db.Dispose()
        ' When called from AffectationAuto this reload runs before the caller commits, and the
        ' caller reloads again afterwards.
        Me.LoadBovins()
        Return ok
    End Function

    ''' <summary>
    ''' Assigns the current available animal to the selected section and saves it; if the save
    ''' fails, Reload discards the in-memory change and both lists stay unchanged.
    ''' </summary>
    Private Sub AjouterBovinSection()
        Dim bp As BovinPresente = CType(Me.dBindBovinsDispos.Current, BovinPresente)

        If Not (bp Is Nothing) Then
            Dim s As Section = Me.cmbSection.GiveSelectedModel(Of Section)

            If Not (s Is Nothing) Then

                ' On vérifie que le bovin est bien dans la liste des bovinsPresent
                Dim index As Integer = Me._ColDispo.FindObjectIndexByGuid(bp.ObjectId)
                If index <> -1 Then
                    bp.IntegerSection(s)
                    If Not (bp.SaveToDatabase) Then
                        bp.Reload()
                        Exit Sub
                    End If

                    ' The collections are edited directly instead of reloaded, so the bindings are
                    ' reset afterwards to refresh both grids.
                    Me._ColDispo.RemoveAt(index)
                    Me._ColAffecte.Add(bp)

                    Me.dBindBovinsDispos.ResetBindings(False)
                    Me.dBindBovinsAffectes.ResetBindings(False)
                    Me.MajAffiche()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of AjouterBovinSection; RetirerSection gets True before the catalogue is sent and
    ''' False after.
    ''' </summary>
    Private Sub RetirerBovinSection()
        Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)
        If rac Is Nothing Then Exit Sub

        Dim bp As BovinPresente = CType(Me.dBindBovinsAffectes.Current, BovinPresente)

        If Not (bp Is Nothing) Then

            ' On vérifie que le bovin est bien dans la liste des bovinsPresent
            Dim index As Integer = Me._ColAffecte.FindObjectIndexByGuid(bp.ObjectId)
            If index <> -1 Then
                bp.RetirerSection(Not (rac.CatalogueEnvoye))
                If Not (bp.SaveToDatabase) Then
                    bp.Reload()
                    Exit Sub
                End If

                Me._ColAffecte.RemoveAt(index)
                Me._ColDispo.Add(bp)

                Me.dBindBovinsDispos.ResetBindings(False)
                Me.dBindBovinsAffectes.ResetBindings(False)
                Me.MajAffiche()
            End If

        End If
    End Sub
#End Region

    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Renumbers without a prompt in its own transaction, and marks the catalogue as sent only if
    ''' that renumbering succeeded.
    ''' </summary>
    Private Sub btnEnvoyerCatalogue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnvoyerCatalogue.Click
        Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)

        If Not (rac Is Nothing) Then
            GallaTor.UI.Core.UserMessage.MessageInformation("Information", "Avant de valider l'envoi du catalogue, une dernière renumérotation va être réalisée automatiquement pour tous les animaux mis en section dans cette race.")

            If (Me.RenumeroterGroupe(False, Nothing)) Then
                rac.EnvoyerCatalogue()

                rac.SaveToDatabase()
                rac.Reload()
                Me.MajAfficheRaces()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the sent state with no renumbering, then refreshes the group buttons.
    ''' </summary>
    Private Sub btnAnnulerEnvoiCatalogue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulerEnvoiCatalogue.Click
        Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)
        If Not (rac Is Nothing) Then
            rac.AnnulerEnvoiCatalogue()
            rac.SaveToDatabase()
            rac.Reload()
            Me.MajAfficheRaces()
        End If
    End Sub

    Private Sub btnAffectationAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAffectationAuto.Click
        Me.AffectationAuto(False)
    End Sub

    Private Sub btnRenumeroter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenumeroter.Click
        Me.RenumeroterGroupe(True, Nothing)
    End Sub

    Private Sub btnAddSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSection.Click
        Me.AjouterBovinSection()
    End Sub

    ''' <summary>
    ''' Every available animal is assigned and saved one by one, then a full reload rebuilds both
    ''' lists from the database.
    ''' </summary>
    Private Sub btnAddAllSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAllSection.Click
        Dim s As Section = Me.cmbSection.GiveSelectedModel(Of Section)

        If Not (s Is Nothing) Then
            For Each bp As BovinPresente In Me._ColDispo
                bp.IntegerSection(s)
                bp.SaveToDatabase()
            Next

            Me.LoadBovins()
        End If
    End Sub

    Private Sub btnRemoveSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSection.Click
        Me.RetirerBovinSection()
    End Sub

    ''' <summary>
    ''' Takes every animal out of the selected section with the same catalogue rule as the single
    ''' removal, then reloads both lists.
    ''' </summary>
    Private Sub btnRemoveAllSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAllSection.Click
        Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)
        If rac Is Nothing Then Exit Sub

        For Each bp As BovinPresente In Me._ColAffecte
            bp.RetirerSection(Not (rac.CatalogueEnvoye))
            bp.SaveToDatabase()
        Next

        Me.LoadBovins()
    End Sub

    ''' <summary>
    ''' Runs AffectationAuto in removal mode, clearing every section of the group.
    ''' </summary>
    Private Sub btnRemoveAllSections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAllSections.Click
        Me.AffectationAuto(True)
    End Sub

    ''' <summary>
    ''' A year change reloads the event combo, whose own handler then cascades further.
    ''' </summary>
    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
        If Not (Me._IsLoading) Then
            If Me.ctlAnnee.Annee Is Nothing Then
                Me.cmbManifestation.Clear()
            Else
                Me.LoadComboManifestation(Me.ctlAnnee.Annee)
            End If

            Me.MajAffiche()
        End If
    End Sub

    ''' <summary>
    ''' An event change rebinds the event details and reloads the group combo.
    ''' </summary>
    Private Sub cmbManifestation_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbManifestation.ValueChanged
        If Not (Me._IsLoading) Then
            Dim evt As Evenement = Me.cmbManifestation.GiveSelectedModel(Of Evenement)

            If evt Is Nothing Then
                Me.cmbManifestation.Clear()
                Me.dBindManifestation.DataSource = GetType(Evenement)
            Else
                Me.dBindManifestation.DataSource = evt
                Me.LoadComboRace(evt)
            End If

            Me.MajAffiche()
        End If
    End Sub

    ''' <summary>
    ''' A group change reloads the section combo and rebinds the group details.
    ''' </summary>
    Private Sub cmbRace_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRace.ValueChanged
        If Not (Me._IsLoading) Then
            Dim rac As Groupe = Me.cmbRace.GiveSelectedModel(Of Groupe)

            If rac Is Nothing Then
                Me.cmbRace.Clear()
                Me.dBindRace.DataSource = GetType(Groupe)
            Else
                Me.LoadComboSection(rac)
                Me.dBindRace.DataSource = rac
            End If

            Me.MajAffiche()
        End If
    End Sub

    ''' <summary>
    ''' The only change handler that loads the animal lists.
    ''' </summary>
    Private Sub cmbSection_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSection.ValueChanged
        If Not (Me._IsLoading) Then
            Dim s As Section = Me.cmbSection.GiveSelectedModel(Of Section)

            If s Is Nothing Then
                Me.dBindSection.DataSource = GetType(Section)
            Else
                Me.dBindSection.DataSource = s
            End If

            LoadBovins()
        End If
    End Sub

    ''' <summary>
    ''' Shared by both grids: cells for age, category and sex are shown red when the animal fails
    ''' that criterion of the selected section. The assigned grid's column index is shifted by one,
    ''' so its ColumnIndex 2 maps to case 1, the age check, while the available grid uses the index
    ''' as is.
    ''' </summary>
    Private Sub dGrids_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGridDispo.CellFormatting, dGridAffecte.CellFormatting
        Dim sec As Section = Me.cmbSection.GiveSelectedModel(Of Section)

        If Not (sec Is Nothing) Then
            Dim bp As BovinPresente
            Dim col As Integer

            If sender Is Me.dGridAffecte Then
                col = e.ColumnIndex - 1
                bp = Me._ColAffecte(e.RowIndex)
            Else
                col = e.ColumnIndex
                bp = Me._ColDispo(e.RowIndex)
            End If

            If Not (bp Is Nothing) Then
                ' Bright red for the selected cell and a muted red for the normal background.
                Dim colErreur As Color = Color.FromArgb(255, 0, 0)
                Dim backErreur As Color = Color.FromArgb(200, 100, 100)

                Select Case col
                    Case 1 'Age
                        If Not (bp.EstValideSectionAge(sec)) Then
                            e.CellStyle.SelectionBackColor = colErreur
                            e.CellStyle.BackColor = backErreur
                        End If
                    Case 2 'Catégorie
                        If Not (bp.EstValideSectionCategorie(sec)) Then
                            e.CellStyle.SelectionBackColor = colErreur
                            e.CellStyle.BackColor = backErreur
                        End If
                    Case 3 'Sexe
                        If Not (bp.EstValideSectionSexe(sec)) Then
                            e.CellStyle.SelectionBackColor = colErreur
                            e.CellStyle.BackColor = backErreur
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click on the available grid adds the current animal, like the add button.
    ''' </summary>
    Private Sub dGridDispo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridDispo.DoubleClick
        Me.AjouterBovinSection()
    End Sub

    ''' <summary>
    ''' Double-click on the assigned grid removes the current animal, like the remove button.
    ''' </summary>
    Private Sub dGridAffecte_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridAffecte.DoubleClick
        Me.RetirerBovinSection()
    End Sub

End Class
