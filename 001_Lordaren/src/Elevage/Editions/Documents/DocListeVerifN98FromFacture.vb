Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Elevage.Editions.Documents

Namespace Elevage.Editions.Documents

    ''' <summary>
    ''' Document de contrôle des numéros de boucles pour une intervention N98.6 où la source est une cotisation détaillée ou globale.
    ''' </summary>
    ''' <remarks></remarks>
    Public NotInheritable Class DocListeVerifN98FromFacture

        Inherits BaseDocListeVerifN98(Of Cotisation)

#Region "Constructeur"

        ''' <summary>
        ''' Edition du document de contrôle des numéros de boucles pour une intervention N98.6 où la source est une cotisation détaillée ou globale.
        ''' </summary>
        ''' <param name="nombreExemplaires">Le nombre d'exmplaire à éditier.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

#End Region 'Constructeur

#Region "Surcharges"

        ''' <summary>Fournit le cheptel concerné par la donnée source du document.</summary>
        ''' <param name="e">Informations de résolution de la propriété </param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnEtatBeginWriteData(ByVal e As EtatWriteDataEventArgs(Of Cotisation))
            ' Checked before the base call so a null argument fails here and not inside the base
            ' handler.
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            MyBase.OnEtatBeginWriteData(e)

            Dim cotisation As Cotisation = e.DataEntity

            Dim facture As Facture = cotisation.Facture
            ' The herd is found from the contribution's third-party number. The invoice is only
            ' read to build the error message.
            Dim cheptel As Cheptel = Cheptel.Load(New IdentifiantCheptel(cotisation.NumeroTiers))

            ' A contribution with no herd stops the whole edition with an exception rather than
            ' skipping this document.
            If (cheptel Is Nothing) Then
                Throw New InvalidOperationException(
                    "Impossible de charger un cheptel à partir du tiers {0} de la facture n°{1} pour établir une liste de boucles disponibles.".ToFormatInvariant(facture.NumeroTiersComplet, facture.IdFacture)
                )
            End If

            ' A False result from the shared preparation cancels this document only. Handled is
            ' set in both cases, including when the document is cancelled.
            If (Not InternalEtatBeginWriteData(cheptel, e.Etat)) Then
                e.Cancel = True
            End If
            e.Handled = True
        End Sub

#End Region 'Surcharges

    End Class

End Namespace
