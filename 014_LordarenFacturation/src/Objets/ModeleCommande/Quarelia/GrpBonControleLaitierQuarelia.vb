Namespace Objets.ModeleCommande.Quarelia

    ''' <summary>
    ''' Reads ControleLaitierQuarelia.xml from this assembly and turns each loaded form into a
    ''' BonControleLaitierQuarelia.
    ''' </summary>
    Public NotInheritable Class GrpBonControleLaitierQuarelia

        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierQuarelia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New Lordaren.Facturation.Objets.ModeleCommande.Quarelia.BonControleLaitierQuarelia(bon)
        End Function

    End Class

End Namespace
