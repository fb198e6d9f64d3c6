' Print-mailing entry for the Montbéliarde model 68 placard. It builds a new
' Grp_PanneauxMontbeliarde68 for the base and returns its fixed texts: A3 landscape, every
' category and breed 46 only.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.GroupeDocuments.ManifElevage

Namespace Editions.Publipostages.ManifElevage
    Public NotInheritable Class PanneauxMontbeliarde68
        Inherits PanneauBovinBasePublipostage

        Public Sub New()
            MyBase.New(New Grp_PanneauxMontbeliarde68())
        End Sub

        Public Overrides ReadOnly Property FormatPapier() As String
            Get
                Return "A3 Paysage"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeImpression() As String
            Get
                ' Among the entries here it is the only one that allows black-and-white printing;
                ' all the others state colour.
                Return "Noir/blanc ou Couleur"
            End Get
        End Property

        Public Overrides ReadOnly Property ImageExemple() As System.Drawing.Bitmap
            Get
                Return My.Resources.ImagesPanneaux.Panneaux_Montbeliearde68
            End Get
        End Property

        Public Overrides ReadOnly Property CategoriesPossibles() As String
            Get
                Return "Toutes catégories d'animaux"
            End Get
        End Property
        ''' <summary>
        ''' The breed is given by code, and this class only reports it without filtering animals.
        ''' </summary>
        Public Overrides ReadOnly Property RacesPossibles() As String
            Get
                Return "Race 46 uniquement"
            End Get
        End Property
    End Class
End Namespace
