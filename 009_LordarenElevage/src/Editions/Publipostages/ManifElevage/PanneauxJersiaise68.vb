Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.GroupeDocuments.ManifElevage

Namespace Editions.Publipostages.ManifElevage
    ''' <summary>
    ''' Entry for the old model 68 Jersiaise placard. Its group title tells users not to use it any
    ''' more; the Quarelia entry is the other Jersiaise choice.
    ''' </summary>
    Public NotInheritable Class PanneauxJersiaise68
        Inherits PanneauBovinBasePublipostage

        Public Sub New()
            MyBase.New(New Grp_PanneauxJersiaise68())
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
                Return My.Resources.ImagesPanneaux.Panneaux_Jersiaise68
            End Get
        End Property

        Public Overrides ReadOnly Property CategoriesPossibles() As String
            Get
                Return "Toutes catégories d'animaux"
            End Get
        End Property
        ''' <summary>
        ''' Accepts every breed, whereas the Quarelia Jersiaise entry states Jersiaise only.
        ''' </summary>
        Public Overrides ReadOnly Property RacesPossibles() As String
            Get
                Return "Toutes races"
            End Get
        End Property
    End Class
End Namespace
