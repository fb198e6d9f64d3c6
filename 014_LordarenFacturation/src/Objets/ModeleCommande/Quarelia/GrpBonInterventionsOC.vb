Imports Lordaren.Elevage.Quarelia
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonInterventionsOC
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "InterventionsOC.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' Each call yields a new BonInterventionsOC built from bon. There is no check for
            ' Nothing here.
            Return New BonInterventionsOC(bon)
        End Function

#End Region

    End Class

End Namespace
