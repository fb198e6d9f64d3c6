Namespace Editions.Documents.ManifElevage

    ''' <summary>[Quarelia] Pancarte - Race Jersiaise</summary>
    Friend NotInheritable Class Doc_ManifElevage_PanneauxJersiaiseQuarelia
        Inherits Doc_ManifElevage_Base_Pancarte68

        Public Sub New()
            ' Same base as the model 68 placards; only the title and the Quarelia template file
            ' name differ.
            MyBase.New("[Quarelia] Pancarte - Race Jersiaise", "Pancarte Jersiaise Quarelia.doc")
        End Sub
    End Class

End Namespace
