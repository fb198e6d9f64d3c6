' Fills an amendment to an automatic-debit adhesion from an AdhesionPrelAuto. The bank details
' come from the adhesion and the name and address from the billing address of its current tiers.
' Only tiers of type Cheptel get a document; for any other tiers the write is cancelled and no
' field is filled. The template has no tables, so reset does nothing beyond calling the base and
' marking the event handled.
Imports GallaTor.Office.Interop

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_AvenantPrelevementAuto
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Objets.AdhesionPrelAuto)

        Public Sub New(ByVal nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Avenant à l'adhésion au prélèvement automatique (CRA Elevage)"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)

            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            ' Affectation du fichier modèle
            e.ModeleFileName = Me.ModeleDirectory + "\Facturation\DALROLOR - Avenant Adhésion prélèvement automatique.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.AdhesionPrelAuto, WordDocument))

            MyBase.OnDocumentBeginWriteData(e)

            ' Write does not check e for Nothing, so a null e fails inside Write, after the base
            ' call.
            Write(e)

            e.Handled = True
        End Sub

        Private Shared Sub Write(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.AdhesionPrelAuto, GallaTor.Office.Interop.WordDocument))
            Dim adh As Objets.AdhesionPrelAuto = e.DataEntity
            ' The tiers is taken through TiersActuel, and its billing address supplies the
            ' addressee fields.
            Dim tiers As InterServices.Objets.Tiers = adh.Tiers.TiersActuel

            Dim adresse As GallaTor.Objets.Core.IAdresse = tiers.AdresseFacturation

            Dim numeroTiers As String = tiers.FormattedNumeroTiers
            ' For a non-Cheptel tiers, only Cancel is set. OnDocumentBeginWriteData still marks
            ' the event handled afterwards.
            If tiers.NumeroTiers.TypeTiers = InterServices.Objets.TypeTiersEnum.Cheptel Then

                With e.Document
                    .FormFieldSetValue("Cheptel", numeroTiers)
                    .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                    .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                    .FormFieldSetValue("CPVille", adresse.CodePostalCommune)

                    ' The tiers number appears twice in the template, once in the address block
                    ' and once next to the bank details.
                    .FormFieldSetValue("Cheptel2", numeroTiers)
                    .FormFieldSetValue("RIB", adh.RibComplet)
                    .FormFieldSetValue("NomBanque", adh.NomBanque)

                End With
            Else
                e.Cancel = True
            End If

        End Sub


        Protected Overrides Sub OnDocumentResetWrittenData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Objets.AdhesionPrelAuto, WordDocument))

            MyBase.OnDocumentResetWrittenData(e)

            e.Handled = True
        End Sub


    End Class
End Namespace
