Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton

Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.References

Namespace Elevage.Winforms.Krypton.Forms.Ipg

    ''' <summary>
    ''' Consultation de l'équarrisseur d'un cheptel : l'établissement d'équarrissage rattaché, à la
    ''' date choisie, à la commune du cheptel, avec ses coordonnées et ses documents.
    ''' </summary>
    Partial Public NotInheritable Class ConsultEqua
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            txtDtRech.Value = Date.Today

        End Sub

        Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
            Me.Close()
        End Sub

        Private Sub btnRechercher_Click(sender As Object, e As EventArgs) Handles btnRechercher.Click

            ' The commune is read from the first five characters of the herd number.
            If txtNumCheptel.Text.Trim().Length < 5 Then
                UserMessage.MessageCritical("Cheptel non défini", "Le numéro de cheptel saisi n'est pas valide.")
                Return
            End If

            Me.CursorSetHourglass()
            Dim commune = EquarissageCommune.Load(New IdentifiantCheptel("FR", txtNumCheptel.Text.Trim()), txtDtRech.Value)
            Dim etab As EquarissageEtablissement = If(commune Is Nothing, Nothing, commune.EtablissementEquarissage)
            dBindEtablissement.DataSource = If(etab, CObj(GetType(EquarissageEtablissement)))
            dBindDocuments.DataSource = If(etab Is Nothing, CObj(GetType(EquarissageDocument)), etab.Documents)
            Me.CursorSetDefaut()

            If etab Is Nothing Then
                UserMessage.MessageInformation("Aucun équarrisseur", "Aucun établissement d'équarrissage n'est rattaché à la commune de ce cheptel à cette date.")
            End If

        End Sub

        Private Sub lnkSiteWeb_LinkClicked(sender As Object, e As EventArgs) Handles lnkSiteWeb.LinkClicked

            Dim etab = TryCast(dBindEtablissement.Current, EquarissageEtablissement)
            If etab Is Nothing OrElse etab.LienHttpSiteWeb Is Nothing Then Return

            Using GallaTor.Common.Navigateur.OpenUrl(etab.LienHttpSiteWeb)
            End Using

        End Sub

    End Class

End Namespace
