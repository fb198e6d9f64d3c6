Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from IpgOvinsCaprinsFenbeLor.xml in this assembly is wrapped as a
    ''' BonIpgOvinsCaprinsFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonIpgOvinsCaprinsFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "IpgOvinsCaprinsFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonIpgOvinsCaprinsFenbeLor(bon)
        End Function

    End Class
End Namespace
