Namespace Objets.ModeleCommande.Quarelia

    ''' <summary>
    ''' Reads EtatCivilBovinQuarelia.xml from this assembly and turns each loaded form into a
    ''' BonEtatCivilBovinQuarelia.
    ''' </summary>
    Public NotInheritable Class EtatCivilBovinQuarelia

        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "EtatCivilBovinQuarelia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonEtatCivilBovinQuarelia(bon)
        End Function

    End Class

End Namespace
