Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports Lordaren.Facturation.Objets

Namespace Facturation.Objets.ModeleCommande.GaldeNia
    ''' <summary>
    ''' The 2021 group and the group below differ only in layout file. Both share
    ''' BonInterventionsOCGaldeNia.
    ''' </summary>
    Public NotInheritable Class GrpBonInterventionsOCGaldeNia2021
        Inherits BaseGroupeBons

        Public Sub New()
            ' The resource name is matched as a literal string, so a typo fails only when the base
            ' class loads it, not at compile time.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "InterventionsOCGaldeNia2021.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            ' Returns the OC wrapper typed as BonCommande; beyond choosing the layout and the
            ' wrapper, this group adds no behaviour of its own.
            Return New BonInterventionsOCGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonInterventionsOCGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            ' The non-2021 layout comes from the same executing assembly as the group above.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "InterventionsOCGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonInterventionsOCGaldeNia(bon)
        End Function
    End Class
End Namespace
