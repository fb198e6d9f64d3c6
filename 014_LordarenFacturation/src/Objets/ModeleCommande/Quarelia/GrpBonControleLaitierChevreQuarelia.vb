Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonControleLaitierChevreQuarelia
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            ' GetExecutingAssembly gives the assembly that holds this class, not the caller's.
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierChevreQuarelia.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonControleLaitierChevreQuarelia(bon)
        End Function

#End Region

    End Class


End Namespace
