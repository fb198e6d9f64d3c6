' Fills the non-breed presentation placard for one presented animal and declines the animals it is
' not meant for. OnLoadingDocuments lets the base prepare first, then points the template at the
' non-breed presentation model. For each animal, OnDocumentBeginWriteData skips the listed breed
' codes, writes the breed label into the NomRace field, and passes on to the base writer only for
' category BP.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.ManifElevage
Imports GallaTor.Office.Interop

Namespace Editions.Documents.ManifElevage
    Friend NotInheritable Class Doc_ManifElevage_Panneau_TR_Presentation
        Inherits Doc_ManifElevage_Base_PanneauxRaciaux67

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Panneau - Bovin Divers"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            ' Because the base runs first, the assignment below replaces any template name the
            ' base put on e.
            MyBase.OnLoadingDocuments(e)

            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            e.ModeleFileName = (Me.ModeleDirectory & "\ManifElevage\Panneau NonRacial - Présentation.doc")
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of BovinPresente, WordDocument))
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            '' On vérifie que cette pancarte est adaptée.
            Dim bovin = e.DataEntity

            Dim codeRace = "XX"
            ' With no RaceSujet the code stays XX, which no case lists, so such an animal is not
            ' skipped here.
            If (bovin.RaceSujet IsNot Nothing) Then codeRace = bovin.RaceSujet.CodeRace

            Select Case codeRace
                Case "14", "21", "23", "34", "35", "41", "46", "66", "57"
                    e.Cancel = True
                    e.Handled = True
                    Return
            End Select

            Dim nomRace = "!! ERROR !!"
            ' For example a Libelle of Charolaise gives RACE CHAROLAISE; with no RaceSujet the
            ' field shows the error marker.
            If (bovin.RaceSujet IsNot Nothing) Then nomRace = ("RACE " & bovin.RaceSujet.Libelle.ToUpperInvariant())

            e.Document.FormFieldSetValue("NomRace", nomRace)

            '' Autorisé uniquement pour BP (Broutard présenté)
            '' ------------------------------------------------------------------
            If (bovin.CodeCategorie = "BP") Then
                MyBase.OnDocumentBeginWriteData(e)
            Else
                e.Cancel = True
                e.Handled = True
            End If
        End Sub
    End Class
End Namespace
