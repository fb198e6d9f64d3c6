Namespace Objets.ModeleCommande.Quarelia

    ''' <summary>
    ''' Reads AnalysesFourrageQuarelia.xml from this assembly and turns each loaded form into a
    ''' BonAnalysesFourrageQuarelia.
    ''' </summary>
    Public NotInheritable Class GrpBonAnalysesFourrageQuarelia

        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AnalysesFourrageQuarelia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New Lordaren.Facturation.Objets.ModeleCommande.Quarelia.BonAnalysesFourrageQuarelia(bon)
        End Function

    End Class

End Namespace
