' Builds the annual flat-rate bovine contribution call as a group of documents on top of
' GrpBaseCotisation. The constructor picks the documents for the given year and passes each one to
' AddDocument. The read-only overrides describe the group: its model code, title, document type,
' years, reissue and list flags, and owning service. The years returned by Annees are the same two
' years the constructor handles.
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Documents

Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_CotisationBovineForfait
        Inherits GrpBaseCotisation

#Region "Constructeur"

        ''' <summary>
        ''' Each document is created in a Using block, so it is disposed at End Using, right after
        ''' AddDocument returns.
        ''' </summary>
        Public Sub New(ByVal annee As Annee)
            MyBase.New(annee)

            ' Only 2009 and 2010 have a case and there is no Case Else, so for any other year this
            ' constructor adds no document.
            Select Case annee
                ' For 2009 the group gets six documents in this order: two letters, two recaps and
                ' two calls, each pinned to an explicit model number.
                Case Is = 2009
                    'Cotisation
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_Bovine_Quarelia_Forfait(1, annee, NumeroModeleDocument.Modele1)
                        AddDocument(doc)
                    End Using
                    ' The same letter class is added a second time with Modele2, so both variants
                    ' end up in the group.
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_Bovine_Quarelia_Forfait(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using
                    ' The recap with Modele5 is added before the one with Modele4, because the
                    ' order written here is the order of the AddDocument calls.
                    Using doc As New Documents.Quarelia.Doc_Recap_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Modele5)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Recap_Cotis_Bovine_Quarelia(1, annee, NumeroModeleDocument.Modele4)
                        AddDocument(doc)
                    End Using
                    'Appels Cotis
                    Using doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Modele1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using

                ' For 2010 the letter and recap are built without a model number and the call is
                ' pinned to Modele3. Four Doc_Cotis_ documents follow, for seven documents in all.
                Case Is = 2010
                    'Cotisation
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_Bovine_Quarelia_Forfait(1, annee)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Recap_Cotis_Bovine_Quarelia(1, annee)
                        AddDocument(doc)
                    End Using
                    'Appels Cotis
                    Using doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Modele3)  'Modele3 pour 2010
                        AddDocument(doc)
                    End Using
                    ' These four documents take only the leading 1 and no year, unlike the ones
                    ' above them.
                    Using doc As New Documents.Quarelia.Doc_Cotis_ModaliteChequeVirement(1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_ModalitePrelevementAuto(1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_AdhesionPrelevementAuto(1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_DemandeAutorisationPrelevementAuto(1)
                        AddDocument(doc)
                    End Using

            End Select
        End Sub

#End Region

#Region "Informations"

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 20102
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Bovins - Appel Cotisation Annuelle (Forfait)"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' The span 2009 to 2010 matches the two cases in the constructor.
                Return Annee.GetAnnees(2009, 2010)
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
