Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Editions.Publipostages.GaldeNia
Imports Lordaren.Facturation.Objets

Namespace Facturation.Objets.ModeleCommande.GaldeNia
    ''' <summary>
    ''' The 2021 group and the group below differ only in layout file. Both wrap orders in
    ''' BonInterventionsBovinsGaldeNia, so rule changes hit both.
    ''' </summary>
    Public NotInheritable Class GrpBonInterventionsBovinsGaldeNia2021
        Inherits BaseGroupeBons

        Public Sub New()
            ' The assembly and the resource name are the only inputs; the base class gets no other
            ' sign of which year this group serves.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "InterventionsBovinsGaldeNia2021.xml")

        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            ' A new BonInterventionsBovinsGaldeNia is built on each call around the order it was
            ' given; the 2021 layout plays no part in this step.
            Return New BonInterventionsBovinsGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonInterventionsBovinsGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()

            ' This uses the same assembly as the 2021 group, so both InterventionsBovins layouts
            ' must be embedded in that one assembly under distinct names.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "InterventionsBovinsGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonInterventionsBovinsGaldeNia(bon)
        End Function
    End Class
End Namespace
