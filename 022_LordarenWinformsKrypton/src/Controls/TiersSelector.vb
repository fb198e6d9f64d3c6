Option Strict On
Option Explicit On
Option Infer Off

Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports System.ComponentModel
Imports System.Globalization
Imports ComponentFactory.Krypton.Toolkit
Imports Lordaren.Winforms.Krypton.Controls.Design
Imports Lordaren.Progs.Objets.Security
' ReSharper disable UnusedMember.Global
' ReSharper disable MemberCanBePrivate.Global
' ReSharper disable UnusedAutoPropertyAccessor.Global
' ReSharper disable ValueParameterNotUsed
' ReSharper disable EventNeverSubscribedTo.Global

Namespace Controls

<Designer(GetType(TiersSelectorDesigner))>
Public NotInheritable Class TiersSelector
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

#Region "Events"

    <Category("Données")> <Description("Evènement associé au changement de valeur du contrôle")> <Browsable(True)> Public Shadows Event Changed As EventHandler

    <Category("Données")> <Description("Evènement associé au changement de type de tiers")> <Browsable(True)> Public Event TypeTiersChanged As EventHandler

    <Category("Données")> <Description("Evènement associé au chargement d'un tiers")> <Browsable(True)> Public Event TiersLoading As EventHandler(Of TiersEventArgs)

    <Category("Données")> <Description("Evènement associé à la fin de chargement d'un tiers")> <Browsable(True)> Public Event TiersLoaded As EventHandler(Of TiersEventArgs)

    <Category("Données")> <Description("Evènement associé à l'effacement d'un tiers")> <Browsable(True)> Public Event TiersErased As EventHandler(Of TiersEventArgs)

    <Category("Données")> <Description("Evènement associé d'un tiers")> <Browsable(True)> Public Event TiersNotFound As EventHandler(Of TiersEventArgs)

#End Region

#Region "Raise"

    ''' <summary>
    ''' All raise methods stay silent in the designer.
    ''' </summary>
    Private Shadows Sub OnChanged(e As EventArgs)

        If DesignMode = False Then
            RaiseEvent Changed(Me, e)
        End If

    End Sub

    Private Sub OnTypeTiersChanged(e As EventArgs)

        If DesignMode = False Then
            RaiseEvent TypeTiersChanged(Me, e)
        End If

    End Sub

    Private Sub OnTiersLoading(e As TiersEventArgs)

        If DesignMode = False Then
            RaiseEvent TiersLoading(Me, e)
        End If

    End Sub

    Private Sub OnTiersLoaded(e As TiersEventArgs)

        If DesignMode = False Then
            RaiseEvent TiersLoaded(Me, e)
        End If

    End Sub

    Private Sub OnTiersErased(e As TiersEventArgs)

        If DesignMode = False Then
            RaiseEvent TiersErased(Me, e)
        End If

    End Sub

    Private Sub OnTiersNotFound(e As TiersEventArgs)

        If DesignMode = False Then
            RaiseEvent TiersNotFound(Me, e)
        End If

    End Sub

#End Region

#Region "Property"

    Private _Tiers As Tiers

    ''' <summary>
    ''' Never Nothing once the constructor has run: Reset, the setter and UpdateNumeroTiers always
    ''' assign it.
    ''' </summary>
    Private _NumeroTiers As IdentifiantTiers

    Private _AllowedTiers As TiersFilterMode

    Private _TypeSelectedTiers As TypeTiersEnum

    ''' <summary>
    ''' The effective limit, set from the type's default length or from _PropMaxLength.
    ''' _PropMaxLength holds the designer value.
    ''' </summary>
    Private _MaxLength As Integer

    Private _PropNumTiersEnabled As Boolean

    Private _PropMaxLength As Integer

    Private _TiersLoading As Boolean

    ''' <summary>
    ''' Read once at construction. Later user changes are not seen.
    ''' </summary>
    Private ReadOnly _User As LordarenUser

    Private ReadOnly _LockLoadTiers As Boolean

    Private _IsTextboxUpdating As Boolean

    Private _ItemCheckedProcessing As Boolean

    Private _PossibleTiersList As List(Of TypeTiersEnum)

    ''' <summary>
    ''' Set in KeyDown and consumed by the next KeyPress.
    ''' </summary>
    Private _HandleKeyPress As Boolean

#End Region

#Region "New"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        _LockLoadTiers = True
        _IsTextboxUpdating = False
        _PropNumTiersEnabled = True
        _PropMaxLength = 12
        ' Starting from Inconnu makes the first SelectTypeTiers call to a real type go through.
        _TypeSelectedTiers = TypeTiersEnum.None

        ' La hauteur de ce contrôle doit toujours être = à la hauteur de la zone de saisie
        Height = txtNumTiers.Height
        Me.AutoLoadTiers = True

        ' Limite d'affichage et de sélection des tiers : TOUS
        _AllowedTiers = TiersFilterMode.All

        ' MAJ de la liste des tiers disponibles
        MajAllowedTiers()

        ' Récupération de l'utilisateur connecté
        _User = CType(CurrentUser, LordarenUser)

        ' Type de tiers par défaut
        If _User Is Nothing Then
            SelectTypeTiers(TypeTiersEnum.None)
        Else
            SelectTypeTiers(_User.DefaultTiersType)
        End If

        ' On informe les choix de menu contextuel de ce qu'ils représentent
        cmnuChoixCheptel.Tag = TypeTiersEnum.Cheptel
        ' ContextMenu_CheckedChanged reads these Tags to know which type was picked.
        cmnuChoixEntrepriseAgricole.Tag = TypeTiersEnum.EntrepriseBellemex

        ' RaZ complet du contrôle
        Reset()

        _LockLoadTiers = False

    End Sub

    ''' <summary>
    ''' Focus goes to the number box, not to the container.
    ''' </summary>
    Public Shadows Function Focus() As Boolean
        Return txtNumTiers.Focus()
    End Function

#End Region

#Region "Resize"

    Protected Overrides Sub OnResize(e As EventArgs)

        MyBase.OnResize(e)

        ' The control's height is locked to the text box, and the drop button follows it.
        If Height <> txtNumTiers.Height Then
            ' La hauteur de ce contrôle doit toujours être = à la hauteur de la zone de saisie
            Height = txtNumTiers.Height
        End If

        dbbChoixTypeTiers.Height = Height

    End Sub

#End Region

#Region "Maj"

    ''' <summary>Indique si le contrôle doit se charger automatiquement en fonction du numéro de tiers saisi</summary>
    ''' <value>True par défaut</value>
    ''' <remarks>
    ''' Si true, affectera automatiquement les propriétés de la classe en fonction des éventuels matchs trouvés
    ''' Sinon, il faudra manuellement effectuer un LoadTiers()
    ''' </remarks>
    <Browsable(True)> <Category("Comportement du contrôle")> <DefaultValue(True)> <Bindable(True)> Public Property AutoLoadTiers As Boolean

    ''' <summary>Obtient le type du tiers actuellement sélectionné</summary>
    ''' <remarks>Utiliser SelectTypeTiers() pour modifier ce type</remarks>
    <Browsable(True)> <Category("Comportement du contrôle")> <Bindable(True)> Public ReadOnly Property TypeSelectedTiers As TypeTiersEnum
        Get
            Return _TypeSelectedTiers
        End Get
    End Property

    ''' <summary>Si vrai, affichera les choix élargis à TOUS les tiers possibles</summary>
    <Browsable(True)> <Category("Comportement du contrôle")> <DefaultValue(99)> <Bindable(True)> Public Property AllowedTiers As TiersFilterMode
        Get
            Return _AllowedTiers
        End Get
        Set(value As TiersFilterMode)

            _AllowedTiers = value

            ' Choix des tiers affichés disponibles
            MajAllowedTiers()

            SelectTypeTiers(_TypeSelectedTiers)

            ' MAJ des contrôles du tiersSelector
            MajControl()

        End Set
    End Property

    ''' <summary>Flag permettant de signifier si le n° de tiers (sauf l'entete) peut être utilisé/modifié</summary>
    <Browsable(True)> <Category("Comportement du contrôle")> <DefaultValue(True)> <Bindable(True)> Public Property NumTiersEnabled As Boolean
        Get
            Return _PropNumTiersEnabled
        End Get
        Set(value As Boolean)

            _PropNumTiersEnabled = value

            ' MAJ des contrôles du tiersSelector
            MajControl()

        End Set
    End Property

    ''' <summary>Défini le nombre de chiffres maximum du n° de tiers.</summary>
    ''' <remarks>Le maximum possible est 16</remarks>
    <Browsable(True)> <Category("Comportement du contrôle")> <DefaultValue(12)> <Bindable(True)> Public Property MaxLength As Integer
        Get
            Return _PropMaxLength
        End Get
        Set(value As Integer)

            ' Clamped to 1..16, e.g. 20 becomes 16 and 0 becomes 1.
            If value > 16 Then value = 16
            If value < 1 Then value = 1
            _PropMaxLength = value

            ' MAJ des contrôles du tiersSelector
            MajControl()

        End Set
    End Property

    ''' <summary>Indique le MaxLength du champ de n° de tiers</summary>
    <Browsable(True)> <Category("Comportement du contrôle")> <Bindable(True)> Public ReadOnly Property CurrentMaxLength As Integer
        Get
            Return _MaxLength
        End Get
    End Property

    '   *****************************************************************************************
    '                            Propriétés qui ne sont QUE les valeurs
    '   du contrôle - elles sont VICIEUSES ! elles sont mises à jour DYNAMIQUEMENT
    '                      La MAJ de chacune implique un refresh de toutes !

    <Browsable(False)> <Category("GestTiers")> <Bindable(True)> Public Property NumeroTiers As IdentifiantTiers
        Get
            Return _NumeroTiers
        End Get
        Set(value As IdentifiantTiers)

            ' on ignore si la valeur affectée est la même (évite les récursivités inutiles)
            If _TiersLoading OrElse Equals(_NumeroTiers, value) Then
                Exit Property
            End If

            ' Sauvegarde la nouvelle valeur provenant du contrôle
            If value Is Nothing Then
                ' Nothing is never stored. It becomes an empty identifier of the current type.
                _NumeroTiers = New IdentifiantTiers(_TypeSelectedTiers)
                UpdateTextboxContent()
                ResetTiers()
            Else
                SelectTypeTiers(value.TypeTiers) ' car le TypeSelectedTiers et le NumeroTiers.Type DOIVENT correspondre !
                _NumeroTiers = value
                UpdateTextboxContent()
                LoadTiers()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Obtient le tiers actuellement chargé
    ''' </summary>
    <Browsable(False)> <Category("GestTiers")> <Bindable(True)> Public ReadOnly Property Tiers As Tiers
        Get
            Return _Tiers
        End Get
    End Property

    ''' <summary>
    ''' Indique le Numéro de tiers saisi dans le cadre de saisie (peut donc se révéler invalide)
    ''' </summary>
    <Browsable(False)> <Category("GestTiers")> <Bindable(True)> Public ReadOnly Property FormattedNumeroTiersSaisi As String
        Get
            Return If(_NumeroTiers IsNot Nothing, _NumeroTiers.ToString, String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Indique si le numéro de tiers complet est saisi
    ''' </summary>
    <Browsable(False)> <Category("GestTiers")> <Bindable(True)> Public ReadOnly Property NumeroTiersComplete As Boolean
        Get

            Select Case _TypeSelectedTiers
                Case TypeTiersEnum.EntrepriseBellemex
                    Dim TestLong As Long
                    If Long.TryParse(txtNumTiers.Text, TestLong) Then
                        ' A number of zeros, e.g. "000", parses to 0 and counts as incomplete.
                        Return TestLong > 0
                    End If
                    Return False
                Case TypeTiersEnum.None
                    Return True
                Case TypeTiersEnum.Cheptel, TypeTiersEnum.CheptelAncienFormat
                    ' A herd number is complete only at exactly CurrentMaxLength characters.
                    Return txtNumTiers.Text.Length = CurrentMaxLength
            End Select

            Return True

        End Get
    End Property

#End Region

#Region "TextBox > Evènements"

#Region "TextBox n° tiers"

    Private Sub txtNumTiers_Enter(sender As Object, e As System.EventArgs) Handles txtNumTiers.Enter

        ' Selecting everything on entry makes typing replace the previous number.
        txtNumTiers.SelectAll()

    End Sub

    Private Sub txtNumTiers_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtNumTiers.KeyDown

        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then

            e.SuppressKeyPress = True
            ' Enter is replaced by Tab then Enter. Tab leaves the box, so Validating runs and may
            ' load the record. The queued Enter then reaches whichever control has focus
            ' afterwards.
            SendKeys.Send("{TAB}")
            SendKeys.Send("{ENTER}")

        Else

            ' A key is swallowed unless it is on the digit row (48-57), the numeric keypad
            ' (96-105) or Backspace. The flag is recomputed on every KeyDown, so a key that raises
            ' no KeyPress (arrows, Delete) cannot leave a stale value for the next character. The
            ' flag is shared with the header box.
            _HandleKeyPress = CBool(CInt(e.KeyCode) < 48 Or CInt(e.KeyCode) > 57) And CBool(CInt(e.KeyCode) < 96 Or CInt(e.KeyCode) > 105) And CBool(Not e.KeyCode = Keys.Back)

        End If

    End Sub

    Private Sub txtNumTiers_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumTiers.KeyPress

        If _HandleKeyPress Then
            e.Handled = True
            _HandleKeyPress = False
        End If

    End Sub

    Private Sub txtNumTiers_TextChanged(sender As Object, e As System.EventArgs) Handles txtNumTiers.TextChanged

        If _IsTextboxUpdating Then
            Exit Sub
        End If

        ' Maj du numéro de tiers
        UpdateNumeroTiers()
        OnChanged(e)

        ' Auto-tab once the box is full. The focus check keeps programmatic text changes from
        ' moving focus.
        If txtNumTiers.Text.Length >= CurrentMaxLength And txtNumTiers.TextBox.Focused Then
            SendKeys.Send("{TAB}")
        End If

    End Sub

#End Region

#Region "TextBox Pays tiers"

    Private Sub txtPaysTiers_Enter(sender As Object, e As System.EventArgs) Handles txtEnteteNumero.Enter

        txtEnteteNumero.SelectAll()

    End Sub

    Private Sub txtPaysTiers_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtEnteteNumero.KeyDown

        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then

            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
            SendKeys.Send("{ENTER}")

        Else

            ' The header box accepts only the letter keys A-Z (65-90) and Backspace; any other key
            ' sets the flag so that the next KeyPress is discarded.
            _HandleKeyPress = CBool(CInt(e.KeyCode) < 65 Or CInt(e.KeyCode) > 90) And CBool(Not e.KeyCode = Keys.Back)

        End If

    End Sub

    Private Sub txtPaysTiers_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtEnteteNumero.KeyPress

        If _HandleKeyPress Then
            e.Handled = True
            _HandleKeyPress = False
        End If

    End Sub

    Private Sub txtPaysTiers_TextChanged(sender As Object, e As System.EventArgs) Handles txtEnteteNumero.TextChanged

        If _IsTextboxUpdating Then
            Exit Sub
        End If

        ' On ne traite ce bloc que si une entete valide est fournie
        If txtEnteteNumero.Text.Length = 2 OrElse txtEnteteNumero.Text = "E" Then

            If txtEnteteNumero.Text = "FR" Then
                If txtNumTiers.Text.Length > 8 Then
                    txtNumTiers.Text = txtNumTiers.Text.Substring(0, 8)
                End If
                _MaxLength = 8
            ElseIf txtEnteteNumero.Text = "E" Then
                If txtNumTiers.Text.Length > 9 Then
                    txtNumTiers.Text = txtNumTiers.Text.Substring(0, 9)
                End If
                _MaxLength = 9
            Else
                ' Sinon : on remet le maxlength spécifié par l'utilisateur
                _MaxLength = _PropMaxLength
            End If

            txtNumTiers.MaxLength = _MaxLength
            txtNumTiers.Focus()

        End If

        UpdateNumeroTiers()
        OnChanged(e)

    End Sub

#End Region

#Region "LostFocus"

    Private Sub txtNumTiers_Validated(sender As Object, e As System.EventArgs) Handles txtNumTiers.Validated

        ' Any error left by a failed load is cleared once validation succeeds.
        ErrProvider.SetError(txtNumTiers, String.Empty)
        UpdateTextboxContent()

    End Sub

    Private Sub Txt_Validating(sender As Object, e As CancelEventArgs) Handles txtNumTiers.Validating, txtEnteteNumero.Validating

        UpdateNumeroTiers()

        ' Si le tiers chargé n'est plus le même que le NumeroTiers Saisi, (et qu'il a une quelconque valeur) ...
        If _Tiers IsNot Nothing AndAlso Not _NumeroTiers.IsValid Then ' Alors il faut RaZ
            ResetTiers()
        End If

        If AutoLoadTiers And _NumeroTiers.IsValid Then

            Dim ErrMsg As String = "Le tiers '{0}' n'a pas pû être chargé automatiquement.".ToFormatInvariant(_NumeroTiers.ToString)
            LoadTiers(_NumeroTiers)
            If _Tiers Is Nothing Then
                ErrProvider.SetIconAlignment(txtNumTiers, ErrorIconAlignment.MiddleLeft)
                ErrProvider.SetError(txtNumTiers, ErrMsg)
                ' Cancelling keeps focus in the box while a valid number has no matching record.
                e.Cancel = True
            End If

        End If

    End Sub

#End Region

#End Region

    ''' <summary>Met à jour la propriété Numero à partir des éléments graphiques</summary>
    Private Sub UpdateNumeroTiers()

        ''     Format en ENTREE              Format en SORTIE
        '' E 1234567 ou E0001234567      => E0001234567
        '' FR LLLL LL NNN NNN (Inconnu)  => FR LLLL LL NNN NNN
        '' FR 12345678 (Entr. BELLEMEX)   => FR 012345678

        ' Récupération de l'entete
        Dim Entete As String = txtEnteteNumero.Text.Trim.ToUpperInvariant
        Dim NumTiers As String = txtNumTiers.Text.Trim.ToUpperInvariant

        If Entete = "E" And Not String.IsNullOrEmpty(NumTiers) Then
            NumTiers = NumTiers.Replace("E", "")
            ' With header "E", every "E" is removed and the rest is padded to nine digits, e.g.
            ' "1234567" becomes "001234567". If what remains is not an integer in the current
            ' culture, it is kept as is.
            Dim Parsed As Long
            If Long.TryParse(NumTiers, NumberStyles.Integer, CultureInfo.CurrentCulture, Parsed) Then
                NumTiers = Parsed.ToString("000000000", CultureInfo.CurrentCulture)
            End If
        End If

        _NumeroTiers = New IdentifiantTiers(NumTiers, _TypeSelectedTiers)

    End Sub

    Public Sub SelectTypeTiers(eType As TypeTiersEnum)

        ' Si on est en mode Designer : Le sortir de ça !
        If DesignMode Then
            Exit Sub
        End If

        If _PossibleTiersList Is Nothing Then
            MajAllowedTiers()
        End If

        If _PossibleTiersList.Contains(eType) Then
            ' Type supporté :
            ' Si TypeTiers différent du type existant dans le contrôle : MAJ
            If _TypeSelectedTiers = eType Then
                Exit Sub
            End If
            _TypeSelectedTiers = eType
        Else
            ' Type non supporté, or le type actuel est déjà non supporté donc rien à modifier
            If _PossibleTiersList.Contains(_TypeSelectedTiers) OrElse _TypeSelectedTiers = TypeTiersEnum.None Then
                Exit Sub
            End If
            ' Type non supporté, et le type actuel est supporté : on fait un RaZ
            _TypeSelectedTiers = TypeTiersEnum.None
        End If

        ' Que l'on change, ou que l'on fasse un Reset complet, faut virer le text entré à la main du TextBox
        txtNumTiers.Text = String.Empty
        _NumeroTiers = New IdentifiantTiers(eType)
        OnTypeTiersChanged(EventArgs.Empty)

        UpdateTextboxContent()

    End Sub

    Private Sub UpdateTextboxContent()

        ' The flag stops txtNumTiers_TextChanged from reparsing the text written below and raising
        ' Changed.
        If _IsTextboxUpdating Then
            Exit Sub
        End If

        _IsTextboxUpdating = True
        If _NumeroTiers Is Nothing Then
            _NumeroTiers = New IdentifiantTiers(_TypeSelectedTiers)
        End If

        txtEnteteNumero.Text = IdentifiantTiers.GiveEnteteDefaut(_TypeSelectedTiers)
        lblEnteteNumero.Text = IdentifiantTiers.GiveEnteteDefaut(_TypeSelectedTiers)
        txtNumTiers.Text = _NumeroTiers.NumeroSansEntete.ToUpperInvariant
        _IsTextboxUpdating = False

        MajControl()

    End Sub

    ''' <summary>Met à jour les différents contrôles (texte, menu contextuel, boutons ...)</summary>
    Private Sub MajControl()

        ' Si on est en mode Designer : Le sortir de ça !
        If DesignMode Then
            Exit Sub
        End If

        Dim BoolCheck As Boolean

        ' Le check du type ne doit être modifier que si c'est nécessaire (ça complique autrement la MAJ du maxlength)
        If Not _ItemCheckedProcessing Then
            Select Case _TypeSelectedTiers
                Case TypeTiersEnum.Cheptel
                    cmnuChoixCheptel.Checked = True
                    _MaxLength = IdentifiantTiers.GiveLongueurNumeroDefaut(TypeTiersEnum.Cheptel)

                Case TypeTiersEnum.EntrepriseBellemex
                    cmnuChoixEntrepriseAgricole.Checked = True
                    _MaxLength = IdentifiantTiers.GiveLongueurNumeroDefaut(TypeTiersEnum.EntrepriseBellemex)

                Case TypeTiersEnum.CheptelAncienFormat, TypeTiersEnum.None
                    cmnuChoixCheptel.Checked = False
                    cmnuChoixEntrepriseAgricole.Checked = False
                    _MaxLength = _PropMaxLength

                Case Else
                    cmnuChoixCheptel.Checked = False
                    cmnuChoixEntrepriseAgricole.Checked = False
                    _MaxLength = _PropMaxLength
            End Select
        ElseIf _TypeSelectedTiers = TypeTiersEnum.Cheptel OrElse _TypeSelectedTiers = TypeTiersEnum.EntrepriseBellemex Then
            _MaxLength = IdentifiantTiers.GiveLongueurNumeroDefaut(_TypeSelectedTiers)
        Else
            _MaxLength = _PropMaxLength
        End If
        txtNumTiers.MaxLength = _MaxLength

        Select Case _TypeSelectedTiers
            Case TypeTiersEnum.EntrepriseBellemex
                BoolCheck = False
                txtEnteteNumero.Enabled = BoolCheck
                txtEnteteNumero.Visible = True
                lblEnteteNumero.Visible = BoolCheck
                txtNumTiers.Enabled = _PropNumTiersEnabled
            Case TypeTiersEnum.Cheptel, TypeTiersEnum.CheptelAncienFormat
                BoolCheck = False
                txtEnteteNumero.Enabled = BoolCheck
                txtEnteteNumero.Visible = True
                lblEnteteNumero.Visible = BoolCheck
                txtNumTiers.Enabled = _PropNumTiersEnabled
            Case TypeTiersEnum.None
                BoolCheck = False
                txtEnteteNumero.Enabled = BoolCheck
                txtEnteteNumero.Visible = BoolCheck
                lblEnteteNumero.Visible = Not BoolCheck
                txtNumTiers.Enabled = BoolCheck
            Case Else
                BoolCheck = False
                txtEnteteNumero.Enabled = BoolCheck
                txtEnteteNumero.Visible = False
                lblEnteteNumero.Visible = True
                txtNumTiers.Enabled = BoolCheck
        End Select

        MajButton()

    End Sub

    Private Sub MajButton()

        ' Type choice is offered only at run time, only with at least two allowed types, and only
        ' while one of the boxes is enabled or no type is chosen yet.
        dbbChoixTypeTiers.Enabled = _
            (_PossibleTiersList IsNot Nothing AndAlso _PossibleTiersList.Count > 1 AndAlso
             Not DesignMode AndAlso
             (txtEnteteNumero.Enabled Or txtNumTiers.Enabled Or _TypeSelectedTiers = TypeTiersEnum.None))

    End Sub

    Private Sub MajAllowedTiers()

        ' The list is created before the designer check so it is never Nothing afterwards. In the
        ' designer it stays empty, which keeps the drop button disabled.
        _PossibleTiersList = New List(Of TypeTiersEnum)

        ' Si on est en mode Designer : Le sortir de ça !
        If DesignMode Then
            Exit Sub
        End If

        ' MAJ de la liste des tiers disponibles
        Select Case _AllowedTiers
            Case TiersFilterMode.Cheptel
                _PossibleTiersList.Add(TypeTiersEnum.Cheptel)
            Case TiersFilterMode.EntreprisesAgricoles
                _PossibleTiersList.Add(TypeTiersEnum.EntrepriseBellemex)
            Case TiersFilterMode.EntreprisesAgricolesEtCheptel
                _PossibleTiersList.Add(TypeTiersEnum.Cheptel)
                _PossibleTiersList.Add(TypeTiersEnum.EntrepriseBellemex)
            ' All yields the same two types as EntreprisesAgricolesEtCheptel.
            Case TiersFilterMode.All
                _PossibleTiersList.Add(TypeTiersEnum.Cheptel)
                _PossibleTiersList.Add(TypeTiersEnum.EntrepriseBellemex)
            Case TiersFilterMode.None
                ' On ne fait rien ;-)
        End Select

        ' Affectation de la visibilité des choix du chp
        cmnuChoixCheptel.Visible = _PossibleTiersList.Contains(TypeTiersEnum.Cheptel)
        cmnuChoixEntrepriseAgricole.Visible = _PossibleTiersList.Contains(TypeTiersEnum.EntrepriseBellemex)

        ' Dans le cas ou la liste des tiers autorisés fait que NONE est séléctionné dans le liste, il faut le changer !
        If Not _PossibleTiersList.Contains(_TypeSelectedTiers) Then

            Reset()
            If _User IsNot Nothing AndAlso _PossibleTiersList.Contains(_User.DefaultTiersType) Then
                SelectTypeTiers(_User.DefaultTiersType)
            ElseIf _PossibleTiersList.Count > 0 Then
                SelectTypeTiers(_PossibleTiersList.Item(0))
            Else
                SelectTypeTiers(TypeTiersEnum.None)
            End If

        Else
            MajControl()
        End If

    End Sub

#Region "Méthodes publiques"

    Public Sub Reset()

        If _NumeroTiers Is Nothing Then
            _NumeroTiers = New IdentifiantTiers(_TypeSelectedTiers)
        Else
            _NumeroTiers.Clear()
        End If

        UpdateTextboxContent()
        ResetTiers()

    End Sub

    Private Sub ResetTiers()
        If _Tiers IsNot Nothing Then

            ' Récup des EventArgs avant la suppression
            Dim e As New TiersEventArgs(_Tiers.NumeroTiers)

            ' Virage du tiers actuel
            _Tiers = Nothing
            OnTiersErased(e)

        End If

        UpdateTextboxContent()
        ' Every caller, including Reset and NumeroTiers = Nothing, therefore moves focus into the
        ' number box.
        txtNumTiers.Focus()

    End Sub

    Public Sub LoadTiers()

        LoadTiers(_NumeroTiers)

    End Sub

    Private Sub LoadTiers(numeroTiers As IdentifiantTiers)

        ' Si on est en mode Designer : Le sortir de ça !
        If DesignMode OrElse ((numeroTiers Is Nothing OrElse Not numeroTiers.IsValid) Or _LockLoadTiers) Then
            Exit Sub
        End If

        ' Prevents re-entry from handlers of the loading events.
        If _TiersLoading Then
            Exit Sub
        End If

        ' Chargement d'un tiers :
        _TiersLoading = True
        OnTiersLoading(New TiersEventArgs(numeroTiers))
        Dim newTiers As Tiers = Tiers.LoadTiers(numeroTiers)

        ' Affectation à la variable globale
        If newTiers IsNot Nothing Then

            ' _Tiers is set before TiersLoaded so handlers can read the new record. A record
            ' replaced here raises no TiersErased.
            _Tiers = newTiers
            OnTiersLoaded(New TiersEventArgs(numeroTiers))

        Else

            ' TiersNotFound is raised before ResetTiers, so handlers still see any previously
            ' loaded Tiers. TiersErased follows only if one was loaded.
            OnTiersNotFound(New TiersEventArgs(numeroTiers))
            ' Reset des valeurs
            ResetTiers()

        End If

        _TiersLoading = False

    End Sub

#End Region

#Region "Menu contextuel"

    ''' <summary>
    ''' Coche le type de tiers choisi dans le menu contextuel et décoche les autres
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ContextMenu_CheckedChanged(sender As Object, e As System.EventArgs) _
        Handles cmnuChoixCheptel.CheckedChanged,
                cmnuChoixEntrepriseAgricole.CheckStateChanged

        ' Si on est en mode Designer : Le sortir de ça !
        If DesignMode OrElse _ItemCheckedProcessing Then
            Exit Sub
        End If

        ' Setting Checked inside the loop raises this handler again. This flag turns those calls
        ' into no-ops and makes MajControl leave the check marks alone while the type changes.
        _ItemCheckedProcessing = True

        For Each Item As KryptonContextMenuItemBase In cmnuChoixItems.Items
            If TypeOf Item Is KryptonContextMenuItem Then
                Dim RtxItem As KryptonContextMenuItem = CType(Item, KryptonContextMenuItem)

                ' The clicked item is forced back to checked even if CheckOnClick just unchecked
                ' it, so exactly one type stays checked.
                If RtxItem Is sender Then
                    RtxItem.Checked = True
                    SelectTypeTiers(CType(Item.Tag, TypeTiersEnum))

                Else
                    RtxItem.Checked = False

                End If

            End If

        Next

        _ItemCheckedProcessing = False

    End Sub

#End Region

End Class

End Namespace
