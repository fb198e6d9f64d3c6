' Lists the given pending-invoicing entries through a binding source, under titles naming the
' given year, and shows the row count in the status bar.
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Namespace Forms.Compta
Public NotInheritable Class DetailOldAFacturer

    Private ReadOnly _Elements As Objets.AttenteFacturationCollection

    Public Sub New(elts As Objets.AttenteFacturationCollection, anneeActuelle As GallaTor.Objets.References.Annee)
        InitializeComponent()
        ' A null year throws before any binding or title is set; elts itself is not checked.
        If anneeActuelle Is Nothing Then Throw New ArgumentNullException(NameOf(anneeActuelle))

        _Elements = elts
        dBindPrestNbToFact.DataSource = _Elements

        Text = "Détail des factures antérieures à {0}".ToFormatInvariant(anneeActuelle.Notation4Chiffres)
        lbl_TitreListeElements.Text = "Liste des factures à faire antérieures à {0}".ToFormatInvariant(anneeActuelle.Notation4Chiffres)
    End Sub

    Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    Protected Overrides Sub OnCompteElements(e As EventArgs)
        MyBase.OnCompteElements(e)
        ' The count comes from the binding source, so it matches the rows bound.
        MyBase.StatusSetInfo(FormIcons.Information, "Nb lignes : {0}", dBindPrestNbToFact.Count)
    End Sub
End Class
End Namespace
