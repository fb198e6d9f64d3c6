Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from IpgPorcinsFenbeLor.xml in this assembly is wrapped as a
    ''' BonIpgPorcinsFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonIpgPorcinsFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "IpgPorcinsFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonIpgPorcinsFenbeLor(bon)
        End Function

    End Class
End Namespace
