Namespace Editions.Documents.ManifElevage

    ''' <summary>[Modèle 68] Pancarte - Race Limousine</summary>
    Friend NotInheritable Class Doc_ManifElevage_PanneauxLimousine68
        Inherits Doc_ManifElevage_Base_Pancarte68

        Public Sub New()
            ' The title is returned by Description, and the file is looked up under
            ' ModeleDirectory\ManifElevage when loading.
            MyBase.New("[Modèle 68] Pancarte - Race Limousine", "Pancarte Limousine 68.doc")
        End Sub
    End Class

End Namespace
