Imports GallaTor.Extensions
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.References

Namespace Editions.Documents.FenbeLor


    ''' <summary>
    ''' List of electronic bovine ear tags re-invoiced in a contribution. It is produced only when
    ''' the contribution bills N-10 tags or R2 electronic tags; otherwise it is cancelled rather
    ''' than printed empty.
    ''' </summary>
    Friend NotInheritable Class Doc_DetailRefacturationBoucleElecBovin
        Inherits Lordaren.Elevage.Editions.Documents.BaseDetailBoucleElecBovin(Of Lordaren.Facturation.Objets.Cotisation)

        ' Membres privés
        Private ReadOnly _Annee As Annee

        ' Méthodes publics: constructeur
        Public Sub New(nombreExemplaires As Integer, annee As Annee)
            MyBase.New(nombreExemplaires)

            ' Contrôle anat
            If annee Is Nothing Then
                Throw New ArgumentNullException("annee")
            End If

            ' La variable de réception
            _Annee = annee
        End Sub


        ' Propriétés publics: retourne la description du document
        Public Overrides ReadOnly Property Description As String
            Get
                Return "Liste détaillée boucle élec. bovines refacturées - Cotisation bovine {0}".ToFormatInvariant(_Annee)
            End Get
        End Property


        Protected Overrides Sub OnLoadingDocuments(e As GallaTor.Objets.Editions.LoadingDocumentsInteropEventArgs)
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnLoadingDocuments(e)

            ' Chargement du document
            e.ModeleFileName = Me.ModeleDirectory & "\Cotisation\Divers\CARAE - Liste boucles électronique refacturées.doc"

        End Sub


        Protected Overrides Sub OnDocumentBeginWriteData(e As GallaTor.Objets.Editions.DocumentWriteDataEventArgs(Of Lordaren.Facturation.Objets.Cotisation, GallaTor.Office.Interop.WordDocument))
            If (e Is Nothing) Then
                Throw New ArgumentNullException("e")
            End If

            MyBase.OnDocumentBeginWriteData(e)

            ' Déclaration des variables locales
            Dim cot As Lordaren.Facturation.Objets.Cotisation
            Dim f As Lordaren.Facturation.Objets.Facture
            Dim an As Annee
            Dim prd As Periode
            Dim idCheptel As IdentifiantCheptel

            ' On remplit les variables locales
            f = e.DataEntity.Facture
            cot = e.DataEntity
            ' Tags are looked up over the year before the campaign. Campaign N gives a period from
            ' the first to the last day of year N-1.
            an = cot.Campagne - 1
            Dim LibelleCheptel As String = f.Tiers.FormattedNumeroTiers

            ' Contrôle de la présence de boucles R2 élec. refacturées ou de boucles N-10 refacturées
            If cot.AvecFactBouclesN10 = True Or cot.AvecFactBouclesR2Elec = True Then

                ' Création de l'intervalle de traitement
                prd = New Periode(an.PremierJour, an.DernierJour)
                idCheptel = New IdentifiantCheptel(cot.NumeroTiers)

                ' When WriteDocument returns False the method exits before Handled is set.
                If WriteDocument(e,
                             f,
                             idCheptel,
                             prd,
                             cot.NombreBouclesN10,
                             cot.NombreBouclesR2Elec) Then
                Else
                    Exit Sub
                End If
            Else
                ' Il est inutile de créer ce document VIDE.
                e.Cancel = True
            End If

            ' On marque l'evènement comme traité
            e.Handled = True
        End Sub


    End Class

End Namespace
