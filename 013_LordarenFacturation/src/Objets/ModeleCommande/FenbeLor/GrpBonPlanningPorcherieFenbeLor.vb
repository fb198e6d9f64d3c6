Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from PlanningPorcherieFenbeLor.xml in this assembly is wrapped as a
    ''' BonPlanningPorcherieFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonPlanningPorcherieFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "PlanningPorcherieFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonPlanningPorcherieFenbeLor(bon)
        End Function

    End Class
End Namespace
