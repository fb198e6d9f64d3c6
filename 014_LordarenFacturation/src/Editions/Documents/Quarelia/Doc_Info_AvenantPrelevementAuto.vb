' Prints the explanatory notice about an amendment to a direct-debit adhesion, fed an
' AdhesionPrelAuto. The template is loaded in OnLoadingDocuments, and none of the adhesion's data
' is written into it. Both data events only mark themselves handled, so every copy is the template
' as stored.
Option Strict On
Option Explicit On 

Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Editions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_Info_AvenantPrelevementAuto
        Inherits LordarenWordDocument(Of AdhesionPrelAuto)

#Region " Constructeurs "
        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub
#End Region

#Region " OnLoadingDocuments "
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Notice d'information - Avenant à l'adhésion au prélèvement automatique (CRA Elevage)"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The template path is fixed relative to ModeleDirectory, so renaming the file
            ' requires changing this string.
            e.ModeleFileName = String.Concat(ModeleDirectory, "\Facturation\DALROLOR - Avenant Adhésion Prélèvement Automatique - Explications.doc")
        End Sub
#End Region

#Region " OnDocumentBeginWriteData "
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of AdhesionPrelAuto, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The event is never cancelled, so every adhesion gets the notice, unlike the
            ' authorisation document, which checks the tiers type.
            e.Handled = True
        End Sub
#End Region

#Region " OnDocumentResetWrittenData "
        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of AdhesionPrelAuto, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            ' No fields were filled, so reset only marks the event handled.
            e.Handled = True
        End Sub
#End Region

    End Class
End Namespace
