' Base for the placard document groups over BovinPresente. It passes SuiviBehaviour 1 to the base
' constructor and seals reissue, list display and history off for every group derived from it.
' Subclasses only add their documents and supply a model code and a title.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.GroupeDocuments
    Public MustInherit Class GrpBaseManifElevageBovin
        Inherits BaseOfficeGroupeDocument(Of BovinPresente)

        Protected Sub New()
            MyBase.New(CType(1, GallaTor.Objets.Editions.SuiviBehaviour))
        End Sub

        ''' <summary>
        ''' NotOverridable, so no placard group can turn reissue, listing or history back on.
        ''' </summary>
        Public NotOverridable Overrides ReadOnly Property HasReedition() As Boolean
            Get
                Return False
            End Get
        End Property

        Public NotOverridable Overrides ReadOnly Property ShowInList() As Boolean
            Get
                Return False
            End Get
        End Property

        Protected NotOverridable Overrides ReadOnly Property CanHistoriseEdition() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Both creation methods throw NotSupportedException, in line with CanHistoriseEdition
        ''' being False; a caller that ignores that flag fails here.
        ''' </summary>
        Protected NotOverridable Overrides Function CreateEditionInitiale(ByVal entity As BovinPresente, ByVal modeEdition As ModeEdition, ByVal suiviReponse As Boolean) As IEditHisto
            Throw New NotSupportedException("Les éditions relatives aux panneaux des manifestations d'élevage ne peuvent pas être historisées.")
        End Function
        Protected NotOverridable Overrides Function CreateEditionRelance(ByVal edit As IEditHisto, ByVal suiviReponse As Boolean) As IEditHisto
            Throw New NotSupportedException("Les éditions relatives aux panneaux des manifestations d'élevage ne peuvent pas être relancées.")
        End Function
    End Class
End Namespace
