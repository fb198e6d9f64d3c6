' Prints the information notice on enrolment in SEPA automatic debit for a Tiers. No data fields
' are written, so each copy is the template as it stands. The year given at construction only
' chooses between two template versions at loading time. The begin-write and reset steps run the
' base logic and then mark their phase as handled.
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Core.Editions
Imports Lordaren.InterServices.Objets

Namespace Facturation.Editions.Documents.GaldeNia
    Friend NotInheritable Class Doc_Info_AdhesionPrelevementAutoGaldeNia
        Inherits LordarenWordDocument(Of Tiers)

#Region " Déclarations "
        Private ReadOnly _Annee As Annee
#End Region ' Déclarations.

#Region " Constructeurs. "
        Sub New(ByVal nombreExemplaires As Integer, ByVal an As Annee)
            MyBase.New(nombreExemplaires)
            ' There is no null check here; a null year is accepted and leads to the v2020
            ' template.
            _Annee = an
        End Sub

#End Region ' Constructeurs.

#Region " Propriétés. "

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Notice d'information - Adhésion au prélèvement automatique SEPA (SYROREN Elevage)"
            End Get
        End Property

#End Region ' Propriétés.

#Region " Méthodes. "

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnLoadingDocuments(e)

            ' Years up to and including 2019 use the v2016 template, and 2020 or later uses v2020;
            ' a missing year also falls to v2020.
            If _Annee IsNot Nothing AndAlso _Annee <= 2019 Then
                e.ModeleFileName = Me.ModeleDirectory & "\Facturation\LANRANEX - Adhésion Prélèvement Automatique SEPA - Explications v2016.doc"
            Else
                e.ModeleFileName = Me.ModeleDirectory & "\Facturation\LANRANEX - Adhésion Prélèvement Automatique SEPA - Explications v2020.doc"
            End If

        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Tiers, GallaTor.Office.Interop.WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' Nothing is written, so the template content is printed unchanged.
            MyBase.OnDocumentBeginWriteData(e)

            ' Signalement de la prise en charge de cette phase du process.
            e.Handled = True
        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Tiers, GallaTor.Office.Interop.WordDocument))
            MyBase.OnDocumentResetWrittenData(e)

            e.Handled = True
        End Sub

#End Region ' Méthodes.

    End Class
End Namespace
