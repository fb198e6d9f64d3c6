' Fills the non-breed calf placard for one animal and declines the animals it is not meant for.
' OnLoadingDocuments lets the base prepare first and then sets the non-breed calf template.
' OnDocumentBeginWriteData skips breed codes 34, 46 and 66, writes the breed label into NomRace,
' and hands on to the base writer only for category VX.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.ManifElevage
Imports GallaTor.Office.Interop

Namespace Editions.Documents.ManifElevage
    Friend NotInheritable Class Doc_ManifElevage_Panneau_TR_Veau
        Inherits Doc_ManifElevage_Base_PanneauxRaciaux67

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Panneau - Veau Divers"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)

            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            e.ModeleFileName = (Me.ModeleDirectory & "\ManifElevage\Panneau Veau NonRacial.doc")
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            '' On vérifie que cette pancarte est adaptée.
            '' ------------------------------------------------------------------
            Dim bovin = e.DataEntity

            ' An animal without RaceSujet keeps XX, matches none of the three cases and goes on to
            ' the field write.
            Dim codeRace = "XX"
            If (bovin.RaceSujet IsNot Nothing) Then codeRace = bovin.RaceSujet.CodeRace

            Select Case codeRace
                Case "34", "46", "66"
                    e.Cancel = True
                    e.Handled = True
                    Return
            End Select

            Dim nomRace = "!! ERROR !!"
            If (bovin.RaceSujet IsNot Nothing) Then nomRace = ("RACE " & bovin.RaceSujet.Libelle.ToUpperInvariant())

            ' NomRace is written before the category test, so a non-VX animal gets the field set
            ' and is then cancelled.
            e.Document.FormFieldSetValue("NomRace", nomRace)

            '' Autorisé uniquement pour VX (veau)
            '' ------------------------------------------------------------------
            If (bovin.CodeCategorie = "VX") Then
                MyBase.OnDocumentBeginWriteData(e)
            Else
                ' Both flags are set, as in the breed-code branch, but without the early Return.
                e.Cancel = True
                e.Handled = True
            End If
        End Sub
    End Class
End Namespace
