' Fills a Word direct-debit enrolment form for the tiers of a contribution's invoice, or cancels
' the document when the form is not wanted. Write uses the GoTo jumps to route every refusal to a
' single cancel. It refuses when the tiers is not a cheptel or the invoice type is "P". It also
' refuses on a species threshold, and when the tiers already has an active enrolment for the
' invoice's organisme.
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Editions.Documents.Quarelia

    Friend NotInheritable Class Doc_Cotis_AdhesionPrelevementAuto
        Inherits Lordaren.Core.Editions.LordarenWordDocument(Of Cotisation)

        Public Sub New(nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overloads Overrides ReadOnly Property Description() As String
            Get
                Return "Formulaire d'adhésion au prélèvement automatique (Organisme Exemple)"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            'Modele document
            If e Is Nothing Then Throw New ArgumentNullException("e")
            e.ModeleFileName = Me.ModeleDirectory & "\Facturation\DALROLOR - Adhésion prélèvement automatique.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            Write(e)
            e.Handled = True
        End Sub

        Private Shared Sub Write(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            Dim cotis As Cotisation = e.DataEntity
            Dim facture As Facture = cotis.Facture

            Dim tiers As Tiers = facture.Tiers
            ' The invoice itself supplies the address printed on the form.
            Dim adresse As GallaTor.Objets.Core.IAdresse = facture

            Dim numeroTiers As String = tiers.FormattedNumeroTiers

            If tiers.NumeroTiers.TypeTiers <> TypeTiersEnum.Cheptel OrElse facture.TypeFacture = "P" Then GoTo NoWrite

            ' For species "BO" the form is sent only when the invoice total including tax is at
            ' least 100. For "OC" it is sent only with more than 100 breeding animals. Other
            ' species have no threshold.
            If cotis.TypeCotisation.CodeEspece = "BO" Then
                If facture.Net.Ttc < 100 Then GoTo NoWrite
            ElseIf cotis.TypeCotisation.CodeEspece = "OC" AndAlso cotis.TotalReproducteurs <= 100 Then
                GoTo NoWrite
            End If

            ' Both a Nothing result and an empty collection mean the tiers has no enrolment, and
            ' the form is written.
            Dim adhesionPrelAutos As AdhesionPrelAutoCollection = AdhesionPrelAutoCollection.Load(tiers)
            If Not adhesionPrelAutos Is Nothing AndAlso adhesionPrelAutos.Count > 0 Then
                For Each adhesionPrelAuto As AdhesionPrelAuto In adhesionPrelAutos
                    ' Any active enrolment for the same organisme cancels the form; enrolments for
                    ' other organismes or inactive ones do not.
                    If adhesionPrelAuto.EstActif And adhesionPrelAuto.CodeOrganisme = facture.CodeOrganisme Then GoTo NoWrite
                Next
            End If

            With e.Document
                .FormFieldSetValue("Cheptel", numeroTiers)
                .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
                .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
                .FormFieldSetValue("Cheptel2", numeroTiers)
            End With

            ' This exit keeps a successful write from falling through to the cancel label.
            Exit Sub

NoWrite:
            e.Cancel = True
        End Sub

        ''' <summary>
        ''' The written form fields are not cleared here; the next write overwrites them.
        ''' </summary>
        Protected Overloads Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class

End Namespace
