Namespace Objets.ModeleCommande.Quarelia

    ''' <summary>
    ''' Reads AppuiTechPorcsQuarelia.xml from this assembly and turns each loaded form into a
    ''' BonAppuiTechPorcsQuarelia.
    ''' </summary>
    Public NotInheritable Class GrpBonAppuiTechPorcsQuarelia

        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AppuiTechPorcsQuarelia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New Lordaren.Facturation.Objets.ModeleCommande.Quarelia.BonAppuiTechPorcsQuarelia(bon)
        End Function

    End Class

End Namespace
