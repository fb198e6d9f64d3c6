Imports Lordaren.Facturation.Editions.Documents.DalteRio
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.DalteRio
    ''' <summary>
    ''' Receipt groups set only the model code and the title. Their documents and remaining
    ''' properties come from GrpBaseRecu.
    ''' </summary>
    Friend NotInheritable Class GrpRecu_Bovin
        Inherits GrpBaseRecu


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            ' The second base argument is False for every receipt group except GrpRecu_OvinCaprin.
            MyBase.New(annee, False)
        End Sub

        ''' <summary>
        ''' Returns a fixed literal, so the model code does not depend on the year given to the
        ''' constructor.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 103
            End Get
        End Property

        ''' <summary>
        ''' The title is a constant string; the year reaches only the base class and does not change
        ''' it.
        ''' </summary>
        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Bovins"
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Receipt group for forage analyses. It follows the same pattern as GrpRecu_Bovin and
    ''' overrides only the model code and the title.
    ''' </summary>
    Friend NotInheritable Class GrpRecu_AnalyseFourrage
        Inherits GrpBaseRecu


        ''' <summary>
        ''' Forwards the year unchanged along with the False flag shared by its sibling groups.
        ''' </summary>
        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee, False)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' Model codes differ between receipt groups: 103, 4101, 4102, 4103, 9101, 1101 and
                ' 2101.
                Return 4103
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Analyses Fourrages"
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Receipt group for dairy control. Apart from the model code and the title, everything comes
    ''' from GrpBaseRecu.
    ''' </summary>
    Friend NotInheritable Class GrpRecu_ControleLaitier
        Inherits GrpBaseRecu


        ''' <summary>
        ''' Same base call as the other False-flag receipt groups. The year is passed through
        ''' unchanged.
        ''' </summary>
        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee, False)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 4101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Contrôle Laitier"
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Receipt group titled "Contrôle M.A.T". Its model code sits next to the dairy-control code,
    ''' 4101.
    ''' </summary>
    Friend NotInheritable Class GrpRecu_ControleMAT
        Inherits GrpBaseRecu


        ''' <summary>
        ''' Forwards the year with the False flag, like the other receipt groups except
        ''' GrpRecu_OvinCaprin.
        ''' </summary>
        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee, False)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 4102
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Contrôle M.A.T"
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Receipt group for miscellaneous items. Its model code, 9101, stands apart from the 4100
    ''' range used by the control and analysis groups.
    ''' </summary>
    Friend NotInheritable Class GrpRecu_Divers
        Inherits GrpBaseRecu


        ''' <summary>
        ''' Same base call pattern, with the year forwarded and the flag set to False.
        ''' </summary>
        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee, False)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 9101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Divers"
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Sheep and goat receipt group. Its constructor flag is the only thing that makes GrpBaseRecu
    ''' treat it differently from its siblings.
    ''' </summary>
    Friend NotInheritable Class GrpRecu_OvinCaprin
        Inherits GrpBaseRecu


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            ' The only receipt group passing True. Keep this in mind when copying a receipt group
            ' as a template.
            MyBase.New(annee, True)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 1101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Ovins/Caprins"
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Pig receipt group. Its model code, 2101, differs from the 2201 code of the pig order-form
    ''' group.
    ''' </summary>
    Friend NotInheritable Class GrpRecu_Porcins
        Inherits GrpBaseRecu


        ''' <summary>
        ''' Forwards the year with the False flag, matching every receipt group except the sheep and
        ''' goat one.
        ''' </summary>
        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee, False)
        End Sub

        ''' <summary>
        ''' Returns a fixed literal that the year passed to the constructor does not affect.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 2101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Porcins"
            End Get
        End Property

    End Class

End Namespace
