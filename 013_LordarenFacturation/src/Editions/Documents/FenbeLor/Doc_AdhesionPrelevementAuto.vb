Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Core.Editions
Imports Lordaren.InterServices.Objets

Namespace Editions.Documents.FenbeLor
''' <summary>
''' Prints a breeder's direct-debit enrolment form with the herd number and billing address. Years
''' up to 2013 use the national-debit template, later years the SEPA one.
''' </summary>
Friend NotInheritable Class Doc_AdhesionPrelevementAuto
    Inherits LordarenWordDocument(Of Tiers)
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
            Return "Formulaire d'adhésion au prélèvement automatique (CARA Elevage)"
         Else
            Return "Formulaire d'adhésion au prélèvement automatique SEPA (CARA Elevage)"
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
         e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE - Adhésion prélèvement automatique.doc"
      Else
         e.ModeleFileName = ModeleDirectory & "\Facturation\CARAE - Adhésion prélèvement automatique SEPA.doc"
      End If
   End Sub

   Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
      MyBase.OnDocumentBeginWriteData(e)

      ' Ecriture des données.
      Write(e)

      ' Document traité.
      e.Handled = True
   End Sub

   Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
      MyBase.OnDocumentResetWrittenData(e)

      ' Document traité.
      e.Handled = True
   End Sub
#End Region ' Evennements standards

#Region "Méthodes standards"
   Private Shared Sub Write(e As DocumentWriteDataEventArgs(Of Tiers, WordDocument))
      Dim tiers As Tiers = e.DataEntity
      Dim adresse As IAdresse = tiers.AdresseFacturation
      Dim numtiers As String = tiers.FormattedNumeroTiers

      ' Only breeders get this form; for any other third-party type it is cancelled.
      If tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
         With e.Document
            .FormFieldSetValue("Cheptel", numtiers)
            .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
            .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
            .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
            .FormFieldSetValue("Cheptel2", numtiers)
         End With
      Else
         e.Cancel = True
      End If
   End Sub
#End Region ' Méthodes standards

End Class
End Namespace
