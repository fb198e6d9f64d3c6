Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonControleMachineATraireQuarelia
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleMachineATraireQuarelia.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' Builds a new object each time, with no check of the argument.
            Return New BonControleMachineATraireQuarelia(bon)
        End Function

#End Region

    End Class


End Namespace
