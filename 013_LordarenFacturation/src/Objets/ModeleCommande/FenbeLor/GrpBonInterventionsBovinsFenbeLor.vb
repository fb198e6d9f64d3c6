Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from InterventionsBovinsFenbeLor.xml in this assembly is wrapped as a
    ''' BonInterventionsBovinsFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonInterventionsBovinsFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "InterventionsBovinsFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonInterventionsBovinsFenbeLor(bon)
        End Function

    End Class
End Namespace
