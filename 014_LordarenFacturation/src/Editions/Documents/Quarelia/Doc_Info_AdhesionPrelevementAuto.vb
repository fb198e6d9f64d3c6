' Prints the explanatory notice about joining direct debit for a Tiers. The template is loaded in
' OnLoadingDocuments, and no field is filled from the tiers. OnDocumentBeginWriteData and
' OnDocumentResetWrittenData only mark the event handled, so each copy is the template exactly as
' stored.
Option Strict On
Option Explicit On 

Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.InterServices.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_Info_AdhesionPrelevementAuto
        Inherits LordarenWordDocument(Of Tiers)

#Region " Constructeurs "
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub
#End Region

#Region " OnLoadingDocuments "
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Notice d'information - Adhésion au prélèvement automatique (CRA Elevage)"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The template path is fixed relative to ModeleDirectory, so the file must exist under
            ' this exact name.
            e.ModeleFileName = String.Concat(ModeleDirectory, "\Facturation\DALROLOR - Adhésion Prélèvement Automatique - Explications.doc")
        End Sub
#End Region

#Region " OnDocumentBeginWriteData "
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' No Write step exists and the event is never cancelled, so every tiers gets the
            ' notice, whatever its type.
            e.Handled = True
        End Sub
#End Region

#Region " OnDocumentResetWrittenData "
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            ' Nothing was written, so reset has nothing to undo.
            e.Handled = True
        End Sub
#End Region

    End Class
End Namespace
