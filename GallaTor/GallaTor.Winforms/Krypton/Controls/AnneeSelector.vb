Imports GallaTor.Objets.References

Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>A drop-down list of years with its caption (<see cref="Titre"/>).</summary>
    Public Class AnneeSelector
        Inherits KryptonUserControl

        ''' <summary>
        ''' Docked at the left and sized to its text.
        ''' </summary>
        Private ReadOnly _Label As Label
        ''' <summary>
        ''' Fills the width the label leaves. DropDownList allows only the listed years to be
        ''' picked.
        ''' </summary>
        Private ReadOnly _Combo As ComboBox

        ''' <summary>Raised when the selected year changes.</summary>
        Public Event AnneeChanged As EventHandler

        Public Sub New()
            _Combo = New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}
            _Label = New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft, .Text = "Année"}
            ' The fill combo is added first, so it sits at the front of the z-order. Docking then
            ' lays out the label on the left, and the combo takes the rest of the width.
            Controls.Add(_Combo)
            Controls.Add(_Label)
            ' Selection changes made in code, by FillAnnees, SelectFirstItem or the Annee setter,
            ' raise AnneeChanged as well.
            AddHandler _Combo.SelectedIndexChanged, Sub(s, e) RaiseEvent AnneeChanged(Me, EventArgs.Empty)
            Size = New Size(120, 21)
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

        ''' <summary>Order in which <see cref="FillAnnees"/> lists the years (most recent first by default).</summary>
        Public Property AnneesSortDirection As ListSortDirection = ListSortDirection.Descending

        ''' <summary>The selected year, Nothing without one.</summary>
        <Bindable(True)>
        Public Property Annee As Annee
            Get
                ' TryCast yields Nothing when no item is selected.
                Return TryCast(_Combo.SelectedItem, Annee)
            End Get
            Set(value As Annee)
                _Combo.SelectedItem = value
            End Set
        End Property

        ''' <summary>Lists the years from <paramref name="anneeDebut"/> to the current one.</summary>
        Public Sub FillAnnees(ByVal anneeDebut As Integer)
            FillAnnees(Annee.GetAnnees(anneeDebut))
        End Sub

        Public Sub FillAnnees(ByVal anneeDebut As Integer, ByVal anneeFin As Integer)
            FillAnnees(Annee.GetAnnees(anneeDebut, anneeFin))
        End Sub

        ''' <summary>Lists <paramref name="annees"/> and selects the current year when listed, else the first.</summary>
        Public Sub FillAnnees(ByVal annees As IEnumerable(Of Annee))
            ' The list is emptied first, so each call replaces the years instead of adding to
            ' them.
            _Combo.Items.Clear()
            ' Any direction other than Descending sorts ascending. With the default, a list filled
            ' from 2006 has the latest year at the top.
            Dim sorted As IEnumerable(Of Annee) = If(AnneesSortDirection = ListSortDirection.Descending,
                                                      annees.OrderByDescending(Function(a) a.AnneeNumber),
                                                      annees.OrderBy(Function(a) a.AnneeNumber))
            For Each an As Annee In sorted
                _Combo.Items.Add(an)
            Next
            Dim courante As Annee = Annee.CurrentAnnee
            ' Contains uses Annee's equality, so the current year is picked only when it compares
            ' equal to a listed item.
            If _Combo.Items.Contains(courante) Then
                _Combo.SelectedItem = courante
            Else
                ' On an empty list, SelectFirstItem leaves nothing selected, and Annee returns
                ' Nothing.
                SelectFirstItem()
            End If
        End Sub

        Public Sub ClearAnnees()
            _Combo.Items.Clear()
        End Sub

        Public Sub SelectFirstItem()
            ' The guard keeps an empty list from getting SelectedIndex 0, which would throw.
            If _Combo.Items.Count > 0 Then _Combo.SelectedIndex = 0
        End Sub

    End Class

End Namespace
