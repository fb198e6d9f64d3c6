' Print-mailing entry for the model 67 breed-dependent placards. Its single group,
' Grp_PanneauxRaciaux67, carries twenty documents. The overrides describe the entry as colour,
' every animal category and every breed, and supply a sample picture.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.GroupeDocuments.ManifElevage

Namespace Editions.Publipostages.ManifElevage
    Public NotInheritable Class PanneauxRaciaux67
        Inherits PanneauBovinBasePublipostage

        Public Sub New()
            ' The twenty documents behind this one entry come in through Grp_PanneauxRaciaux67.
            MyBase.New(New Grp_PanneauxRaciaux67())
        End Sub

        Public Overrides ReadOnly Property FormatPapier() As String
            Get
                ' A4 landscape like the Quarelia Jersiaise entry, while the model 68 breed placards
                ' use A3.
                Return "A4 Paysage"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeImpression() As String
            Get
                Return "Couleur"
            End Get
        End Property

        Public Overrides ReadOnly Property ImageExemple() As System.Drawing.Bitmap
            Get
                Return My.Resources.ImagesPanneaux.Panneaux_Raciaux67
            End Get
        End Property

        Public Overrides ReadOnly Property CategoriesPossibles() As String
            Get
                Return "Toutes catégories d'animaux"
            End Get
        End Property
        Public Overrides ReadOnly Property RacesPossibles() As String
            Get
                ' Every breed is offered here because the group holds both breed-coded and
                ' non-breed documents.
                Return "Toutes races"
            End Get
        End Property
    End Class
End Namespace
