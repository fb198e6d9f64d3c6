Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' Two links, "Tout" and "Aucun", that ask the form to select all or none of the elements of
    ''' the list it is linked to; they are usable while that list holds elements.
    ''' </summary>
    Public Class MultiSelect
        Inherits KryptonUserControl

        Private ReadOnly _LnkAll As LinkLabel
        Private ReadOnly _LnkNone As LinkLabel
        Private _LinkedElementsCount As Integer

        Public Event SelectAll As EventHandler
        Public Event SelectNone As EventHandler

        Public Sub New()
            _LnkAll = New LinkLabel With {.Text = "Tout", .AutoSize = True, .Dock = DockStyle.Left}
            _LnkNone = New LinkLabel With {.Text = "Aucun", .AutoSize = True, .Dock = DockStyle.Left}
            Controls.Add(_LnkNone)
            Controls.Add(_LnkAll)
            AddHandler _LnkAll.LinkClicked, Sub(s, e) RaiseEvent SelectAll(Me, EventArgs.Empty)
            AddHandler _LnkNone.LinkClicked, Sub(s, e) RaiseEvent SelectNone(Me, EventArgs.Empty)
            Size = New Size(90, 18)
            LinkedElementsCount = 0
        End Sub

        ''' <summary>Number of elements in the linked list; the links are usable when it is above 0.</summary>
        Public Property LinkedElementsCount As Integer
            Get
                Return _LinkedElementsCount
            End Get
            Set(value As Integer)
                _LinkedElementsCount = value
                _LnkAll.Enabled = value > 0
                _LnkNone.Enabled = value > 0
            End Set
        End Property

    End Class

End Namespace
