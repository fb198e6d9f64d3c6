' Print-mailing entry for the Prim'Holstein model 68 placard. It builds a new
' Grp_PanneauxHolstein68 for the base and returns fixed texts and a sample picture: A3 landscape,
' colour, every category and breed 66 only.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.GroupeDocuments.ManifElevage

Namespace Editions.Publipostages.ManifElevage
    Public NotInheritable Class PanneauxHolstein68
        Inherits PanneauBovinBasePublipostage

        Public Sub New()
            MyBase.New(New Grp_PanneauxHolstein68())
        End Sub

        Public Overrides ReadOnly Property FormatPapier() As String
            Get
                Return "A3 Paysage"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeImpression() As String
            Get
                Return "Couleur"
            End Get
        End Property

        Public Overrides ReadOnly Property ImageExemple() As System.Drawing.Bitmap
            Get
                Return My.Resources.ImagesPanneaux.Panneaux_Holstein68
            End Get
        End Property

        Public Overrides ReadOnly Property CategoriesPossibles() As String
            Get
                Return "Toutes catégories d'animaux"
            End Get
        End Property
        ''' <summary>
        ''' The breed is named by code here, as for Montbéliarde; this class only returns the text
        ''' and filters no animal itself.
        ''' </summary>
        Public Overrides ReadOnly Property RacesPossibles() As String
            Get
                Return "Race 66 uniquement"
            End Get
        End Property
    End Class
End Namespace
