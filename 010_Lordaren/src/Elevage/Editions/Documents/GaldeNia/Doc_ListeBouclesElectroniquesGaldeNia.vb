Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.Documents
Imports Lordaren.Elevage.Objets.Statistiques

Namespace Elevage.Editions.Documents.GaldeNia

    ''' <summary>
    ''' Detailed list of the electronic bovine ear tags ordered by a herd over the period of its
    ''' count, on the same template as the list joined to the contribution.
    ''' </summary>
    Friend NotInheritable Class Doc_ListeBouclesElectroniquesGaldeNia
        Inherits BaseDetailBoucleElecBovin(Of BilanBoucBovinElec)

        ''' <summary>
        ''' The copy count goes straight to BaseDetailBoucleElecBovin; this class adds only the
        ''' template, the title and the data mapping.
        ''' </summary>
        Public Sub New(ByVal nombreExemplaires As Integer)
            MyBase.New(nombreExemplaires)
        End Sub

        Public Overrides ReadOnly Property Description As String
            Get
                Return "Liste détaillée des boucles élec. bovines commandées"
            End Get
        End Property

        Protected Overrides Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
            ' Here e is checked before the base call, the reverse of the placards' order.
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnLoadingDocuments(e)
            ' The template sits in the Bovins folder, not ManifElevage.
            e.ModeleFileName = ModeleDirectory & "\Bovins\LANRANEX - Liste boucles électroniques commandées.doc"
        End Sub

        Protected Overrides Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of BilanBoucBovinElec, GallaTor.Office.Interop.WordDocument))
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            MyBase.OnDocumentBeginWriteData(e)
            Dim bilan As BilanBoucBovinElec = e.DataEntity
            ' The period runs from DateDebutPeriode to DateFinPeriode; when WriteDocument returns
            ' False the method leaves without setting Handled, so e keeps whatever Handled the
            ' base left.
            If Not MyBase.WriteDocument(e, bilan.AdresseCourrier, bilan.NumeroCheptel, New Periode(bilan.DateDebutPeriode, bilan.DateFinPeriode)) Then Exit Sub
            e.Handled = True
        End Sub

    End Class

End Namespace
