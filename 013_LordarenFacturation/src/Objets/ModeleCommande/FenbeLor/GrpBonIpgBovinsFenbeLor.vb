Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from IpgBovinsFenbeLor.xml in this assembly is wrapped as a
    ''' BonIpgBovinsFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonIpgBovinsFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "IpgBovinsFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonIpgBovinsFenbeLor(bon)
        End Function

    End Class
End Namespace
