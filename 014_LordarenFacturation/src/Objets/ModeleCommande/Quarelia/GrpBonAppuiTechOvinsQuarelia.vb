Namespace Objets.ModeleCommande.Quarelia

    ''' <summary>
    ''' Reads AppuiTechOvinsQuarelia.xml from this assembly and turns each loaded form into a
    ''' BonAppuiTechOvinsQuarelia.
    ''' </summary>
    Public NotInheritable Class GrpBonAppuiTechOvinsQuarelia

        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AppuiTechOvinsQuarelia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New Lordaren.Facturation.Objets.ModeleCommande.Quarelia.BonAppuiTechOvinsQuarelia(bon)
        End Function

    End Class

End Namespace
