Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.InterServices.Objets

Namespace Forms.Compta

    ''' <summary>
    ''' Crée une demande de facturation regroupant les factures choisies (même organisme, même
    ''' année, même type de facture), classées au mois choisi de l'année donnée.
    ''' </summary>
    Partial Public NotInheritable Class CreerDemFact

#Region "Champs privés"

        Private ReadOnly _Factures As FactureCollection
        Private ReadOnly _TypeFacture As RefFacturationDivers
        ''' <summary>
        ''' The year of the request itself (DemandeFacturation.Annee), shown in the summary label;
        ''' it is kept apart from _AnneeMois, which only gives the year part of each invoice's
        ''' classing month.
        ''' </summary>
        Private ReadOnly _Annee As GallaTor.Objets.References.Annee
        ''' <summary>
        ''' Its four-digit notation is joined with the two-digit month code from cmbMois: a year
        ''' noted YYYY and the month "03" give "YYYY03" in AnneeMoisCL.
        ''' </summary>
        Private ReadOnly _AnneeMois As GallaTor.Objets.References.Annee
        Private ReadOnly _Organisme As Organisme
        Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

#End Region

#Region "Constructeur"

        ''' <param name="anneeMois">Année du mois de classement des factures.</param>
        Public Sub New(ByVal factures As FactureCollection, ByVal typeFacture As RefFacturationDivers, ByVal annee As GallaTor.Objets.References.Annee,
                       ByVal anneeMois As GallaTor.Objets.References.Annee, ByVal organisme As Organisme, ByVal factureUIWorker As IEditionFactureUIWorker)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Every argument is used later with no further null check, so a missing one fails here
            ' rather than in the summary label or on creation.
            If factures Is Nothing Then Throw New ArgumentNullException("factures")
            If typeFacture Is Nothing Then Throw New ArgumentNullException("typeFacture")
            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            If anneeMois Is Nothing Then Throw New ArgumentNullException("anneeMois")
            If organisme Is Nothing Then Throw New ArgumentNullException("organisme")
            If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")

            _Factures = factures
            _TypeFacture = typeFacture
            _Annee = annee
            _AnneeMois = anneeMois
            _Organisme = organisme
            _FactureUIWorker = factureUIWorker

            ' With three invoices, the label ends with ": 3 facture(s)"; the count is the size of
            ' the collection passed in, not the number that will actually be attached.
            lblResume.Text = "{0} - {1} - Année {2} : {3} facture(s)".ToFormatInvariant(_Organisme.LibelleCourt, _TypeFacture.LibRef, _Annee.Notation4Chiffres, _Factures.Count)
            ' Only a direct-debit request has a due date.
            dtEcheance.Visible = EstPrelevement
            ' Unchecked at start, so a direct-debit request cannot be created until the user ticks
            ' a due date, which CheckSaisie enforces.
            dtEcheance.Checked = False
        End Sub

#End Region

        Private ReadOnly Property EstPrelevement As Boolean
            Get
                ' The ValRef code "P" alone marks a direct-debit request; it decides the due-date
                ' field's visibility, the check in CheckSaisie and whether DateEcheance is set.
                Return _TypeFacture.ValRef = "P"
            End Get
        End Property

        Private Sub Form_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormLoaded
            Dim mois As New RefDiversComboItemCollection
            For Each m As RefFacturationDivers In MoisCLDictionary.NewInstance(TypePeriodeFacturation.Mensuel).Values
                mois.Add(m)
            Next
            ' The current month is formatted as two digits ("3" becomes "03") so the preselected
            ' value matches the month codes that Btn_Creer_Click appends to the year.
            cmbMois.Initialize(mois, Date.Today.Month.ToString("00", Globalization.CultureInfo.InvariantCulture))
        End Sub

        ''' <summary>The request needs an object, and a direct-debit request a due date; the user is told what is missing.</summary>
        Private Function CheckSaisie() As Boolean
            ' Whitespace-only text counts as empty; the text that is saved is trimmed.
            If String.IsNullOrWhiteSpace(txtLibelleObjet.Text) Then
                UserMessage.MessageWarning("Création impossible", "L'objet de la demande de facturation doit être renseigné.")
                Return False
            End If
            If EstPrelevement AndAlso Not dtEcheance.Checked Then
                UserMessage.MessageWarning("Création impossible", "Une demande de facturation de type 'Prélèvement automatique' doit avoir une date d'échéance.")
                Return False
            End If
            Return True
        End Function

        Private Sub Btn_Creer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Creer.Click
            If Not CheckSaisie() Then Return

            Dim demFact As New DemandeFacturation With {
                .Organisme = _Organisme,
                .Annee = _Annee,
                .TypeFacture = _TypeFacture.ValRef,
                .LibelleObjet = txtLibelleObjet.Text.Trim(),
                .Observations = txtObservations.Text.Trim()
            }
            ' Requests of other types leave DateEcheance untouched, even if a date was picked
            ' before.
            If EstPrelevement Then demFact.DateEcheance = dtEcheance.Value

            CursorSetHourglass()
            StatusSetInfo(FormIcons.Disquette, "Création de la demande de facturation ...")
            ' The request is stored before any invoice is attached to it; if this save fails, no
            ' invoice is changed and the form stays open.
            If Not demFact.SaveToDatabase() Then
                ResetAllStatusInfo()
                UserMessage.MessageCritical("Création impossible", "La demande de facturation n'a pas pu être enregistrée.")
                Return
            End If

            ' Each invoice is classed in the chosen month of the given year, then attached.
            Dim moisCL As String = If(TryCast(cmbMois.SelectedValue, String), String.Empty)
            ' One parameter instance is shared by every invoice of the loop.
            Dim paramCvo As ParamCvo = ParamCvo.NewInstance()
            Dim nbRattachees As Integer = 0
            ProgressBarInitialize(_Factures.Count)
            For Each fact As Facture In _Factures
                If moisCL.Length > 0 Then fact.AnneeMoisCL = _AnneeMois.Notation4Chiffres & moisCL
                ' AndAlso skips the save when the invoice refuses the request; an invoice that
                ' fails is counted out, but the loop goes on with the next.
                If fact.DemanderFacturationCA67(demFact, paramCvo) AndAlso fact.SaveToDatabase() Then nbRattachees += 1
                ' The bar shows attached invoices, not processed ones, so it stops short of the
                ' end when some fail.
                ProgressBarSetValue(nbRattachees)
            Next
            ' The totals are recomputed only after all attachments, then the request is saved a
            ' second time; that save's result is not checked.
            demFact.RecalculateBilan()
            demFact.SaveToDatabase()
            ResetAllStatusInfo()

            ' With two failures out of ten, the message reads "8 facture(s) sur 10".
            UserMessage.MessageInformation("Demande de facturation créée",
                                           "La demande de facturation n°{0} a été créée avec {1} facture(s) sur {2}.",
                                           demFact.NumeroDemande, nbRattachees, _Factures.Count)
            ' The form closes even when some invoices were not attached.
            Close()
        End Sub

        Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
            Close()
        End Sub

    End Class

End Namespace
