Namespace Editions.Documents.ManifElevage

    ''' <summary>[Modèle 68] Pancarte - Race Vosgienne</summary>
    Friend NotInheritable Class Doc_ManifElevage_PanneauxVosgienne68
        Inherits Doc_ManifElevage_Base_Pancarte68

        Public Sub New()
            ' Both strings are stored read-only by the base and never change after construction.
            MyBase.New("[Modèle 68] Pancarte - Race Vosgienne", "Pancarte Vosgienne 68.doc")
        End Sub
    End Class

End Namespace
