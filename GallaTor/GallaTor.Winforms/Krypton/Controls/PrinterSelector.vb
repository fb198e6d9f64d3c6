Imports System.Drawing.Printing

Namespace GallaTor.Winforms.Krypton.Controls

    ''' <summary>A drop-down list of the printers installed, the default printer selected, with its caption.</summary>
    Public Class PrinterSelector
        Inherits KryptonUserControl

        Private ReadOnly _Label As Label
        Private ReadOnly _Combo As ComboBox

        Public Sub New()
            _Combo = New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}
            _Label = New Label With {.Dock = DockStyle.Left, .AutoSize = True, .TextAlign = ContentAlignment.MiddleLeft, .Text = "Imprimante"}
            Controls.Add(_Combo)
            Controls.Add(_Label)
            Size = New Size(300, 21)
        End Sub

        ''' <summary>Number of printers listed.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Return _Combo.Items.Count
            End Get
        End Property

        ''' <summary>Name of the selected printer, empty when none is listed.</summary>
        Public ReadOnly Property SelectedPrinterName As String
            Get
                Return If(TryCast(_Combo.SelectedItem, String), String.Empty)
            End Get
        End Property

        ''' <summary>Lists the printers installed and selects the default one (else the first).</summary>
        Public Sub ReloadPrinters()
            _Combo.Items.Clear()
            For Each name As String In PrinterSettings.InstalledPrinters
                _Combo.Items.Add(name)
            Next
            If _Combo.Items.Count = 0 Then Return
            Dim defaultPrinter As String = New PrinterSettings().PrinterName
            Dim index As Integer = _Combo.Items.IndexOf(defaultPrinter)
            _Combo.SelectedIndex = If(index < 0, 0, index)
        End Sub

    End Class

End Namespace
