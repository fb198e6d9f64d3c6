Option Explicit On
Option Strict On

Imports Lordaren.Elevage.Objets.Statistiques
Imports GallaTor.Extensions

Namespace Elevage.Winforms.Krypton.Forms.Statistiques
''' -----------------------------------------------------------------------
''' <summary>
''' Formulaire de visualisation détaillée d'un effectif calculé : catégories comptabilisées et bovins rattachés.
''' </summary>
''' <remarks>Cette fenêtre ne permet pas de modifier les données.</remarks>
''' -----------------------------------------------------------------------
Public Class DetailEffectifCategorie
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Private ReadOnly _Effectif As Effectif

#Region " Constructeur "

    Public Sub New(ByVal eff As Effectif)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Traitements déplacés dans le gestionnaire d'événement Load
        'afin de permettre l'affichage d'un message d'attente.

        'Initialisation du décompte
        If (eff Is Nothing) Then Throw New ArgumentNullException(NameOf(eff))
        Me._Effectif = eff

        'Titre et Texte par défaut
        Me.BanniereTitre = "Visualisation détaillée des bovins du cheptel " & Me._Effectif.Cheptel.FormattedNumeroTiers & " - " & Me._Effectif.DateEffectif.ToShortDateString
        Me.BanniereTexte = "Cette fenêtre affiche les catégories comptabilisées et les bovins qui sont rattachés à chaque catégorie."

    End Sub

#End Region

#Region " Evènements du formulaire "

    Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        'Assignation de la source de données au BindingSource
        Me.dBind_Effectif.DataSource = Me._Effectif
        Me.dBind_Effectif.ResetBindings(False)

        'Initialisation du control dédié aux filtres
        Dim liste As New GallaTor.UI.Specialized.IntegerComboItemCollection
        '' Ici, on ajoute uniquement si des pensions sont présentes

        liste.Add(1, "Tout les bovins", 1)
        ' Filter 2 can only be chosen when the herd has boarded animals.
        If (Me._Effectif.HasPension) Then liste.Add(2, "Uniquement les pensions", 2)
        Me.cmbFiltre.Initialize(liste)

        'Affichage du décompte
        Me.MajDecompte()

    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()

    End Sub

    Private Sub cmbFiltre_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFiltre.ValueChanged
        Me.MajDecompte()
    End Sub

    ''' <summary>
    ''' Binds the category grid to the list chosen by the filter and shows its total. The total is
    ''' summed from the category counts, so categories of 12 and 5 animals give 17.
    ''' </summary>
    Private Sub MajDecompte()

        Dim nbBov As Integer = 0

        If (Me.cmbFiltre.SelectedModel IsNot Nothing) Then

            'Détermine le type de filtrage
            Dim filtre As Integer = CType(Me.cmbFiltre.SelectedModel, Integer)

            Select Case filtre
                Case 1
                    ' The DataMember must stay equal to a property name of Effectif. The animal
                    ' grid's source is chained to this one through "Bovins", so switching lists
                    ' also switches the animals shown.
                    Me.dBind_Categories.DataMember = "DecompteTout"

                    For Each eff As EffectifDetailCategorie In Me._Effectif.DecompteTout
                        nbBov = nbBov + eff.NombreBovins
                    Next

                Case 2
                    Me.dBind_Categories.DataMember = "DecomptePensionUniquement"

                    For Each eff As EffectifDetailCategorie In Me._Effectif.DecomptePensionUniquement
                        nbBov = nbBov + eff.NombreBovins
                    Next
            End Select

        Else
            ' With no selection, the view falls back to all animals.
            Me.dBind_Categories.DataMember = "DecompteTout"

            For Each eff As EffectifDetailCategorie In Me._Effectif.DecompteTout
                nbBov = nbBov + eff.NombreBovins
            Next

        End If

        Me.Txt_NbBov.Text = nbBov.ToNumberString
        ' Refreshes the category grid, and through it the animal grid.
        Me.dBind_Categories.ResetBindings(False)

    End Sub

#End Region

End Class

End Namespace
