' Assembles the document set printed for the flat-rate bovine cotisation, as a main group and a
' reminder group built on GrpBaseCotisation. Each constructor passes the year to the base and then
' adds documents according to that year. Up to 2008 only the flat-rate letter is added. From 2009
' on, the GDS flat-rate call form follows the letter. All other members are fixed overrides: model
' code 10102, title, document type, organism Gds67, reprint allowed, shown in the list, and the
' years from Annee.GetAnnees(2007, 2010).
Imports Lordaren.Facturation.Editions.Documents.DalteRio
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.DalteRio
    Friend NotInheritable Class GrpCotisationForfaitGds
        Inherits GrpBaseCotisation


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Tests Me.Annee, the year kept by the base constructor, against a plain integer. For
            ' example, 2008 gives one document, while 2009 takes the Else branch and gives two
            ' documents, the letter first.
            If Me.Annee <= 2008 Then
                ' Each document is disposed when its Using block ends, right after AddDocument has
                ' been given it. Every Using block in these groups follows the same pattern.
                Using d As New Doc_Lettre_Cotis_Forfait(1, annee)
                    Me.AddDocument(d)
                End Using
            Else
                Using d As New Doc_Lettre_Cotis_Forfait(1, annee)
                    Me.AddDocument(d)
                End Using
                Using d As New Doc_AppelCotisation_GDS_Forfait(1)
                    Me.AddDocument(d)
                End Using
            End If
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 10102
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation forfaitaire"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                ' The reminder group below offers the same years.
                Return Annee.GetAnnees(2007, 2010)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                Return Elevage.DalteRioGlobals.Gds67
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Twin of the group above for reminders. Every override returns the same value, including the
    ''' title and model code 10102, so only the letter type differs.
    ''' </summary>
    Friend NotInheritable Class GrpCotisationForfaitGds_Rappel
        Inherits GrpBaseCotisation


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Tests the parameter instead of Me.Annee. For whole years, < 2009 picks the same
            ' years as <= 2008 above.
            If annee < 2009 Then
                Using d As New Doc_Lettre_Cotis_Forfait_Rappel(1, annee)
                    Me.AddDocument(d)
                End Using
            Else
                Using d As New Doc_Lettre_Cotis_Forfait_Rappel(1, annee)
                    Me.AddDocument(d)
                End Using
                Using d As New Doc_AppelCotisation_GDS_Forfait(1)
                    Me.AddDocument(d)
                End Using
            End If
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 10102
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation forfaitaire"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                Return Annee.GetAnnees(2007, 2010)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                Return Elevage.DalteRioGlobals.Gds67
            End Get
        End Property

    End Class

End Namespace
