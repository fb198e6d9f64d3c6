Namespace Editions.Documents.ManifElevage

    ''' <summary>[Modèle 68] Pancarte - Race Simmental</summary>
    Friend NotInheritable Class Doc_ManifElevage_PanneauxSimmental68
        Inherits Doc_ManifElevage_Base_Pancarte68

        Public Sub New()
            ' No filter is overridden, so every animal passed gets this Simmental template filled
            ' with the common fields.
            MyBase.New("[Modèle 68] Pancarte - Race Simmental", "Pancarte Simmental 68.doc")
        End Sub
    End Class

End Namespace
