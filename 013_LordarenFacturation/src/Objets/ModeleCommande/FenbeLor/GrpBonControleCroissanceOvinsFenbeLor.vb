Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from ControleCroissanceOvinsFenbeLor.xml in this assembly is wrapped as a
    ''' BonControleCroissanceOvinsFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonControleCroissanceOvinsFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleCroissanceOvinsFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonControleCroissanceOvinsFenbeLor(bon)
        End Function

    End Class
End Namespace
