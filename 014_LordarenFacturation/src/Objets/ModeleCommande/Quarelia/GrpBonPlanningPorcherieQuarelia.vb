' Builds a group of pig-unit planning order forms. It pairs PlanningPorcherieQuarelia.xml with
' this assembly and rebuilds each BonCommande as a BonPlanningPorcherieQuarelia.
Imports Lordaren.Elevage.Quarelia
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonPlanningPorcherieQuarelia
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "PlanningPorcherieQuarelia.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' Each call returns a new object built from bon, with no check made.
            Return New BonPlanningPorcherieQuarelia(bon)
        End Function

#End Region

    End Class

End Namespace
