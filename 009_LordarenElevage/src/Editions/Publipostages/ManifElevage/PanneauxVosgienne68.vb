' Defines one concrete bovine sign mail-merge edition, binding the shared sign behaviour to its
' own document group and supplying its fixed paper format, print mode, preview image and the
' category and breed labels shown for it.
Imports System.Drawing

Namespace Editions.Publipostages.ManifElevage

    Public NotInheritable Class PanneauxVosgienne68
        Inherits PanneauBovinBasePublipostage

        Public Sub New()
            ' The group passed here is the only document group the base edition works with, so
            ' changing it changes which documents are merged for this sign.
            MyBase.New(New GroupeDocuments.ManifElevage.Grp_PanneauxVosgienne68)
        End Sub

#Region "Propriétés spécifiques de l'édition"

        Public Overrides ReadOnly Property FormatPapier() As String
            Get
                Return "A3 Paysage"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeImpression() As String
            Get
                Return "Noir/blanc ou couleur"
            End Get
        End Property

        Public Overrides ReadOnly Property ImageExemple() As Bitmap
            Get
                Return My.Resources.ImagesPanneaux.Panneaux_Vosgienne68
            End Get
        End Property

        Public Overrides ReadOnly Property CategoriesPossibles() As String
            Get
                Return "Toutes catégories d'animaux"
            End Get
        End Property

        Public Overrides ReadOnly Property RacesPossibles() As String
            Get
                Return "Toutes races"
            End Get
        End Property

#End Region

    End Class

End Namespace
