' Prints the detailed list of electronic bovine tags re-invoiced on a cotisation, reusing the
' table writing in BaseDetailBoucleElecBovin. The Annee passed to the constructor only labels the
' description. The re-invoiced period comes from the cotisation's campaign instead.
' OnDocumentBeginWriteData cancels when neither tag kind was invoiced. Otherwise it hands
' WriteDocument the invoice, the cheptel identifier, the previous year's full period and both tag
' counts.
Option Strict On
Option Explicit On 

Imports GallaTor.Objets.Editions
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions

Imports Lordaren.Facturation.Objets
Imports Lordaren.Core.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.References

Namespace Editions.Documents.Quarelia
    Friend NotInheritable Class Doc_DetailRefacturationBoucleElecBovin
        Inherits Elevage.Editions.Documents.BaseDetailBoucleElecBovin(Of Cotisation)

        ''' <summary>
        ''' This value is required and never Nothing. It is read only by Description and does not
        ''' select any tags.
        ''' </summary>
        Private ReadOnly _Annee As Annee

#Region " Constructeurs "
        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            MyBase.New(nombreExemplaires)
            If annee Is Nothing Then Throw New ArgumentNullException("annee")
            _Annee = annee
        End Sub
#End Region

#Region " OnLoadingDocuments "
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Liste détaillée boucle élec. bovines refacturées - Cotisation bovine {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(ByVal e As LoadingDocumentsInteropEventArgs)
            MyBase.OnLoadingDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            e.ModeleFileName = String.Concat(ModeleDirectory, "\Cotisation\Divers\DALROLOR - Liste boucles électronique refacturées.doc")
        End Sub
#End Region

#Region " OnDocumentBeginWriteData"
        Protected Overrides Sub OnDocumentBeginWriteData(ByVal e As DocumentWriteDataEventArgs(Of Cotisation, WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnDocumentBeginWriteData(e)

            Dim fact As Facture = e.DataEntity.Facture
            Dim cotis As Cotisation = e.DataEntity
            ' Tags are listed for the year before the campaign: campaign N gives year N-1, from
            ' its first day to its last.
            Dim anneeRefact As Annee = cotis.Campagne - 1
            Dim numerotiers As String = fact.Tiers.FormattedNumeroTiers

            ' The document is cancelled only when both flags are False, so one tag kind alone is
            ' enough to print.
            If Not cotis.AvecFactBouclesN10 And Not cotis.AvecFactBouclesR2Elec Then
                e.Cancel = True
            Else
                ' Boucles
                Dim periodeRefact As New Periode(anneeRefact.PremierJour, anneeRefact.DernierJour)
                ' The identifier is built from the cotisation's NumeroTiers, not from the
                ' invoice's tiers.
                Dim idCheptel As New IdentifiantCheptel(cotis.NumeroTiers)
                ' If WriteDocument returns False, the method returns before Handled is set. The
                ' cancel branch above still reaches it.
                If Not Me.WriteDocument(e, fact, idCheptel, periodeRefact, cotis.NombreBouclesN10, cotis.NombreBouclesR2Elec) Then Exit Sub
            End If

            e.Handled = True
        End Sub
#End Region

    End Class
End Namespace
