' Builds a group of bovine intervention order forms. It pairs InterventionsBovins.xml with this
' assembly and rebuilds each BonCommande as a BonInterventionsBovins.
Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonInterventionsBovins
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "InterventionsBovins.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' Returns a new wrapper every call. The argument is not checked here.
            Return New BonInterventionsBovins(bon)
        End Function

#End Region

    End Class
End Namespace
