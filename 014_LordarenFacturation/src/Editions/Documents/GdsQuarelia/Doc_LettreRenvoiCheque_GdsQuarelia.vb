' Produces a cheque return letter from one Facture. OnLoadingDocuments selects the template in the
' Facturation folder under ModeleDirectory. OnDocumentBeginWriteData recalculates the totals and
' writes the receipt number, tiers reference, edition date, mailing address and amount into form
' fields. No table is filled, so the reset step has nothing to remove.
Imports Lordaren.Core
Imports Lordaren.Core.Editions

Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Objets

Imports Lordaren.Interservices
Imports Lordaren.Interservices.Objets

Imports GallaTor.Common
Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.UI.Core.WinForm


Namespace Editions.Documents.GdsQuarelia
''' <summary>
''' Letter returning a cheque for GDS Quarelia. It is filled from one Facture into the template's
''' form fields only.
''' </summary>
Friend NotInheritable Class Doc_LettreRenvoiCheque_GdsQuarelia
    Inherits LordarenWordDocument(Of Facture)

    Public Sub New(nombreExemplaires As Integer)
        MyBase.New(nombreExemplaires)
    End Sub

#Region " propriétés "

    Public Overrides ReadOnly Property Description As String
        Get
            Return "Renvoi chèque - GDS Quarelia"
        End Get
    End Property

#End Region


    Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
        MyBase.OnLoadingDocuments(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        e.ModeleFileName = Me.ModeleDirectory & "\Facturation\GdsQuarelia_Lettre renvoi cheque.doc"
    End Sub

    Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
        MyBase.OnDocumentBeginWriteData(e)
        If e Is Nothing Then Throw New ArgumentNullException("e")

        Dim fact As Facture, factDateEdition As Date, factCheptelRef As String, factTiersAdresse As IAdresse

        fact = e.DataEntity
        factCheptelRef = fact.Tiers.FormattedNumeroTiers
        ' The tiers' mailing address is used when one is set; otherwise the tiers itself serves as
        ' the address.
        factTiersAdresse = If(fact.Tiers.AdresseCourrier, fact.Tiers)

        ' Totals are recalculated first, so the Net.Ttc printed below matches the facture's
        ' current lines.
        fact.RecalculTotaux()
        ' When the facture has an anomaly letter edition, the date of its initial follow-up is
        ' printed, so a reprint shows the first date. Only a facture without that edition gets
        ' today's date.
        factDateEdition = If(fact.EditionLettreAnomalie Is Nothing, Date.Now, fact.EditionLettreAnomalie.SuiviInitial.DateHeureEdition)

        Dim doc As WordDocument = e.Document

        doc.FormFieldSetValue("NumRecu", fact.LibelleNumeroOrdreComplet)
        doc.FormFieldSetValue("NumTiers", factCheptelRef)

        doc.FormFieldSetValue("DtEdition", factDateEdition.ToShortDateString)
        doc.FormFieldSetValue("NomEleveur", factTiersAdresse.Destinataire1)
        doc.FormFieldSetValue("Adresse", factTiersAdresse.AdresseSeuleFormatted.ToPrintString())
        doc.FormFieldSetValue("CPVille", factTiersAdresse.CodePostalCommune)

        doc.FormFieldSetValue("Montant", fact.Net.Ttc.ToCurrencyString(2))

        e.Handled = True
    End Sub

    ''' <summary>
    ''' The letter writes only form fields, so there are no table rows to remove before it is
    ''' written again.
    ''' </summary>
    Protected Overrides Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of Facture, WordDocument))
        MyBase.OnDocumentResetWrittenData(e)
        e.Handled = True
    End Sub

End Class
End Namespace
