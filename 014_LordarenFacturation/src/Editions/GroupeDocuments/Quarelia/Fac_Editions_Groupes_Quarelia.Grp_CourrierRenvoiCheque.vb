' Defines a single-document group for the returned-cheque letter on GrpBaseFacture. The
' constructor adds one Doc_Lettre_Renvoi_Cheque whatever the year. The overrides describe the
' group: model code, title, type, years 2009 to 2013, reissue allowed and ShowInList False.
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Documents

Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_CourrierRenvoiCheque
        Inherits GrpBaseFacture

#Region "Constructeur"

        Public Sub New(ByVal annee As Annee)
            MyBase.New(annee)

            ' The document gets no year argument, so every year in Annees yields the same letter.
            ' It is disposed right after AddDocument returns.
            Using doc As New Documents.Quarelia.Doc_Lettre_Renvoi_Cheque(1)
                AddDocument(doc)
            End Using
        End Sub

#End Region

#Region "Informations"

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 29103
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ch. Reg. - Courrier Renvoi Chèque"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.RenvoiCheque
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                Return Annee.GetAnnees(2009, 2013)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                ' Unlike the contribution call groups, this group returns False here.
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region

    End Class
End Namespace
