Namespace Editions.Documents.ManifElevage

    ''' <summary>[Modèle 68] Pancarte - Race Salers</summary>
    Friend NotInheritable Class Doc_ManifElevage_PanneauxSalers68
        Inherits Doc_ManifElevage_Base_Pancarte68

        Public Sub New()
            ' The title feeds Description; the template file must sit in the ManifElevage folder
            ' under ModeleDirectory.
            MyBase.New("[Modèle 68] Pancarte - Race Salers", "Pancarte Salers 68.doc")
        End Sub
    End Class

End Namespace
