Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.Documents.GaldeNia
Imports Lordaren.Facturation.Editions.GroupeDocuments

Namespace Facturation.Editions.GroupeDocuments.GaldeNia

    ''' <summary>
    ''' Direct-debit membership of a herd keeper: the membership form, the SEPA mandate, then the
    ''' information sheet.
    ''' </summary>
    Friend NotInheritable Class GrpAdhesionPrelAuto
        Inherits GrpBaseTiers

        Public Sub New(annee As Annee)
            MyBase.New(annee)
            ' Each Using block disposes its document as soon as AddDocument returns; the three
            ' documents are added in order: membership form, SEPA mandate, information sheet.
            Using adhesion As New Doc_AdhesionPrelevementAutoGaldeNia(1)
                AddDocument(adhesion)
            End Using
            Using mandat As New Doc_MandatPrelevementSepaGaldeNia_Tiers(1)
                AddDocument(mandat)
            End Using
            ' Only the information sheet receives the year; the form and the mandate take just a
            ' copy count of 1.
            Using info As New Doc_Info_AdhesionPrelevementAutoGaldeNia(1, annee)
                AddDocument(info)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' The code comes from the IdPublipostage value for this group.
                Return IdPublipostage.AdhesionPrelevementAutomatiqueGaldeNia
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "GaldeNia - Adhesion Prélèvement Automatique"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.GestionPrelAuto
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' The year list is built by Annee.GetAnnees from 2016.
                Return Annee.GetAnnees(2016)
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
                ' The organisation code is read from GaldeNiaGlobals.ServiceElevageSyroren in the
                ' Elevage namespace, not from the Facturation namespace this class belongs to.
                Return Elevage.GaldeNiaGlobals.ServiceElevageSyroren
            End Get
        End Property

    End Class

End Namespace
