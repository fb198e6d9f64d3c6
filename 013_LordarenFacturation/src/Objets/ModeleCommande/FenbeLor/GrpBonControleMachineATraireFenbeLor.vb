Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from ControleMachineATraireFenbeLor.xml in this assembly is wrapped as a
    ''' BonControleMachineATraireFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonControleMachineATraireFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleMachineATraireFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonControleMachineATraireFenbeLor(bon)
        End Function

    End Class
End Namespace
