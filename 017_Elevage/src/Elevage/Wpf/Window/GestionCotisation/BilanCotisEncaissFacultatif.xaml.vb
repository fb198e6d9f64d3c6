' Window whose constructor only loads its XAML-declared content, inheriting all other behaviour
' from BaseWindow.
Option Explicit On
Option Strict On

Imports System.Windows
Imports System.Windows.Controls
Imports GallaTor.UI.Wpf.Core

Namespace Elevage.Wpf.Window.GestionCotisation
    Public Class BilanCotisEncaissFacultatif : Inherits BaseWindow

        Public Sub New()
            Call Me.InitializeComponent()
        End Sub

    End Class
End Namespace
