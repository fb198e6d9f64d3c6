Namespace Editions.Documents.ManifElevage

    ''' <summary>[Modèle 68] Pancarte - Race Charolaise</summary>
    Friend NotInheritable Class Doc_ManifElevage_PanneauxCharolaise68
        Inherits Doc_ManifElevage_Base_Pancarte68

        Public Sub New()
            ' The title becomes Description, and the file name is appended to
            ' ModeleDirectory\ManifElevage\ when documents are loaded.
            MyBase.New("[Modèle 68] Pancarte - Race Charolaise", "Pancarte Charolaise 68.doc")
        End Sub
    End Class

End Namespace
