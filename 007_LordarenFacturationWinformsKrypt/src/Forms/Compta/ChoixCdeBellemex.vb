' Shows a caller-supplied collection of Bellemex orders through a binding source, lets the user
' open the selected order's web link, and reports the order count in the status bar. On load,
' CompteElements and then MajBoutons run. The OnCompteElements override writes the count and also
' refreshes the button. MajBoutons reads the binding source's current item on each call, so the
' button follows the selection state at that moment.
Option Explicit On
Option Strict On
Imports Lordaren.Bellemex.Objets

Namespace Forms.Compta
  Public NotInheritable Class ChoixCdeBellemex
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Private ReadOnly _Commandes As CommandeBellemexCollection

    ''' <summary>
    ''' InitializeComponent runs first so that dbindCommandes exists before its DataSource is set. A
    ''' null argument is therefore rejected only after the controls have been built.
    ''' </summary>
    Public Sub New(ByVal commandes As CommandeBellemexCollection)
      Me.InitializeComponent()

      If commandes Is Nothing Then Throw New ArgumentNullException("commandes")
      Me._Commandes = commandes
      Me.dbindCommandes.DataSource = commandes

    End Sub

#Region "Form Events"
    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      Me.CompteElements()
      Me.MajBoutons()
    End Sub

#End Region

#Region "Controls events"
    ''' <summary>
    ''' Event Fermer
    ''' </summary>
    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFermer.Click
      Me.Close()
    End Sub

    Private Sub btnLinkCdeBellemex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLinkCdeBellemex.Click
      ' Current is Nothing when the list is empty, so no link is opened then.
      Dim cde As CommandeBellemex = DirectCast(Me.dbindCommandes.Current, CommandeBellemex)
      If cde Is Nothing = False Then
        ' The Using block disposes whatever OpenUrl returns immediately, so only the side effect
        ' of opening the link is kept.
        Using GallaTor.Common.Navigateur.OpenUrl(cde.LienHttpBellemex)
        End Using
      End If
    End Sub
#End Region


#Region "Boutons"
    Private Sub MajBoutons()
      Dim cde As CommandeBellemex = DirectCast(Me.dbindCommandes.Current, CommandeBellemex)

      ' With an empty collection there is no current item, and the button stays disabled.
      Me.btnLinkCdeBellemex.Enabled = (cde Is Nothing = False)
    End Sub
#End Region


#Region "Pied de la page"
    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
      MyBase.OnCompteElements(e)
      ' The count comes from the stored collection rather than from the binding source.
      Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb commandes Bellemex : {0}", Me._Commandes.Count)
      Me.MajBoutons()
    End Sub

#End Region

    Private Sub dBindFactures_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
      MajBoutons()
    End Sub

  End Class
End Namespace
