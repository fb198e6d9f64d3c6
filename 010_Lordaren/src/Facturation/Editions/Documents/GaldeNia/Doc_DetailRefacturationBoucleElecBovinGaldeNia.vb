' Fills a Word template that lists the electronic bovine ear tags re-invoiced with a cotisation,
' one document per Cotisation record. The year given at construction only labels the Description;
' the period written comes from the cotisation's own campaign minus one. Loading points the base
' at the tag-list template in the Bovins folder. The writing step cancels records that bill
' neither tag kind, and otherwise passes the invoice, herd identifier, period and both tag counts
' to the shared base writer.
Imports GallaTor.Objets
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Editions.Documents
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Objets

Namespace Facturation.Editions.Documents.GaldeNia
    Friend NotInheritable Class Doc_DetailRefacturationBoucleElecBovinGaldeNia
        Inherits BaseDetailBoucleElecBovin(Of Cotisation)

#Region " Déclarations. "

        Private ReadOnly _Annee As Annee

#End Region ' Déclarations.

#Region " Constructeurs/destructeurs. "

        Public Sub New(ByVal nombreExemplaires As Integer, ByVal annee As Annee)
            MyBase.New(nombreExemplaires)

            ' The check comes after base construction because Description dereferences _Annee, so
            ' a null year fails here rather than when the description is read.
            If annee Is Nothing Then Throw New ArgumentNullException(NameOf(annee))

            ' Initialisation des propriétés privées.
            _Annee = annee
        End Sub

#End Region ' Constructeurs/destructeurs.

#Region " Propriétés. "

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Liste détaillée boucle élec. bovines refacturées - Cotisation bovine {0}".ToFormatInvariant(_Annee.Notation4Chiffres)
            End Get
        End Property

#End Region ' Propriétés.

#Region " Méthodes. "

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnLoadingDocuments(e)

            Dim strModeleFilename As String = ModeleDirectory & "\Bovins\LANRANEX - Liste boucles électroniques commandées.doc"
            e.ModeleFileName = strModeleFilename
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of Cotisation, GallaTor.Office.Interop.WordDocument))
            If e Is Nothing Then
                Throw New ArgumentNullException(NameOf(e))
            End If

            MyBase.OnDocumentBeginWriteData(e)

            Dim objFacture As Facture = e.DataEntity.Facture
            Dim recCotisation As Cotisation = e.DataEntity
            ' The period covers the year before the campaign, from its first to its last day; for
            ' example, campaign 2021 gives the bounds of year 2020.
            Dim enuAnnee As Annee = recCotisation.Campagne - 1

            ' A document is produced only when at least one of the two tag kinds is billed on the
            ' cotisation.
            If (recCotisation.AvecFactBouclesN10 Or recCotisation.AvecFactBouclesR2Elec) Then

                ' Détermination de la période.
                Dim objPeriode As New Periode(enuAnnee.PremierJour, enuAnnee.DernierJour)

                Dim objIdentifiantCheptel As New IdentifiantCheptel(recCotisation.NumeroTiers)

                ' When the base writer reports failure, the method leaves before Handled is set to
                ' True, so this phase stays as the base left it.
                If Not MyBase.WriteDocument(e, objFacture, objIdentifiantCheptel, objPeriode, recCotisation.NombreBouclesN10, recCotisation.NombreBouclesR2Elec) Then
                    Exit Sub
                End If

            Else
                ' Cancel drops this record from the output, but Handled is still set below.
                e.Cancel = True
            End If

            ' Signalement de la prise en charge de cette phase du process.
            e.Handled = True
        End Sub

#End Region ' Méthodes.

    End Class
End Namespace
