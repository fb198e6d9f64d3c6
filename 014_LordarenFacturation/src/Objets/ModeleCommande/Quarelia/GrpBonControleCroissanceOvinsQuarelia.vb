Namespace Objets.ModeleCommande.Quarelia

    ''' <summary>
    ''' Reads ControleCroissanceOvinsQuarelia.xml from this assembly and turns each loaded form into a
    ''' BonControleCroissanceOvinsQuarelia.
    ''' </summary>
    Public NotInheritable Class GrpBonControleCroissanceOvinsQuarelia

        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleCroissanceOvinsQuarelia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New Lordaren.Facturation.Objets.ModeleCommande.Quarelia.BonControleCroissanceOvinsQuarelia(bon)
        End Function

    End Class

End Namespace
