' Abstract base for cotisation groups that start with a Doc_Cotis_AvisPrelevementAutoFenbeLor
' document, added for every year with no selection by year. It fixes the year span, the reissue
' flag, the hidden-from-list flag, the owning service and the document type, and leaves the other
' members to the base or derived classes.
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.Quarelia
    Friend MustInherit Class Grp_Cotisation_BaseAvisPrelevementAuto
        Inherits GrpBaseCotisation

        ''' <summary>
        ''' This constructor is protected, so only derived groups can build it. Their MyBase.New
        ''' call must come first, so this document is added before any document of their own.
        ''' </summary>
        Protected Sub New(ByVal annee As Annee)
            MyBase.New(annee)
            Using doc As New Documents.FenbeLor.Doc_Cotis_AvisPrelevementAutoFenbeLor(1, annee)
                AddDocument(doc)
            End Using
        End Sub

#Region "Informations"

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                Return Annee.GetAnnees(2010, 2013)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AvisPrelevement
            End Get
        End Property

#End Region

    End Class
End Namespace
