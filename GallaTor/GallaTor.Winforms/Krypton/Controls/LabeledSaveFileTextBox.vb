Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A labeled text box holding the name of a file to write, with a "..." button that picks it
    ''' through a save-file dialog.
    ''' </summary>
    Public Class LabeledSaveFileTextBox
        Inherits LabeledTextBox

        Private ReadOnly _Browse As Button

        Public Sub New()
            _Browse = New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 24}
            Controls.Add(_Browse)
            AddHandler _Browse.Click, AddressOf Browse_Click
        End Sub

        ''' <summary>Filter of the dialog, as SaveFileDialog.Filter ("Classeur Excel (*.xls)|*.xls").</summary>
        Public Property Filter As String = String.Empty

        Public Property NomFichier As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Private Sub Browse_Click(sender As Object, e As EventArgs)
            Using dlg As New SaveFileDialog With {.Filter = Filter, .FileName = NomFichier}
                If dlg.ShowDialog(Me) = DialogResult.OK Then NomFichier = dlg.FileName
            End Using
        End Sub

    End Class

End Namespace
