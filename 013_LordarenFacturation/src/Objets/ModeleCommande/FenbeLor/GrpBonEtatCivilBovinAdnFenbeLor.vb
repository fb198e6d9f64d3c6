Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from EtatCivilBovinAdnFenbeLor.xml in this assembly is wrapped as a
    ''' BonEtatCivilBovinAdnFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonEtatCivilBovinAdnFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "EtatCivilBovinAdnFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonEtatCivilBovinAdnFenbeLor(bon)
        End Function

    End Class
End Namespace
