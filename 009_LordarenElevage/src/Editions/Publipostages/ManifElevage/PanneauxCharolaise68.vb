' Print-mailing entry for the Charolaise model 68 placard. The constructor hands a new
' Grp_PanneauxCharolaise68 to PanneauBovinBasePublipostage. The overrides return fixed texts and a
' sample picture that describe the placard: A3 landscape, colour and every animal category.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.GroupeDocuments.ManifElevage

Namespace Editions.Publipostages.ManifElevage
    Public NotInheritable Class PanneauxCharolaise68
        Inherits PanneauBovinBasePublipostage

        Public Sub New()
            ' Each entry builds its own group, so two entries never share one group instance.
            MyBase.New(New Grp_PanneauxCharolaise68())
        End Sub

        Public Overrides ReadOnly Property FormatPapier() As String
            Get
                ' Like the other model 68 entries here; the model 67 and Quarelia entries use A4.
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
                ' The sample picture is read from the ImagesPanneaux resources compiled into the
                ' assembly.
                Return My.Resources.ImagesPanneaux.Panneaux_Charolaise68
            End Get
        End Property

        Public Overrides ReadOnly Property CategoriesPossibles() As String
            Get
                Return "Toutes catégories d'animaux"
            End Get
        End Property
        ''' <summary>
        ''' Accepts every breed, unlike the Holstein, Montbéliarde and Quarelia Jersiaise entries,
        ''' which name one breed.
        ''' </summary>
        Public Overrides ReadOnly Property RacesPossibles() As String
            Get
                Return "Toutes races"
            End Get
        End Property
    End Class
End Namespace
