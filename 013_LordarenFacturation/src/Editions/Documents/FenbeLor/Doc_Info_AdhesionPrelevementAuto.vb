' Prints a fixed information notice about joining automatic direct debit for a Tiers, choosing one
' of two Word templates by year. The constructor stores the year, and OnLoadingDocuments uses it
' to pick the template file. Both write handlers mark their events handled without filling any
' field, so the template prints as it stands.
Imports Lordaren.Core
Imports Lordaren.InterServices
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Exceptions
Imports GallaTor.Objets.Core
Imports GallaTor.Core
Imports Lordaren.Core.Editions

Namespace Editions.Documents.FenbeLor

    Friend NotInheritable Class Doc_Info_AdhesionPrelevementAuto
        Inherits LordarenWordDocument(Of Tiers)

        ''' <summary>
        ''' Fixed at construction. Description and the template choice both compare it with 2013, so
        ''' every copy from one instance uses the same variant.
        ''' </summary>
        Private ReadOnly _Annee As Annee

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            MyBase.New(nombreExemplaires)
            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            _Annee = annee
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                ' Years up to 2013 give the plain title and later years the SEPA title: 2013 gives
                ' the first string, 2014 the second.
                Return If(_Annee <= 2013, "Notice d'information - Adhésion au prélèvement automatique (TELBEVAN Elevage)", "Notice d'information - Adhésion au prélèvement automatique SEPA (TELBEVAN Elevage)")
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingDocuments(e)
            e.ModeleFileName = If(_Annee <= 2013,
                                  ModeleDirectory & "\Facturation\CARAE - Adhésion Prélèvement Automatique - Explications.doc",
                                  ModeleDirectory & "\Facturation\CARAE - Adhésion Prélèvement Automatique SEPA - Explications.doc")
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentBeginWriteData(e)

            ' No form field is set here, so the notice carries no data from the Tiers.
            e.Handled = True
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class
End Namespace
