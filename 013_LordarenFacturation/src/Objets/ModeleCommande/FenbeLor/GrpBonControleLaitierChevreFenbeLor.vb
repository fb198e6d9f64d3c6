Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from ControleLaitierChevreFenbeLor.xml in this assembly is wrapped as a
    ''' BonControleLaitierChevreFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonControleLaitierChevreFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierChevreFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonControleLaitierChevreFenbeLor(bon)
        End Function

    End Class
End Namespace
