Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from IpgSangliersFenbeLor.xml in this assembly is wrapped as a
    ''' BonIpgSangliersFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonIpgSangliersFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "IpgSangliersFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonIpgSangliersFenbeLor(bon)
        End Function

    End Class
End Namespace
