' Fills the ATM poultry membership certificate from a Cotisation record. The year passed to the
' constructor only feeds Description, and the template is fixed. OnDocumentBeginWriteData runs the
' base handler, writes the form fields through Write and then flags the event as handled.
' Resetting written data clears nothing here: the base runs, and then the event is flagged as
' handled.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor
Imports Lordaren.Core.Editions
Imports GallaTor.Extensions
Imports System.Globalization


Namespace Editions.Documents.QuareliaVolaille

    Friend NotInheritable Class Doc_Attestation_AtmVolaille
        Inherits LordarenWordDocument(Of Cotisation)

        Private ReadOnly _Annee As Annee

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(nombreExemplaires)

            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            _Annee = annee
        End Sub

        ''' <summary>
        ''' Adds one to the stored year before formatting, so a year of 2023 gives the 2024 campaign
        ''' title.
        ''' </summary>
        Public Overrides ReadOnly Property Description() As String
            Get
                Dim an As String = (_Annee + 1).Notation4Chiffres
                Return "Attestation d'adhésion ATM AVICOLE - Campagne {0}".ToFormatInvariant(an)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            e.ModeleFileName = ModeleDirectory & "\Cotisation\ALSVO_Attestation ATM.doc"

        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentBeginWriteData(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            Write(e)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' The holder number comes from the invoice's Tiers, while the address comes from the
        ''' contribution's Tiers.
        ''' </summary>
        Private Shared Sub Write(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))

            Dim fac As Facture = e.DataEntity.Facture
            Dim co As Cotisation = e.DataEntity
            Dim tc As TypeCotisation = co.TypeCotisation
            Dim num As String = fac.Tiers.FormattedNumeroTiers
            ' When the holder has no mailing address, the holder itself is used as the address.
            ' This relies on Tiers implementing IAdresse; otherwise DirectCast throws
            ' InvalidCastException.
            Dim ad As IAdresse = If(co.Tiers.AdresseCourrier, DirectCast(co.Tiers, IAdresse))
            Dim dateEdition As Date

            ' If the contribution type asks for the billing date, that date is used in both modes.
            ' Otherwise an archive re-edit reuses the original edit timestamp, so a reprint
            ' carries the first edit's date, and a fresh edit takes the current time.
            If e.ModeEdition = ModeEditionDocument.Archive Then
                dateEdition = If(tc.UtiliserDateMiseFacturation, fac.DateMiseFacturation, e.EditHistoView.DateHeureEdition)
            Else
                dateEdition = If(tc.UtiliserDateMiseFacturation, fac.DateMiseFacturation, Date.Now)
            End If

            ' The campaign comes from the contribution type plus one, not from the constructor's
            ' year, and the same value fills all four year fields.
            Dim campagne As String = (tc.Campagne + 1).Notation4Chiffres

            With e.Document

                '*** Coordonnées 
                .FormFieldSetValue("Cheptel", num)
                .FormFieldSetValue("NomEleveur", ad.Destinataire1)
                .FormFieldSetValue("Adresse", ad.AdresseSeuleFormatted.ToPrintString)
                .FormFieldSetValue("CPVille", ad.CodePostalCommune)

                ' Writes the day, the full month name and the four-digit year, with the month name
                ' taken from the current culture.
                .FormFieldSetValue("DtEdition", dateEdition.ToString("dd MMMM yyyy", CultureInfo.CurrentCulture))
                .FormFieldSetValue("Annee1", campagne)
                .FormFieldSetValue("Annee2", campagne)
                .FormFieldSetValue("Annee3", campagne)
                .FormFieldSetValue("Annee4", campagne)
            End With


        End Sub

        Protected Overrides Sub OnDocumentResetWrittenData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            MyBase.OnDocumentResetWrittenData(e)
            e.Handled = True
        End Sub

    End Class

End Namespace
