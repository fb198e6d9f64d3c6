Imports Lordaren.Elevage.Quarelia
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonEtatCivilBovinAdnQuarelia
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "EtatCivilBovinAdnQuarelia.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' Each call builds a new object, and bon is not checked.
            Return New BonEtatCivilBovinAdnQuarelia(bon)
        End Function
#End Region

    End Class


End Namespace
