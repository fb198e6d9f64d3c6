Namespace Editions.Documents.ManifElevage

    ''' <summary>[Modèle 68] Pancarte - Race Prim'Holstein</summary>
    Friend NotInheritable Class Doc_ManifElevage_PanneauxHolstein68
        Inherits Doc_ManifElevage_Base_Pancarte68

        Public Sub New()
            ' No race filter is applied, so every animal passed gets a copy of this Prim'Holstein
            ' template.
            MyBase.New("[Modèle 68] Pancarte - Race Prim'Holstein", "Pancarte PrimHolstein 68.doc")
        End Sub
    End Class

End Namespace
