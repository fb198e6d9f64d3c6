' Constructs and initialises the form that edits a Cotisation and exposes it through
' IMajCotisationForm. The constructor checks its arguments, stores the invoice UI worker and works
' on the result of cotis.Copy. It locks that object's data state, subscribes to its change events
' and binds it to dBindCotisation. It then fills the combos and refreshes the display and buttons.
' Changes are reported to listeners through OnCotisationUpdated.
Imports Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
#Disable Warning IDE1006 ' Styles de d‚nomination
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements IMajCotisationForm

#Region " Contrôles "
    Private WithEvents panFacturationBouclesR2 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtNbFactBouclesR2_BREB As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBouclesR2Conv_BREB As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBouclesR2FDX_BREB As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBouclesR2Elec_BREB As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents txtNbFactBouclesR2HDX_BREB As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents btnReloadFacturationR2 As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblTitFacturationBouclesR2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents panFacturationBouclesR2Conv As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtNbFactBouclesR2Conv_BR2C As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents btnReloadFacturationR2Conv As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblTitFacturationBouclesR2Conv As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents panFacturationVeauxCPB As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Private WithEvents txtNbFactVeauxCPB As GallaTor.Winforms.Krypton.Controls.LabeledDecimalTextBox
    Private WithEvents btnReloadVeauxCPB As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents lblTitFacturationVeauxCPB As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Private WithEvents btnCvoOvinsReloadRecensement As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnCvoCaprinsReloadRecensement As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents LabeledTextBox12 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents LabeledTextBox11 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents LabeledTextBox8 As GallaTor.Winforms.Krypton.Controls.LabeledTextBox
    Private WithEvents btnRazCieOvins As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents btnRazCieCaprins As ComponentFactory.Krypton.Toolkit.KryptonButton
    Private WithEvents cmbEspeceRegroupement As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
#End Region

#Region " Champs "
    Private _MajAfficheOngletsRunning As Boolean = False
    Private _Disposed As Boolean = False
#End Region

    ' CotisationUpdated and dBindCotisation stand in MajCotisation.vb and MajCotisation.Designer.vb.

    Public Sub New(cotis As Objets.Cotisation, factureUIWorker As Facturation.UIWorkers.IEditionFactureUIWorker)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' _ModeSpecial is reset before the argument checks, so it is already False if an
        ' ArgumentNullException aborts construction.
        _ModeSpecial = False

        ' Both arguments are required; a Nothing value throws with the parameter name, and no
        ' handler or binding has been set up yet.
        If cotis Is Nothing Then
            Throw New ArgumentNullException("cotis")
        End If
        If factureUIWorker Is Nothing Then
            Throw New ArgumentNullException("factureUIWorker")
        End If
        _FactureUIWorker = factureUIWorker

        ' Events, the state lock and the binding below all attach to the object returned by Copy,
        ' never to the cotis argument itself.
        _Cotisation = cotis.Copy

        ' on lock le state pour éviter qu'il soit changé pendant le travail avec cet objet
        _CotisationDataStateLockKey = _Cotisation.LockDateStateValue

        ' Handlers are attached before the DataSource is set, so any change raised once the
        ' binding is live reaches the form.
        AddHandler _Cotisation.DataStateChanged, AddressOf _Cotisation_DataStateChanged
        AddHandler _Cotisation.PropertyChanged, AddressOf _Cotisation_PropertyChanged

        Me.dBindCotisation.DataSource = _Cotisation

        ' Order matters: the combos are filled first, then the display is refreshed from the bound
        ' Cotisation, and only then are button states computed.
        LoadCombos()

        MajAffiche()

        MajButtons()

    End Sub

#Region " Propriétés "
    ''' <summary>
    ''' Defaults to False, so a new form is editable unless the caller sets it through the
    ''' interface.
    ''' </summary>
    Public Property LectureSeule As Boolean = False Implements IMajCotisationForm.LectureSeule
#End Region

#Region " Méthodes privées "
    ''' <summary>
    ''' Raises CotisationUpdated with the form as sender; in VB, RaiseEvent does nothing when no
    ''' handler is attached.
    ''' </summary>
    Private Sub OnCotisationUpdated(e As Objets.CotisationUpdatedEventArgs)
        RaiseEvent CotisationUpdated(Me, e)
    End Sub
#End Region
#Enable Warning IDE1006 ' Styles de d‚nomination
End Class
End Namespace
