' View model for the window that reports collected payments of optional-payment articles for a
' given contribution. The constructor sets the title and icon, then fills the banner. It loads the
' organisations into a labelled combo box and finally resets and shows the status bar.
Option Explicit On
Option Strict On

Imports System.Windows.Media.Imaging
Imports GallaTor.DesignPatterns.Mvvm
Imports GallaTor.UI.Wpf.Controls
Imports GallaTor.UI.Wpf.ViewModel
Imports Lordaren.InterServices.Objets

Namespace Lordaren.Elevage.Wpf.ViewModel.GestionCotisation
    Public Class BilanCotisEncaissFacultatifVM
        Inherits WindowViewModel

        Public Sub New()
            ' The URI is the resource base path joined directly to the file name, so that path
            ' must already end with a separator.
            MyBase.New(Nothing, "Bilan d'encaissement des cotisations optionnelles", New BitmapImage(New Uri(My.Resources.Resources.ElevageImageRessourcePath & "bilan.png")))

            With MyBase.Banniere
                .Titre = "Bilan d'encaissement des cotisations optionnelles"
                .Description = "Cet écran permet de faire un bilan sur une cotisation donnée de l'encaissement réalisé pour des articles dont le paiement est optionnel."
                .Image = DisplayImage
                .ImageMaxHeight = 90
                .ImageMaxWidth = 90
                .Show = True
            End With

            Dim lstOrganisme As OrganismeCollection = OrganismeCollection.GetOrganismeCollection(False)
            _ComboOrganisme = New LabeledComboBoxViewModel(lstOrganisme)

            ' The list shows each organisation's LibelleLong, but SelectedValue yields its
            ' IdOrganisme, so bindings on the selected value receive the id, not the object.
            With Me.ComboOrganisme
                .ListEnabled = True
                .LabelText = "Organisme"
                .ShowLabel = True
                .DisplayMemberPath = "LibelleLong"
                .SelectedValuePath = NameOf(Organisme.IdOrganisme)
            End With

            ' Resetting first clears any earlier status text before this screen's code is placed
            ' on the right and the bar is shown.
            MyBase.ResetAllStatusInfo()
            MyBase.Status.RightMessage = "BIL_COT_ENC_OPT"
            MyBase.Status.Show = True
        End Sub

        ''' <summary>
        ''' Set only through its backing field in the constructor, so bindings always see the same
        ''' combo instance.
        ''' </summary>
        Public ReadOnly Property ComboOrganisme As LabeledComboBoxViewModel
    End Class
End Namespace
