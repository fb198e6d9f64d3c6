' Fills a Word amendment form for automatic-debit enrolment from an AdhesionPrelAuto. The year
' given to the constructor selects both the description and the template: the plain form for years
' up to 2013, the SEPA form after that. Writing puts the holder's number, billing address and bank
' details into form fields. For a holder whose tiers type is not Cheptel, it cancels the document
' instead.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets

Namespace Editions.Documents.FenbeLor
Friend NotInheritable Class Doc_AvenantPrelevementAutoFenbeLor
    Inherits LordarenWordDocument(Of AdhesionPrelAuto)
   Private ReadOnly _Annee As Annee

#Region "Constructeurs"
   Public Sub New(nombreExemplaires As Integer, annee As Annee)
      MyBase.New(nombreExemplaires)
      If annee Is Nothing Then Throw New ArgumentNullException("annee")
      _Annee = annee
   End Sub
#End Region ' Constructeurs

#Region "Proprietes"
   Public Overrides ReadOnly Property Description As String
      Get
         If _Annee <= 2013 Then
            Return "Avenant à l'adhésion au prélèvement automatique (CARA Elevage)"
         Else
            Return "Avenant à l'adhésion au prélèvement automatique SEPA (CARA Elevage)"
         End If
      End Get
   End Property
#End Region ' Proprietes

#Region "Evennements standards"
   Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnLoadingDocuments(e)

      ' Sélection du document à utiliser.
      If _Annee <= 2013 Then
         e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE - Avenant Adhésion prélèvement automatique.doc"
      Else
         e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE - Avenant Adhésion prélèvement automatique SEPA.doc"
      End If
   End Sub

   Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of AdhesionPrelAuto, WordDocument))
      ' Handled is set after Write returns, including when Write has cancelled the document.
      MyBase.OnDocumentBeginWriteData(e)

      ' Ecriture des données.
      Write(e)

      ' Document traité.
      e.Handled = True
   End Sub

   ''' <summary>
   ''' The reset only calls the base handler, because this document adds no table rows.
   ''' </summary>
   Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of AdhesionPrelAuto, WordDocument))
      MyBase.OnDocumentResetWrittenData(e)

      ' Document traité.
      e.Handled = True
   End Sub
#End Region ' Evennements standards

#Region "Méthodes standards"
   ''' <summary>
   ''' Number and billing address come from the enrolment's current tiers (TiersActuel), while the
   ''' bank data comes from the enrolment itself.
   ''' </summary>
   Private Shared Sub Write(e As DocumentWriteDataEventArgs(Of AdhesionPrelAuto, WordDocument))
      Dim adhered As AdhesionPrelAuto = e.DataEntity
      Dim tiers As Tiers = adhered.Tiers.TiersActuel
      Dim adresse As IAdresse = tiers.AdresseFacturation
      Dim numtiers As String = tiers.FormattedNumeroTiers

      ' Only cheptel-type holders get a filled form; for any other type, e.Cancel is set and no
      ' field is written.
      If tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
         With e.Document
            ' Num tiers.
            .FormFieldSetValue("Cheptel", numtiers)
            ' Adresse.
            .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
            .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
            .FormFieldSetValue("CPVille", adresse.CodePostalCommune)

            ' Cheptel 2.
            .FormFieldSetValue("Cheptel2", numtiers)

            ' RIB.
            .FormFieldSetValue("RIB", adhered.RibComplet)
            .FormFieldSetValue("NomBanque", adhered.NomBanque)
            ' The RIB and IBAN/BIC fields are all written whatever the year; the year only changes
            ' which template receives them.
            .FormFieldSetValue("IBAN", adhered.IbanFormatted)
            .FormFieldSetValue("BIC", adhered.Bic)
         End With

      Else
         e.Cancel = True
      End If
   End Sub
#End Region ' Méthodes standards

End Class
End Namespace
