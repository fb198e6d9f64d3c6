Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A drop-down list with its caption (<see cref="Titre"/>) on the left, filled with combo items
    ''' (<see cref="GallaTor.UI.Core.ComboItem(Of TId, TDescription)"/>): it shows their Description and
    ''' gives their Id as <see cref="SelectedValue"/> and the object behind them as <see cref="SelectedModel"/>.
    ''' </summary>
    Public Class LabeledComboBox
        Inherits KryptonUserControl

        Private ReadOnly _Label As Label
        Private ReadOnly _Combo As ComboBox

        ''' <summary>Raised when the selected entry changes.</summary>
        Public Event ValueChanged As EventHandler

        Public Sub New()
            ' DropDownList lets the user only pick from the list, never type a value.
            _Combo = New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}
            _Label = New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft}
            ' The Fill combo is added before the Left label: docking lays out the last-added
            ' control first, so the label takes its width on the left and the combo fills the
            ' rest.
            Controls.Add(_Combo)
            Controls.Add(_Label)
            ' Every change of selected index, including those made in code by Initialize,
            ' SelectedValue or SelectFirstItem, is passed on as ValueChanged.
            AddHandler _Combo.SelectedIndexChanged, Sub(s, e) RaiseEvent ValueChanged(Me, EventArgs.Empty)
            Size = New Size(200, 21)
        End Sub

        Public Property Titre As String
            Get
                Return _Label.Text
            End Get
            Set(value As String)
                _Label.Text = value
            End Set
        End Property

        Public Property ShowLabel As Boolean
            Get
                Return _Label.Visible
            End Get
            Set(value As Boolean)
                _Label.Visible = value
            End Set
        End Property

        Public Property ListeEnabled As Boolean
            Get
                Return _Combo.Enabled
            End Get
            Set(value As Boolean)
                _Combo.Enabled = value
            End Set
        End Property

        ''' <summary>Fills the list with <paramref name="items"/> and selects the entry whose Id is <paramref name="selectedValue"/> (else the first).</summary>
        Public Sub Initialize(ByVal items As IEnumerable, Optional ByVal selectedValue As Object = Nothing)
            ' DataSource is cleared first because a combo's Items cannot be cleared while a data
            ' source is set.
            _Combo.DataSource = Nothing
            _Combo.Items.Clear()
            If items IsNot Nothing Then
                ' The items must expose Description and Id; the members are set before the data
                ' source so the binding uses them at once.
                _Combo.DisplayMember = "Description"
                _Combo.ValueMember = "Id"
                ' A ComboBox data source must be a list, so any other sequence is copied into a
                ' List(Of Object); a Nothing items argument leaves the list empty.
                _Combo.DataSource = If(TryCast(items, IList), items.Cast(Of Object)().ToList())
            End If
            If selectedValue IsNot Nothing Then
                Me.SelectedValue = selectedValue
            Else
                SelectFirstItem()
            End If
        End Sub

        Public Sub Clear()
            _Combo.DataSource = Nothing
            _Combo.Items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Combo.Items.Count
            End Get
        End Property

        Public Sub SelectFirstItem()
            If _Combo.Items.Count > 0 Then _Combo.SelectedIndex = 0
        End Sub

        Public ReadOnly Property SelectedItem As Object
            Get
                Return _Combo.SelectedItem
            End Get
        End Property

        <Bindable(True)>
        Public Property SelectedValue As Object
            Get
                Return _Combo.SelectedValue
            End Get
            Set(value As Object)
                ' Nothing clears the selection; any other value is matched against the items' Id
                ' through ValueMember.
                If value Is Nothing Then
                    _Combo.SelectedIndex = -1
                Else
                    _Combo.SelectedValue = value
                End If
            End Set
        End Property

        ''' <summary>The object behind the selected entry (Nothing without a selection).</summary>
        Public ReadOnly Property SelectedModel As Object
            Get
                Dim item As Object = _Combo.SelectedItem
                If item Is Nothing Then Return Nothing
                ' Model is read by late binding, so an item without a Model member fails at run
                ' time, not at compile time.
                Return item.Model
            End Get
        End Property

        Public Function GiveSelectedModel(Of T)() As T
            Dim model As Object = SelectedModel
            ' Without a selection this returns the default of T, which is 0 or similar for value
            ' types.
            If model Is Nothing Then Return Nothing
            Return CType(model, T)
        End Function

        Public Sub ResetBindings()
            Dim cm As CurrencyManager = TryCast(BindingContext(_Combo.DataSource), CurrencyManager)
            ' Refresh makes the combo re-read the bound list after it was changed in place, such
            ' as entries added to the same List.
            If _Combo.DataSource IsNot Nothing AndAlso cm IsNot Nothing Then cm.Refresh()
        End Sub

    End Class

End Namespace
