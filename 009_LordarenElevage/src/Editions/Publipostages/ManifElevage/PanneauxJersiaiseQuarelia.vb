' Describes the Quarelia Jersiaise placard for selection through fixed texts: A4 landscape,
' colour, every animal category and the Jersiaise breed only, with the Panneaux_JersiaiseOS sample
' picture.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.GroupeDocuments.ManifElevage

Namespace Editions.Publipostages.ManifElevage
    ''' <summary>
    ''' Quarelia Jersiaise placard entry, bound to Grp_PanneauxJersiaiseQuarelia (model code 11).
    ''' </summary>
    Public NotInheritable Class PanneauxJersiaiseQuarelia
        Inherits PanneauBovinBasePublipostage

        Public Sub New()
            MyBase.New(New Grp_PanneauxJersiaiseQuarelia())
        End Sub

        Public Overrides ReadOnly Property FormatPapier() As String
            Get
                ' A4, unlike the A3 used by the model 68 entries.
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
                Return My.Resources.ImagesPanneaux.Panneaux_JersiaiseOS
            End Get
        End Property

        Public Overrides ReadOnly Property CategoriesPossibles() As String
            Get
                Return "Toutes catégories d'animaux"
            End Get
        End Property
        ''' <summary>
        ''' Names the breed by label, where the Holstein and Montbéliarde entries give a breed code;
        ''' the class itself filters nothing.
        ''' </summary>
        Public Overrides ReadOnly Property RacesPossibles() As String
            Get
                Return "Race Jersiaise uniquement"
            End Get
        End Property
    End Class
End Namespace
