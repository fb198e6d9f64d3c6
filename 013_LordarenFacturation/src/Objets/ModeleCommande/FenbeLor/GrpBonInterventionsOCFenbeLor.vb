Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from InterventionsOCFenbeLor.xml in this assembly is wrapped as a
    ''' BonInterventionsOCFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonInterventionsOCFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "InterventionsOCFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonInterventionsOCFenbeLor(bon)
        End Function

    End Class
End Namespace
