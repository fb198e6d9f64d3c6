' Fills a Word form for joining automatic direct debit with one third party's herd number and
' billing address. The framework calls OnLoadingDocuments first to point at the template file,
' then OnDocumentBeginWriteData, which hands over to Write and marks the event handled.
' OnDocumentResetWrittenData only marks its event handled. A third party whose number type is not
' Cheptel is cancelled, and no form field is touched for it.
Imports Lordaren.InterServices.Objets

Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions

Imports Lordaren.Core.Editions

Namespace Editions.Documents.Quarelia
   Friend NotInheritable Class Doc_AdhesionPrelevementAuto
      Inherits LordarenWordDocument(Of Tiers)

#Region " Constructeurs "

      Public Sub New(ByVal nombreExemplaires As Integer)
         MyBase.New(nombreExemplaires)
      End Sub

#End Region

#Region " Propriétés surchargées "
      Public Overrides ReadOnly Property Description() As String
         Get
            Return "Formulaire d'adhésion au prélèvement automatique (CRA Elevage)"
         End Get
      End Property
#End Region

#Region " Méthodes surchargées "

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Evènement déclenché avant le chargement du document. Permet de paramétrer la 
      '''   vue.
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
         MyBase.OnLoadingDocuments(e)
         If e Is Nothing Then
            Throw New ArgumentNullException("e")
         End If
         ' ModeleDirectory is joined with a literal backslash, so it is expected without a
         ' trailing separator.
         e.ModeleFileName = ModeleDirectory & "\Facturation\DALROLOR - Adhésion prélèvement automatique.doc"
      End Sub

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Evènement déclenché avant l'écriture des données. Permet de reprendre la main
      '''   sur l'écriture des données par défaut et d'écrire nos propres données.
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Tiers, GallaTor.Office.Interop.WordDocument))
         MyBase.OnDocumentBeginWriteData(e)
         Write(e)
         ' Handled is set whether Write filled the form or set Cancel, so both outcomes end here.
         e.Handled = True
      End Sub

      Private Shared Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Tiers, GallaTor.Office.Interop.WordDocument))
         Dim tiersCourant As Tiers = e.DataEntity
         ' The address is taken before the type check, but it is first dereferenced inside the If,
         ' so a missing billing address only matters for Cheptel third parties.
         Dim adresse As IAdresse = tiersCourant.AdresseFacturation
         Dim cheptel As String = tiersCourant.FormattedNumeroTiers

         If tiersCourant.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
            With e.Document

               ' TABLEAU COURRIER
               .FormFieldSetValue("Cheptel", cheptel)
               .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
               .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
               .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
               ' The same formatted number fills both Cheptel and Cheptel2, so the two template
               ' fields always match.
               .FormFieldSetValue("Cheptel2", cheptel)

            End With
         Else
            e.Cancel = True
         End If
      End Sub

      ''' -----------------------------------------------------------------------------
      ''' <summary>
      ''' Evènement déclenché en cas d'annulation de l'écriture de données.
      ''' </summary>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      ''' -----------------------------------------------------------------------------
      Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Tiers, GallaTor.Office.Interop.WordDocument))
         MyBase.OnDocumentResetWrittenData(e)
         ' No field is cleared on reset; the override only claims the event.
         e.Handled = True
      End Sub

#End Region

   End Class
End Namespace
