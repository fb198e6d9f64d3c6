Imports System.IO

Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>
    ''' A labeled text box holding a file name, with a "..." button that picks an existing file
    ''' through an open-file dialog.
    ''' </summary>
    Public Class LabeledOpenFileTextBox
        Inherits LabeledTextBox

        Private ReadOnly _Browse As Button

        ''' <summary>Raised whenever the file name changes, typed or picked.</summary>
        Public Event FileChanged As EventHandler

        Public Sub New()
            _Browse = New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 24}
            Controls.Add(_Browse)
            AddHandler _Browse.Click, AddressOf Browse_Click
            AddHandler TextChanged, Sub(s, e) RaiseEvent FileChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Filter of the dialog, as OpenFileDialog.Filter ("Fichier SQL (*.sql)|*.sql").</summary>
        Public Property Filter As String = String.Empty

        Public Property InitialDirectory As String = String.Empty

        Public Property NomFichier As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        ''' <summary>The chosen file, Nothing while no name is given.</summary>
        Public ReadOnly Property Fichier As FileInfo
            Get
                Return If(String.IsNullOrWhiteSpace(NomFichier), Nothing, New FileInfo(NomFichier.Trim))
            End Get
        End Property

        ''' <summary>True when a name is given and that file exists.</summary>
        Public ReadOnly Property FichierIsValid As Boolean
            Get
                Return Fichier IsNot Nothing AndAlso Fichier.Exists
            End Get
        End Property

        Private Sub Browse_Click(sender As Object, e As EventArgs)
            Using dlg As New OpenFileDialog With {.Filter = Filter, .InitialDirectory = InitialDirectory, .CheckFileExists = True}
                If Fichier IsNot Nothing Then dlg.FileName = Fichier.Name
                If dlg.ShowDialog(Me) = DialogResult.OK Then NomFichier = dlg.FileName
            End Using
        End Sub

    End Class

End Namespace
