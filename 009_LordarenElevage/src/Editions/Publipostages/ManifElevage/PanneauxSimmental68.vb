Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.GroupeDocuments.ManifElevage

Namespace Editions.Publipostages.ManifElevage
    ''' <summary>
    ''' Selectable entry for the model 68 Simmental placard, bound to Grp_PanneauxSimmental68 (model
    ''' code 7).
    ''' </summary>
    Public NotInheritable Class PanneauxSimmental68
        Inherits PanneauBovinBasePublipostage

        ''' <summary>
        ''' Each instance builds its own new document group and passes it to the base class, so no
        ''' group object is shared between entries.
        ''' </summary>
        Public Sub New()
            MyBase.New(New Grp_PanneauxSimmental68())
        End Sub

        ''' <summary>
        ''' Returns fixed display text for the paper format, independent of the document group or
        ''' any animal data.
        ''' </summary>
        Public Overrides ReadOnly Property FormatPapier() As String
            Get
                Return "A3 Paysage"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeImpression() As String
            Get
                ' The only entry that prints in black and white alone.
                Return "Noir et blanc"
            End Get
        End Property

        ''' <summary>
        ''' The preview bitmap is taken from the project's embedded image resources rather than
        ''' generated from the document group.
        ''' </summary>
        Public Overrides ReadOnly Property ImageExemple() As System.Drawing.Bitmap
            Get
                Return My.Resources.ImagesPanneaux.Panneaux_Simmental68
            End Get
        End Property

        ''' <summary>
        ''' The category and breed properties return fixed wording that names no restriction, rather
        ''' than a list of specific categories or breeds.
        ''' </summary>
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
    End Class
End Namespace
