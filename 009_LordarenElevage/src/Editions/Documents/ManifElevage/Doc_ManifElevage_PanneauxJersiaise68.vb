Namespace Editions.Documents.ManifElevage

    ''' <summary>[Vieux modèle 68] Pancarte - Race Jersiaise</summary>
    Friend NotInheritable Class Doc_ManifElevage_PanneauxJersiaise68
        Inherits Doc_ManifElevage_Base_Pancarte68

        Public Sub New()
            ' The old model 68 Jersiaise template; the Quarelia Jersiaise placard uses a separate
            ' file through the same base.
            MyBase.New("[Vieux modèle 68] Pancarte - Race Jersiaise", "Pancarte Jersiaise 68.doc")
        End Sub
    End Class

End Namespace
