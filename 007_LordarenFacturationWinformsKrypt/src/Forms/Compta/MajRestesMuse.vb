' Matches a MUSE remainder file against the invoice titles of one ledger, or of a regional group
' of ledgers, lets the user tick which of the resulting title actions to apply, then saves them
' and mails a recap. ConfronterFichiers builds a dictionary of titles keyed by the ledger's
' lettering property, merges each file remainder into its title, stops on tier mismatches or a low
' match rate, and publishes the titles whose DeterminerAction is not RienFaire into
' _ColTitresToWork, which the grid binds to. OnCompteElements keeps the status count and the
' validate button in step with the ticks. ValiderMajTitres applies and saves each ticked title
' inside a data-worker transaction, builds per-tier HTML tables of paid and unpaid invoices, mails
' them with the file attached, stamps the last sync and commits. Reset clears the list and unlocks
' the file and ledger inputs that ConfronterFichiers locks.
Imports Lordaren.Facturation.Constantes
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.ComptaMuse.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.Progs.Objets.Security
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports GallaTor.UI.Core
Imports GallaTor.Extensions

Namespace Forms.Compta
Public NotInheritable Class MajRestesMuse
    Inherits BaseForm

#Region " Variables privées "
    ''' <summary>
    ''' Titles shown in the grid and worked on; Nothing until the first Reset or comparison, a case
    ''' OnCompteElements treats as an empty list. ValiderMajTitres replaces it with a new collection
    ''' holding only the unticked titles.
    ''' </summary>
    Private _ColTitresToWork As TitreMuseCollection
#End Region

#Region " Constructeur "
    Public Sub New()
        Me.InitializeComponent()
    End Sub
#End Region

#Region " Evènements Form "
    ''' <summary>
    ''' Runs the count once at load so the status bar shows zero and the validate button starts
    ''' disabled before any comparison.
    ''' </summary>
    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CompteElements()
    End Sub
#End Region

#Region " Evènements de contrôles "
    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    Private Sub btnConfronter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfronter.Click
        Me.ConfronterFichiers()
    End Sub

    Private Sub btnValiderMajTitres_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnValiderMajTitres.Click
        Me.ValiderMajTitres()
    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        Me.Reset()
    End Sub

    ''' <summary>
    ''' List-changed notifications are switched off while every title is ticked so the grid does not
    ''' redraw item by item; one Refresh then repaints it and the count is redone.
    ''' </summary>
    Private Sub MultiSel_Liste_SelectAll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectAll
        Me.CursorSetHourglass()
        _ColTitresToWork.RaiseListChangedEvents = False
        _ColTitresToWork.SelectAll()
        _ColTitresToWork.RaiseListChangedEvents = True
        Me.dGridTiers.Refresh()
        Me.CompteElements()
        Me.CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' Mirror of the select-all handler, clearing every tick under the same suppressed
    ''' notifications.
    ''' </summary>
    Private Sub MultiSel_Liste_SelectNone(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectNone
        Me.CursorSetHourglass()
        _ColTitresToWork.RaiseListChangedEvents = False
        _ColTitresToWork.SelectNone()
        _ColTitresToWork.RaiseListChangedEvents = True
        Me.dGridTiers.Refresh()
        Me.CompteElements()
        Me.CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' A checkbox cell normally keeps its new value in the editor until the cell is left;
    ''' committing as soon as it turns dirty pushes the tick into the bound title at once, so the
    ''' count and the validate button follow each click. ResetCurrentItem then refreshes the row
    ''' from the title.
    ''' </summary>
    Private Sub dGridTiers_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridTiers.CurrentCellDirtyStateChanged
        If TypeOf DirectCast(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is System.Windows.Forms.DataGridViewCheckBoxCell Then
            Me.dGridTiers.CommitEdit(System.Windows.Forms.DataGridViewDataErrorContexts.Commit)
            Me.CompteElements()
            Me.dBindTitres.ResetCurrentItem()
        End If
    End Sub
#End Region

#Region " Surcharges de méthodes "
    ''' <summary>
    ''' The validate button is enabled only when at least one title is ticked; with no collection or
    ''' an empty one both figures show 0. Example: 12 titles with 3 ticked shows 12 and 3 and
    ''' enables the button; unticking all three disables it again.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
        MyBase.OnCompteElements(e)
        Dim NbSel As Integer
        Dim NbTitresTrt As Integer

        If _ColTitresToWork Is Nothing OrElse _ColTitresToWork.Count = 0 Then
            Me.StatusSetInfo(FormIcons.Information, "Nb titres à traiter : {0}  -  Nb tiers sélect. : {1}", 0, 0)
            Me.btnValiderMajTitres.Enabled = False
        Else
            NbTitresTrt = _ColTitresToWork.Count
            NbSel = _ColTitresToWork.NombreTotalSelectionne
            Me.StatusSetInfo(FormIcons.Information, "Nb titres à traiter : {0}  -  Nb tiers sélect. : {1}", NbTitresTrt, NbSel)
            Me.btnValiderMajTitres.Enabled = (NbSel > 0)
        End If

        ' Read from the binding source, which holds the bound collection, or no rows while its
        ' DataSource is only the TitreMuse type.
        Me.MultiSel_Liste.LinkedElementsCount = Me.dBindTitres.Count
    End Sub
#End Region

#Region " Méthodes privées "

    ''' <summary>
    ''' Giving the binding source the TitreMuse type instead of a list keeps the grid columns while
    ''' showing no rows. This is the only place that unlocks the file and ledger inputs, which
    ''' ConfronterFichiers locks at the start of each run.
    ''' </summary>
    Private Sub Reset()
        _ColTitresToWork = TitreMuseCollection.NewInstance
        Me.dBindTitres.DataSource = GetType(TitreMuse)
        Me.ctlFichierMuse.TextEnabled = True
        Me.ctlComptabilite.ListeEnabled = True
        Me.CompteElements()
    End Sub

    ''' <summary>
    ''' Nothing happens unless a file that exists on disk and a ledger are both chosen. The steps
    ''' run in a fixed order: read the file, empty the remainder table, load titles into db, match
    ''' each remainder, check the match rate, add titles reached through invoices, then keep only
    ''' titles that need an action. Each security stop returns before the grid receives any titles.
    ''' </summary>
    Private Sub ConfronterFichiers()
        Dim Musefile As ResteMuseCollection
        Dim col As TitreMuseCollection
        Dim db As Dictionary(Of String, TitreMuse)
        Dim SingleCol As TitreMuseCollection
        Dim Key As String
        Dim ProbMultiTiers As Boolean
        Dim ProbMultiTiersCaia As Boolean
        Dim NumeroRestesMauvaiseComptaDetecte As Boolean
        Dim DicoEngineMuse As FacturePaiementMuseCollection

        ProbMultiTiers = False
        ProbMultiTiersCaia = False

        If Me.ctlFichierMuse.Fichier IsNot Nothing AndAlso Me.ctlFichierMuse.Fichier.Exists AndAlso _
            Me.ctlComptabilite.Comptabilite IsNot Nothing Then
            ' The chosen ledger decides both the lettering property used as dictionary key
            ' everywhere below and the property shown in the title-number column. CAR and CAI
            ' switch on the regional modes; any other code works on its own ledger alone, keyed by
            ' Lettrage.
            Select Case Me.ctlComptabilite.Comptabilite.IdComptabilite
                Case "CAR"
                    ProbMultiTiers = True
                    ProbMultiTiersCaia = False
                    Me.colLibelleNumeroTitre.DataPropertyName = "LettrageCARA"
                Case "CAI"
                    ProbMultiTiers = False
                    ProbMultiTiersCaia = True
                    Me.colLibelleNumeroTitre.DataPropertyName = "LettrageCAIA"
                Case Else
                    ProbMultiTiers = False
                    ProbMultiTiersCaia = False
                    Me.colLibelleNumeroTitre.DataPropertyName = "Lettrage"
            End Select

            ' Old results are cleared and the inputs locked before loading, so the file and ledger
            ' cannot change mid-run; they stay locked until Reset.
            _ColTitresToWork = TitreMuseCollection.NewInstance
            Me.dBindTitres.DataSource = GetType(TitreMuse)
            Me.CursorSetHourglass()
            Me.ctlFichierMuse.TextEnabled = False
            Me.ctlComptabilite.ListeEnabled = False

            Musefile = ResteMuseCollection.NewInstance

            ' Chargement du fichier dans une Collection
            For Each lir As ResteMuseImport In ResteMuseImportCollection.Load(Me.ctlFichierMuse.Fichier, AddressOf Me.HandleBaseFormEvents)
                Me.CursorSetHourglass()
                Dim NewReste As New ResteMuse(lir)
                NewReste.DeterminerTitre()
                Musefile.Add(NewReste)
            Next

            'Traitement des restes d'anciens exercices (non traités par MUSE)
            Using dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance
                ' The truncation runs on its own data worker, outside any transaction and before
                ' any check, so the table is already empty even when the run is later blocked.
                dw.ExecuteNonQuery(CommandType.Text, "TRUNCATE TABLE dbo.FAC_MUSE_RESTE;")
            End Using

            Key = String.Empty

            SingleCol = TitreMuseCollection.NewInstance
            ' In CAR mode the titles of CAB, CAH, CRA and CAR are gathered into one collection;
            ' CAI mode loads the same four plus CAI. Keys then come from LettrageCARA or
            ' LettrageCAIA, so one lettering can be matched across all ledgers of the group.
            If ProbMultiTiers Then
                col = SingleCol
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CAB"), True, GallaTor.Objets.Core.TriState.True))
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CAH"), True, GallaTor.Objets.Core.TriState.True))
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CRA"), True, GallaTor.Objets.Core.TriState.True))
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CAR"), True, GallaTor.Objets.Core.TriState.True))
            ElseIf ProbMultiTiersCaia Then
                col = SingleCol
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CAB"), True, GallaTor.Objets.Core.TriState.True))
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CAH"), True, GallaTor.Objets.Core.TriState.True))
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CRA"), True, GallaTor.Objets.Core.TriState.True))
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CAR"), True, GallaTor.Objets.Core.TriState.True))
                col.AddRange(TitreMuseCollection.Load(Comptabilite.GetComptabilite("CAI"), True, GallaTor.Objets.Core.TriState.True))
            Else
                col = TitreMuseCollection.Load(Me.ctlComptabilite.Comptabilite, True, GallaTor.Objets.Core.TriState.True)
            End If

            db = New Dictionary(Of String, TitreMuse)
            For Each tmu As TitreMuse In col
                Me.CursorSetHourglass()

                ' Only titles in SynchroOk state that are not recent go into the dictionary.
                ' Dictionary.Add throws ArgumentException if two such titles yield the same key.
                If tmu.IndicateurSynchroMuse = IndicateurSynchroTitreMuse.SynchroOk AndAlso Not tmu.TitreRecent Then
                    tmu.NettoyerRestes()

                    If ProbMultiTiers Then
                        Key = tmu.LettrageCARA
                    ElseIf ProbMultiTiersCaia Then
                        Key = tmu.LettrageCAIA
                    Else
                        Key = tmu.Lettrage
                    End If
                    db.Add(Key, tmu)
                End If
            Next

            ' Counts remainders actually merged into a title; the match-rate check after the loop
            ' divides it by the number of file lines.
            Dim NbRestesIntegres As Integer
            NbRestesIntegres = 0
            NumeroRestesMauvaiseComptaDetecte = False
            For Each rmu As ResteMuse In Musefile
                ' A remainder whose lettering is not yet in db is looked up directly with
                ' TitreMuse.Load; remainders with no ledger, no matching title or a recent title
                ' are skipped and not counted. A title found this way is cleaned and added under
                ' the key its own lettering property gives for the selected ledger.
                If Not db.ContainsKey(rmu.MuseLettrage) Then
                    ' On peut avoir des restes de reliquats de factures envoyées jusqu'à l'exercice N qui feront référence à des titres de N-1 qui sont eux
                    ' synchronisés dans les exercices en cours N. On récupere donc ces titres à la volée par anticipation.
                    If rmu.Comptabilite Is Nothing Then
                        Continue For
                    End If
                    'prend en compte les restes de N pour les titres de N-1
                    Dim LookupTitre As TitreMuse = TitreMuse.Load(rmu)
                    If LookupTitre Is Nothing OrElse LookupTitre.TitreRecent Then
                        ' on filtre sur les titres de N (ex de titres 52 de 2014 traités en 2015)
                        Continue For
                    Else
                        Select Case Me.ctlComptabilite.Comptabilite.IdComptabilite
                            Case "CAR"
                                Key = LookupTitre.LettrageCARA
                            Case "CAI"
                                Key = LookupTitre.LettrageCAIA
                            Case Else
                                Key = LookupTitre.Lettrage
                        End Select
                    End If
                    LookupTitre.NettoyerRestes()
                    db.Add(Key, LookupTitre)
                End If

                ' Either a differing tier nature or a differing tier code makes a mismatch; Or
                ' evaluates both comparisons.
                If db.Item(rmu.MuseLettrage).NatureTiers <> rmu.MuseNatureTiers Or _
                    db.Item(rmu.MuseLettrage).CodeTiers <> rmu.MuseCodeTiers Then
                    ' On détecte sur les codes CRA, ou CAH un problèmes de correspondance entre les tiers de deux titres
                    ' de même lettrage. Il y a de fortes chances de le constater lorsque les liquidations s'éffectuent soit au siège
                    ' directement sur la CAB soit encore sur les sous-annexes. Le lettrage des titres 900X 1101 etc peut etre impacté
                    ' par ces liquidations car les comptables traitent tout sur un seul et même fichier MUSE puisé du site central.
                    ' Ces problèmes de numérotation sont éludés dès lors que l'on traite pour l'ensemble des Chambres par Région.
                    Dim DoublonTiers As TitreMuse = db.Item(rmu.MuseLettrage)
                    ' For the four regional codes the title takes its tiers from the remainder and
                    ' is saved, then falls through to integration like any match; any other code
                    ' goes to the user-dependent handling below.
                    If rmu.CodeComptabilite = "CRA" Or rmu.CodeComptabilite = "CAB" Or _
                        rmu.CodeComptabilite = "CAH" Or rmu.CodeComptabilite = "CAR" Then
                        ' Dans le cas où nous traitons un problème sur un code comptable déjà traité au niveau régional,
                        ' il y a peut-être un problème de synchro. On remplace le titre par le reste et on l'affiche en xls pour signalement futur.
                        DoublonTiers.MajTiersFromReste(rmu)
                        DoublonTiers.SaveToDatabase()
                    Else
                        ' For IsVelbeTro users the title is flagged for resynchronisation and
                        ' saved, and this reste is skipped. The loop carries on so every mismatch
                        ' gets flagged, and the run is then blocked after the loop.
                        If Me.CurrentUser.IsVelbeTro Then
                            UserMessage.MessageWarning("AVERTISSEMENT DE SECURITE !", "Un reste ({5}) a été détécté avec un tiers ({1}/{2}) différent que le titre ({3}/{4}) de même lettrage issu de la comptabilité <{0}>." & _
                           System.Environment.NewLine & "Le traitement va redemander un synchronisation de ce titre." & _
                           System.Environment.NewLine & "Effectuez le traitement après avoir relancé une synchronisation avec MUSE.", _
                           Me.ctlComptabilite.Comptabilite.Libelle, rmu.MuseNatureTiers, rmu.MuseCodeTiers, DoublonTiers.NatureTiers, DoublonTiers.CodeTiers, rmu.MuseLettrage)
                            db.Item(rmu.MuseLettrage).ReinitSynchroMuse()
                            db.Item(rmu.MuseLettrage).SaveToDatabase()
                            NumeroRestesMauvaiseComptaDetecte = True
                            Continue For
                        Else
                            ' Any other user is stopped on the first mismatch: Reset empties the
                            ' list and unlocks the inputs, and nothing is integrated.
                            UserMessage.MessageCritical("BLOCAGE DE SECURITE !", "Un reste ({5}) a été détécté avec un tiers ({1}/{2}) différent que le titre ({3}/{4}) de même lettrage issu de la comptabilité <{0}>." & _
                            System.Environment.NewLine & "Le traitement est annulé par sécurité car vous êtes sans doutes sur la mauvaise comptabilité." & _
                            System.Environment.NewLine & "Effectuez le traitement en modifiant la comptabilité.", _
                            Me.ctlComptabilite.Comptabilite.Libelle, rmu.MuseNatureTiers, rmu.MuseCodeTiers, DoublonTiers.NatureTiers, DoublonTiers.CodeTiers, rmu.MuseLettrage)
                            Me.Reset()
                            Me.CursorSetDefaut()
                            Me.CompteElements()
                            Exit Sub
                        End If
                    End If
                End If
                ' Every remainder reaching this point, whether matched directly, looked up, or
                ' after a regional tier update, is merged into its title and counted.
                db.Item(rmu.MuseLettrage).IntegrerReste(rmu)
                NbRestesIntegres += 1
            Next

            ' Reached only by the IsVelbeTro path above. Unlike the other stops, this exit does not
            ' call Reset, so the file and ledger inputs stay locked and the list stays empty.
            If NumeroRestesMauvaiseComptaDetecte Then
                UserMessage.MessageCritical("BLOCAGE DE SECURITE !", "Effectuez une resynchronisation MUSE avant de relancer ce traitement.")
                Me.CursorSetDefaut()
                Me.CompteElements()
                Exit Sub
            End If

            ' Test de détection si peu de restes correspondent à des titres
            If (NbRestesIntegres / Musefile.Count) <= 0.1 Then
                ' The / operator yields a Double: 5 integrated out of 60 lines gives 0.083 and
                ' stops, 7 out of 60 gives 0.117 and goes on. With an empty file 0/0 is NaN, the
                ' comparison is false and the run continues. IsVelbeTro users may answer Yes to
                ' carry on; anyone else is blocked and the form reset.
                If Me.CurrentUser.IsVelbeTro Then
                    If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "ATTENTION !", "Un faible nombre de reste a pû être intégré à un titre issus de la comptabilité <{0}>." & _
                       System.Environment.NewLine & "Le traitement est stoppé par sécurité car vous êtes sans doutes sur la mauvaise comptabilité." & _
                       System.Environment.NewLine & "Voulez-vous quand même poursuivre le traitement ?", Me.ctlComptabilite.Comptabilite.Libelle) <> UserMessageResponse.Yes Then
                        Me.Reset()
                        Me.CursorSetDefaut()
                        Me.CompteElements()
                        Exit Sub
                    End If
                Else
                    UserMessage.MessageCritical("BLOCAGE DE SECURITE !", "Un faible nombre de reste a pû être intégré à un titre issus de la comptabilité <{0}>." & _
                     System.Environment.NewLine & "Le traitement est annulé par sécurité car vous êtes sans doutes sur la mauvaise comptabilité." & _
                     System.Environment.NewLine & "Effectuez le traitement en modifiant la comptabilité.", Me.ctlComptabilite.Comptabilite.Libelle)
                    Me.Reset()
                    Me.CursorSetDefaut()
                    Me.CompteElements()
                    Exit Sub
                End If
            End If

            ' Chargement des éléments MUSE à partir de la base de données.
            DicoEngineMuse = FacturePaiementMuseCollection.NewInstance
            ' Invoice payment data comes from the same ledger set as the titles above; in
            ' single-ledger mode the loaded collection replaces the empty instance.
            If ProbMultiTiers Then
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CAB"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CAH"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CRA"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CAR"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
            ElseIf ProbMultiTiersCaia Then
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CAB"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CAH"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CRA"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CAR"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
                DicoEngineMuse.AddRange(FacturePaiementMuseCollection.LoadTitres(Comptabilite.GetComptabilite("CAI"), GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents))
            Else
                DicoEngineMuse = FacturePaiementMuseCollection.LoadTitres(Me.ctlComptabilite.Comptabilite, GallaTor.Objets.Core.TriState.False, AddressOf Me.HandleBaseFormEvents)
            End If

            ' A non-recent invoice whose title is not yet in db brings that title in; several
            ' invoices of one title add it once, since later ones find the key. Such titles have
            ' no remainder in the file but still go through DeterminerAction below.
            For Each musdat As FacturePaiementMuse In DicoEngineMuse
                Me.CursorSetHourglass()
                ' On exclut les titres récents de la sélection car ils ne seront pas présents dans les fichiers restes.
                If Not musdat.TitreMuseEstRecent Then
                    If ProbMultiTiers Then
                        Key = musdat.TitreMuseLettrageCara
                    ElseIf ProbMultiTiersCaia Then
                        Key = musdat.TitreMuseLettrageCaia
                    Else
                        Key = musdat.TitreMuseLettrage
                    End If

                    If Not db.ContainsKey(Key) Then
                        ' Cas des titres 52 ou 150 non traités par l'inter
                        Dim NewTitreMuse As TitreMuse = musdat.TitreMuse
                        NewTitreMuse.NettoyerRestes()
                        db.Add(Key, NewTitreMuse)
                    End If
                End If
            Next

            ' After DeterminerAction each title's CodeAction is read; titles left at RienFaire are
            ' dropped, so the grid lists only titles whose state would change.
            Dim colAction As TitreMuseCollection = TitreMuseCollection.NewInstance
            ' On lance une détermination d'action sur les titres traités en utilisant les codes Factures listées non ouf les factures !..
            For Each TitreDb As TitreMuse In db.Values
                TitreDb.DeterminerAction()
                If TitreDb.CodeAction <> ActionTitreMuse.RienFaire Then
                    colAction.Add(TitreDb)
                End If
            Next

            ' Création de la collection avec le filtrage par lettre sur les titres à traiter/analyser.
            If ProbMultiTiers Then
                ' The list is sorted by the same lettering property used for the keys and bound to
                ' the title-number column.
                Me._ColTitresToWork = TitreMuseCollection.NewInstance(From lcll As TitreMuse In colAction Order By lcll.LettrageCARA)
            ElseIf ProbMultiTiersCaia Then
                Me._ColTitresToWork = TitreMuseCollection.NewInstance(From lcll As TitreMuse In colAction Order By lcll.LettrageCAIA)
            Else
                Me._ColTitresToWork = TitreMuseCollection.NewInstance(From lcll As TitreMuse In colAction Order By lcll.Lettrage)
            End If

            Me.CursorSetHourglass()
            ' Binding the collection only here leaves the grid empty on every early exit above.
            Me.dBindTitres.DataSource = _ColTitresToWork

            Me.CursorSetDefaut()
            Me.CompteElements()
        End If
    End Sub

    ''' <summary>
    ''' Row style in the recap mail: Paye green, Impaye red, Ignore blue, as applied in
    ''' BuildHTMLRow.
    ''' </summary>
    Private Enum HtmlRowStyle
        Paye
        Impaye
        Ignore
    End Enum

    ''' <summary>
    ''' Runs only when at least one title is ticked. Each ticked title's action is applied and
    ''' saved; only when both return True are its invoices sorted into per-tier HTML rows. The mail
    ''' is sent before the transaction commits: an SmtpException rolls it back and leaves without
    ''' stamping the sync date.
    ''' </summary>
    Private Sub ValiderMajTitres()
        If _ColTitresToWork IsNot Nothing AndAlso _ColTitresToWork.SelectedItems.Count <> 0 Then
            Me.CursorSetHourglass()
            Me.StatusSetInfo(FormIcons.Processing, "Validation des mises à jour de titres ...")
            Me.ProgressBarInitialize(_ColTitresToWork.SelectedItems.Count)

            Dim NbTitresMAJ As Integer
            NbTitresMAJ = 0
            Dim NbFacturesPayees As Integer
            NbFacturesPayees = 0
            Dim NbFacturesImpayees As Integer
            NbFacturesImpayees = 0

            ' Keyed by full tier number; each value is the concatenated HTML rows of that tier, so
            ' a tier's invoices sit together once the keys are sorted for the mail.
            Dim LignesPayeParTiers As New Dictionary(Of String, String)
            Dim LignesImpayeParTiers As New Dictionary(Of String, String)

            Using dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance
                Dim tTrans As Guid = dw.BeginTransaction

                For Each TitrMuse As Facturation.Objets.TitreMuse In _ColTitresToWork.SelectedItems
                    NbTitresMAJ += 1
                    Me.StatusSetInfo(FormIcons.Processing, "Validation du titre {0} en cours ...", TitrMuse.Lettrage)
                    Me.ProgressBarSetValue(NbTitresMAJ)
                    ' A title whose action or save returns False still counts in NbTitresMAJ and
                    ' moves the progress bar, but adds no rows.
                    If TitrMuse.AppliquerAction Then
                        'Enregistrement de l'action de mise à jour uniquement sur MUSE
                        If TitrMuse.SaveToDatabase Then
                            For Each FacturePaye As FacturePaiementMuse In TitrMuse.Factures
                                ' CodeAction is tested per invoice, so all invoices of a title
                                ' land in the same table; titles with any other action add rows to
                                ' neither table.
                                If TitrMuse.CodeAction = ActionTitreMuse.MettrePaye Then
                                    NbFacturesPayees += 1
                                    If LignesPayeParTiers.ContainsKey(FacturePaye.NumeroTiersComplet) Then
                                        LignesPayeParTiers(FacturePaye.NumeroTiersComplet) &= BuildHTMLRow(TitrMuse, FacturePaye, HtmlRowStyle.Paye)
                                    Else
                                        LignesPayeParTiers.Add(FacturePaye.NumeroTiersComplet, BuildHTMLRow(TitrMuse, FacturePaye, HtmlRowStyle.Paye))
                                    End If
                                ElseIf TitrMuse.CodeAction = ActionTitreMuse.MettreImpaye Or TitrMuse.CodeAction = ActionTitreMuse.MajEtatRecouvrement Then
                                    Dim StyleARetenir As HtmlRowStyle
                                    ' For an ATM organisme on a title with several invoices the
                                    ' row still goes in the unpaid table, styled Ignore, but is
                                    ' not counted as unpaid. And evaluates both operands.
                                    If FacturePaye.Organisme.EstAtm And TitrMuse.HasMultipleFactures Then
                                        StyleARetenir = HtmlRowStyle.Ignore
                                    Else
                                        NbFacturesImpayees += 1
                                        StyleARetenir = HtmlRowStyle.Impaye
                                    End If
                                    If LignesImpayeParTiers.ContainsKey(FacturePaye.NumeroTiersComplet) Then
                                        LignesImpayeParTiers(FacturePaye.NumeroTiersComplet) &= BuildHTMLRow(TitrMuse, FacturePaye, StyleARetenir)
                                    Else
                                        LignesImpayeParTiers.Add(FacturePaye.NumeroTiersComplet, BuildHTMLRow(TitrMuse, FacturePaye, StyleARetenir))
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

                ' Retrait des titres traités de la collection en cours. Les titres traités sont ceux sans modif flaguée Selected.
                Me.dBindTitres.DataSource = GetType(TitreMuse)
                ' The grid is detached first so it is not bound while the collection is rebuilt;
                ' the new collection keeps only unticked titles, so every ticked title leaves the
                ' list whatever the result of its action or save.
                _ColTitresToWork = TitreMuseCollection.NewInstance(From tmu As TitreMuse In _ColTitresToWork Where Not tmu.Selected)
                Me.dBindTitres.DataSource = _ColTitresToWork

                ' Constitution des templates HTML pour les envois de mail récapitulatifs.
                Dim User As LordarenUser = DirectCast(Me.CurrentUser, LordarenUser)
                Dim LignesMailContentMessagesTitresPayes As New Text.StringBuilder
                Dim LignesMailContentMessagesTitresImpayes As New Text.StringBuilder
                ' Both tables share the same ten-column header; BuildHTMLRow fills exactly these
                ' columns in this order, with the IPG flag second.
                LignesMailContentMessagesTitresPayes.Append("<TABLE border=""1""><TR><TD>Action</TD><TD>Flagué<BR>IPG</TD><TD>N° titre</TD><TD>N° Tiers</TD>" & _
                                                          "<TD>Nom Tiers</TD><TD>Libelle</TD><TD>Total TTC</TD><TD>Reste à payer</TD><TD>Dt. Relance</TD><TD>Type relance</TD></TR>")
                LignesMailContentMessagesTitresImpayes.Append("<TABLE border=""1""><TR><TD>Action</TD><TD>Flagué<BR>IPG</TD><TD>N° titre</TD><TD>N° Tiers</TD>" & _
                                                            "<TD>Nom Tiers</TD><TD>Libelle</TD><TD>Total TTC</TD><TD>Reste à payer</TD><TD>Dt. Relance</TD><TD>Type relance</TD></TR>")
                ' Tier groups are appended in ascending key order.
                For Each cleel As KeyValuePair(Of String, String) In From lcle As KeyValuePair(Of String, String) In LignesPayeParTiers Order By lcle.Key
                    LignesMailContentMessagesTitresPayes.Append(cleel.Value)
                Next
                LignesMailContentMessagesTitresPayes.Append("</TABLE>")
                For Each cleel As KeyValuePair(Of String, String) In From lcle As KeyValuePair(Of String, String) In LignesImpayeParTiers Order By lcle.Key
                    LignesMailContentMessagesTitresImpayes.Append(cleel.Value)
                Next
                LignesMailContentMessagesTitresImpayes.Append("</TABLE>")

                ' Envois du mail récapitulatif.
                Dim DestinataireMail As String = RefParamDivers.GetTexteParam("MAJ_RESTE_MAIL_DEST")
                Dim DestinataireReel As String
                ' In test mode the mail goes to the execution context's designer address instead
                ' of the configured MAJ_RESTE_MAIL_DEST recipient; the final message shows
                ' whichever address was used.
                If GallaTor.Config.ApplicationContext.ModeTest Then
                    DestinataireReel = User.ContexteExecution.MailConcepteur
                Else
                    DestinataireReel = DestinataireMail
                End If

                ' Counts are formatted with N0 in the invariant culture; NbTitresMAJ counts every
                ' ticked title, including ones whose action or save returned False.
                Dim msgtext As String = "L'utilisateur '" & User.NomPrenom & "' vient de passer avec succès une mise à jour de l'état des restes MUSE." & _
                        "<BR/>" & "Comptabilité traitée : " & Me.ctlComptabilite.Comptabilite.Libelle & "<BR/>" & _
                        GallaTor.Extensions.StringExtensions.ToFormatInvariant("Nb. titres sélectionnés : {0:N0}", NbTitresMAJ) & "<BR/>" & _
                        GallaTor.Extensions.StringExtensions.ToFormatInvariant("Nb. factures constatées payés : {0:N0}", NbFacturesPayees) & "<BR/>" & _
                        GallaTor.Extensions.StringExtensions.ToFormatInvariant("Nb. factures constatées impayés : {0:N0}", NbFacturesImpayees) & "<BR/>" & _
                        "<BR/>" & "<BR/>" & "Détail des pièces soldées :" & "<BR/>" & LignesMailContentMessagesTitresPayes.ToString & "<BR/>" & "<BR/>" & _
                        "Détail des pièces restant impayées :" & "<BR/>" & LignesMailContentMessagesTitresImpayes.ToString

                ' The chosen MUSE file is attached; the Using blocks dispose the message and the
                ' attachment, closing the file stream, whether or not sending succeeds.
                Using MailMessage As New System.Net.Mail.MailMessage("automate@services.example", DestinataireReel, "Information de mise à jour de l'état des restes.", "<HTML><BODY>" & msgtext & "</BODY></HTML>"), _
                    MailAttch As New System.Net.Mail.Attachment(Me.ctlFichierMuse.Fichier.FullName)

                    MailMessage.IsBodyHtml = True
                    MailMessage.Attachments.Add(MailAttch)

                    ' Only SmtpException is caught: it is shown, the transaction rolled back and
                    ' the form status restored. Other exceptions leave this method unhandled.
                    Try
                        Using client As System.Net.Mail.SmtpClient = User.ContexteExecution.GetSmtpClient
                            client.Send(MailMessage)
                        End Using
                    Catch ex As System.Net.Mail.SmtpException
                        UserMessage.MessageException(ex)
                        dw.RollbackTransaction(tTrans)
                        Me.ProgressBarReset()
                        Me.StatusClearInfo()
                        Me.CursorSetDefaut()
                        Me.CompteElements()
                        Exit Sub
                    End Try
                End Using

                ' Validation de la mise à jour de l'état des syncros de la comptabilité.
                Dim comm As Comptabilite = Me.ctlComptabilite.Comptabilite
                Dim srv As String = "MUSE"
                Dim dat As DateTime = DateTime.Now
                Dim usr As String = User.NomUtilisateur
                If Not String.IsNullOrEmpty(comm.Groupe) Then
                    For Each k As Comptabilite In ComptabiliteCollection.Load(comm.Groupe)
                        k.SetLastSync(srv, dat, usr)
                    Next
                Else
                    comm.SetLastSync(srv, dat, usr)
                End If

                ' Commit comes last, once the mail has gone out and the sync stamps are written.
                dw.CommitTransaction(tTrans)

                UserMessage.MessageInformation("MISE A JOUR TERMINEE", "La mise à jour de l'état des restes s'est faite correctement." & System.Environment.NewLine & "Un email d'information a été envoyé à l'adresse <" & DestinataireReel & "> pour signaler le traitement.")

                Me.ProgressBarReset()
                Me.StatusClearInfo()
                Me.CursorSetDefaut()
                Me.CompteElements()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The style fixes the colour of the action cell. Placeholders 0 to 8 fill the data columns and
    ''' {9} the IPG flag in the second column, while {10} is inserted inside that cell's TD tag as
    ''' an attribute. Any value outside the three styles throws InvalidOperationException.
    ''' </summary>
    Private Shared Function BuildHTMLRow(ti As Facturation.Objets.TitreMuse, fa As Facturation.Objets.Facture, style As HtmlRowStyle) As String
        Dim ColorEnteteA As String
        Dim ColorEnteteB As String
        Dim AtmFlag As String
        Dim CssStylePasseportAlerte As String
        Dim ActionTitre As String
        Select Case style
            Case HtmlRowStyle.Paye
                ColorEnteteB = "<TR><TD style=""color:#009900;"">{0}</TD><TD {10}>{9}</TD><TD>{1}</TD><TD>{2}</TD><TD>{3}</TD><TD>{4}</TD>" & _
                            "<TD>{5:C2}</TD><TD>{6:C2}</TD><TD>{7:d}</TD><TD>{8}</TD></TR>"
            Case HtmlRowStyle.Impaye
                ColorEnteteB = "<TR><TD style=""color:#990000;"">{0}</TD><TD {10}>{9}</TD><TD>{1}</TD><TD>{2}</TD><TD>{3}</TD><TD>{4}</TD>" & _
                            "<TD>{5:C2}</TD><TD>{6:C2}</TD><TD>{7:d}</TD><TD>{8}</TD></TR>"
            Case HtmlRowStyle.Ignore
                ColorEnteteB = "<TR><TD style=""color:#000099;"">{0}</TD><TD {10}>{9}</TD><TD>{1}</TD><TD>{2}</TD><TD>{3}</TD><TD>{4}</TD>" & _
                           "<TD>{5:C2}</TD><TD>{6:C2}</TD><TD>{7:d}</TD><TD>{8}</TD></TR>"
            Case Else
                Throw New InvalidOperationException("Le style HTML {0} n'est pas pris en charge.".ToFormatInvariant([Enum].GetName(GetType(HtmlRowStyle), style)))
        End Select

        ' An invoice without a tier, or whose tier has no cheptel info, gets an empty flag cell; a
        ' passport-flagged tier shows OUI on an orange background.
        If fa.Tiers Is Nothing OrElse fa.Tiers.InfoCheptel Is Nothing Then
            AtmFlag = String.Empty
            CssStylePasseportAlerte = String.Empty
        Else
            If fa.Tiers.InfoCheptel.EstFlaguePasseport Then
                AtmFlag = "OUI"
                CssStylePasseportAlerte = "style=""background-color:#FF9900;"""
            Else
                AtmFlag = String.Empty
                CssStylePasseportAlerte = String.Empty
            End If
        End If

        ActionTitre = ti.LibelleAction
        ' Ignore rows replace the title's action label with a fixed explanation.
        If style = HtmlRowStyle.Ignore Then
            ActionTitre = "Ignoré car titre impayé multi-facture et cette partie est transmise à l'ATM."
        End If

        ' The relance date and level columns are filled only when the invoice has an accounting
        ' relance; otherwise both cells stay empty.
        If fa.HasRelanceCompta Then
            ColorEnteteA = ColorEnteteB.ToFormat(ActionTitre, ti.Lettrage, fa.NumeroTiersComplet, fa.DenominationTiers, fa.LibelleTypePrestation, fa.MontantTotal, fa.RestePayer, fa.DateDerniereRelanceCompta, fa.LibelleNiveauRelanceCompta, AtmFlag, CssStylePasseportAlerte)
        Else
            ColorEnteteA = ColorEnteteB.ToFormat(ActionTitre, ti.Lettrage, fa.NumeroTiersComplet, fa.DenominationTiers, fa.LibelleTypePrestation, fa.MontantTotal, fa.RestePayer, String.Empty, String.Empty, AtmFlag, CssStylePasseportAlerte)
        End If

        Return ColorEnteteA
    End Function
#End Region

#Region " Méthodes Protégées "
    ''' <summary>
    ''' Status text for the query phase raised through the base form.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des éléments ...")
    End Sub

    ''' <summary>
    ''' Status text for the load phase raised through the base form.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des éléments ...")
    End Sub
#End Region

End Class
End Namespace
