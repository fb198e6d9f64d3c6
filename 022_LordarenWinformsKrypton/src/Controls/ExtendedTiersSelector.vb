Imports System.ComponentModel
Imports Lordaren.InterServices.Objets
Imports Lordaren.Winforms.Krypton.Controls.Design

Namespace Controls

    ''' <summary>
    ''' A <see cref="TiersSelector"/> that tells its form how a search went: <see cref="NouvelleRecherche"/>
    ''' when a tiers starts loading, <see cref="RechercheTrouve"/> when it is loaded,
    ''' <see cref="RechercheNonTrouve"/> when none is found or the entry is cleared.
    ''' </summary>
    <Designer(GetType(ExtendedTiersSelectorDesigner))>
    Public NotInheritable Class ExtendedTiersSelector
        Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

        ''' <summary>
        ''' All state lives in this inner selector: every property below reads and writes it, and
        ''' WithEvents lets the Handles clauses at the end forward its events.
        ''' </summary>
        Private WithEvents _Selector As TiersSelector

        Public Event NouvelleRecherche As EventHandler
        Public Event RechercheTrouve As EventHandler
        Public Event RechercheNonTrouve As EventHandler

        Public Sub New()
            ' Docked to fill, so the inner selector always takes the wrapper's full size.
            _Selector = New TiersSelector With {.Dock = DockStyle.Fill}
            Controls.Add(_Selector)
        End Sub

        <Browsable(True), Category("Apparence")>
        Public Shadows Property BackStyleType As GallaTor.Winforms.Krypton.Controls.BackStyleType
            Get
                Return _Selector.BackStyleType
            End Get
            Set(value As GallaTor.Winforms.Krypton.Controls.BackStyleType)
                _Selector.BackStyleType = value
                ' Both controls get the style so the wrapper's background matches the selector;
                ' because the property is Shadows, a reference typed as the base class reaches
                ' only the base property and the inner selector keeps its old style.
                MyBase.BackStyleType = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(True) only tells the designer when the value need not be serialized; the
        ''' actual value is always the inner selector's.
        ''' </summary>
        <Browsable(True), Category("Comportement du contrôle"), DefaultValue(True)>
        Public Property AutoLoadTiers As Boolean
            Get
                Return _Selector.AutoLoadTiers
            End Get
            Set(value As Boolean)
                _Selector.AutoLoadTiers = value
            End Set
        End Property

        <Browsable(True), Category("Comportement du contrôle")>
        Public Property AllowedTiers As TiersFilterMode
            Get
                Return _Selector.AllowedTiers
            End Get
            Set(value As TiersFilterMode)
                _Selector.AllowedTiers = value
            End Set
        End Property

        <Browsable(True), Category("Comportement du contrôle"), DefaultValue(True)>
        Public Property NumTiersEnabled As Boolean
            Get
                Return _Selector.NumTiersEnabled
            End Get
            Set(value As Boolean)
                _Selector.NumTiersEnabled = value
            End Set
        End Property

        <Browsable(True), Category("Comportement du contrôle")>
        Public Property MaxLength As Integer
            Get
                Return _Selector.MaxLength
            End Get
            Set(value As Integer)
                _Selector.MaxLength = value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the property grid, so it is set in code only; the identifier is passed
        ''' straight to the inner selector.
        ''' </summary>
        <Browsable(False)>
        Public Property NumeroTiers As IdentifiantTiers
            Get
                Return _Selector.NumeroTiers
            End Get
            Set(value As IdentifiantTiers)
                _Selector.NumeroTiers = value
            End Set
        End Property

        <Browsable(False)>
        Public ReadOnly Property Tiers As Tiers
            Get
                Return _Selector.Tiers
            End Get
        End Property

        Public Sub SelectTypeTiers(eType As TypeTiersEnum)
            _Selector.SelectTypeTiers(eType)
        End Sub

        Public Sub Reset()
            _Selector.Reset()
        End Sub

        ''' <summary>
        ''' Shadows the base Focus so focus goes to the inner selector where the user types, not to
        ''' the container.
        ''' </summary>
        Public Shadows Function Focus() As Boolean
            Return _Selector.Focus()
        End Function

        ''' <summary>
        ''' Each forwarded event carries the wrapper as sender and empty arguments, so handlers must
        ''' read the Tiers property to see what was loaded.
        ''' </summary>
        Private Sub Selector_TiersLoading(sender As Object, e As TiersEventArgs) Handles _Selector.TiersLoading
            RaiseEvent NouvelleRecherche(Me, EventArgs.Empty)
        End Sub

        Private Sub Selector_TiersLoaded(sender As Object, e As TiersEventArgs) Handles _Selector.TiersLoaded
            RaiseEvent RechercheTrouve(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Not-found and erased share one handler, so a form receiving RechercheNonTrouve cannot
        ''' tell the two cases apart.
        ''' </summary>
        Private Sub Selector_TiersNotFound(sender As Object, e As TiersEventArgs) Handles _Selector.TiersNotFound, _Selector.TiersErased
            RaiseEvent RechercheNonTrouve(Me, EventArgs.Empty)
        End Sub

    End Class

End Namespace
