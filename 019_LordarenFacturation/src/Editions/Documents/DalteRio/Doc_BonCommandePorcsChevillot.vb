Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets

Namespace Editions.Documents.DalteRio

  ''' <summary>
  ''' Manufacturer (Chevillot) order form for pig ear tags and marking supplies, one template per
  ''' year: the herd, its marking indicator (first active pig site) and the ordered quantity of
  ''' each supply, in the form field named after the supply's reference code.
  ''' </summary>
  Friend NotInheritable Class Doc_BonCommandePorcsChevillot
    Inherits Core.Editions.LordarenWordDocument(Of Commande)

    ''' <summary>
    ''' Each code is both a supply reference read from the order's articles and the name of the
    ''' template form field that receives its quantity; an article whose reference is not in this
    ''' list is left off the form.
    ''' </summary>
    Private Shared ReadOnly Fournitures As String() = {"BOUCLE_100", "BOUCLC_100", "PINCE_TAGG", "MART_TATOU", "BOITE_ENCR", "ENCRE_50CL", "ENCRE_1L"}

    ''' <summary>
    ''' Set once in the constructor and never Nothing; it picks both the description text and the
    ''' yearly template file.
    ''' </summary>
    Private ReadOnly _Annee As Annee

    Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
      MyBase.New(nombreExemplaires)
      If annee Is Nothing Then Throw New ArgumentNullException("annee")
      _Annee = annee
    End Sub

    Public Overrides ReadOnly Property Description() As String
      Get
        ' The same four-digit year notation also ends the template file name in
        ' OnLoadingDocuments, so the description and the template always refer to the same year.
        Return "Bon de commande CHEVILLOT - Année {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
      End Get
    End Property

    Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnLoadingDocuments(e)
      ' Assigned after the base handler runs, so this year-specific path replaces any template
      ' name the base may have set.
      e.ModeleFileName = ModeleDirectory & "\Porcins\EDE - Bon de commande Chevillot " & _Annee.Notation4Chiffres & ".doc"
    End Sub

    Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Commande, WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentBeginWriteData(e)

      Dim commande As Commande = e.DataEntity
      ' The order's tiers must be a herd (Cheptel); any other kind of tiers stops the document
      ' with an InvalidOperationException that names the order.
      Dim elevage As Cheptel = TryCast(commande.Tiers, Cheptel)
      If elevage Is Nothing Then Throw New InvalidOperationException("Aucun cheptel n'a été trouvé pour la commande {0}.".ToFormatInvariant(commande.LibelleNumeroCommande))
      ' A herd without any active entity of kind "P" also stops the document, before indexing the
      ' list below.
      If elevage.GetEntitesActives("P").Count = 0 Then Throw New InvalidOperationException("Aucun site porcin actif n'a été trouvé pour le cheptel {0}.".ToFormatInvariant(elevage.FormattedNumeroTiers))
      ' Only the first active pig site is used, and the indicator is its country and number joined
      ' by one space, e.g. "FR" and "123456" give "FR 123456".
      Dim sitePorcin As EntiteTracabilite = elevage.GetEntitesActives("P")(0)
      Dim indicatif As String = sitePorcin.PaysEntite & " " & sitePorcin.NumEntite
      ' A reprint from the history shows the date of the first edition.
      Dim dateEdition As Date = If(e.ModeEdition = ModeEditionDocument.Historique, e.EditHistoView.DateHeureEdition, Date.Now)
      Dim adresse As GallaTor.Objets.Core.IAdresse = elevage.AdresseCourrier

      With e.Document
        .FormFieldSetValue("DtEdition", dateEdition.ToShortDateString)
        .FormFieldSetValue("NumCommande", commande.LibelleNumeroCommandeComplet)
        .FormFieldSetValue("Cheptel", elevage.FormattedNumeroTiers)
        .FormFieldSetValue("NomEleveur", adresse.Destinataire1)
        .FormFieldSetValue("Adresse", adresse.AdresseSeuleFormatted.ToPrintString)
        .FormFieldSetValue("CPVille", adresse.CodePostalCommune)
        ' The template repeats the marking indicator in four fields, and each gets the same text.
        For Each champ As String In {"IndMarquage", "IndMarquage2", "IndMarquage3", "IndMarquage4"}
          .FormFieldSetValue(champ, indicatif)
        Next
        ' Every supply field is emptied first, so any supply not on this order prints blank.
        For Each fourniture As String In Fournitures
          .FormFieldSetValue(fourniture, "")
        Next
        For Each article As CdeArticle In commande.Articles
          Dim reference As String = article.TarifArticle.CodeReference
          ' Quantities use N0 with the invariant culture, e.g. 1500 becomes "1,500"; if two
          ' articles share a reference, the later one overwrites the earlier.
          If Fournitures.Contains(reference) Then .FormFieldSetValue(reference, "{0:N0}".ToFormatInvariant(article.NombreElement))
        Next
      End With

      e.Handled = True
    End Sub

    Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Commande, WordDocument))
      If e Is Nothing Then Throw New ArgumentNullException("e")
      MyBase.OnDocumentResetWrittenData(e)
      ' No field is cleared here; every field is set again in OnDocumentBeginWriteData, and the
      ' supply fields are blanked there before quantities are written.
      e.Handled = True
    End Sub

  End Class

End Namespace
