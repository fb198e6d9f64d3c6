' Builds the ovine/caprine contribution reminder as a document group on GrpBaseCotisation. The
' constructor selects documents by year and passes each to AddDocument inside a Using block, which
' disposes it once it has been added. The overrides supply the model code, title, document type,
' year span, flags and owning service.
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Documents

Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_CotisationOvineCaprine_Rappel
        Inherits GrpBaseCotisation

#Region "Constructeur"

        Public Sub New(ByVal annee As Annee)
            MyBase.New(annee)

            ' 2009 is handled on its own and 2010 to 2012 are handled alike. Any other year falls
            ' through with no document added here.
            Select Case annee
                ' For 2009 the reminder letter is added twice, with Modele1 and then Modele2,
                ' followed by the call with Modele3.
                Case Is = 2009
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia_Rappel(1, annee, NumeroModeleDocument.Modele1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia_Rappel(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Modele3)
                        AddDocument(doc)
                    End Using
                ' From 2010 to 2012 one letter and one call are added, both without a model
                ' number, so each year in this range gets the same two classes.
                Case Is = 2010, 2011, 2012
                    'Cotisation
                    Using Doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia_Rappel(1, annee)
                        AddDocument(Doc)
                    End Using
                    Using Doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee)
                        AddDocument(Doc)
                    End Using
            End Select
        End Sub

#End Region

#Region "Informations"

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 21103
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Appel Cotisation Annuelle - Rappel"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationOC
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' The span 2009 to 2012 lines up with the years the constructor handles.
                Return Annee.GetAnnees(2009, 2012)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                Return True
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
