Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Documents

Namespace Editions.GroupeDocuments.Quarelia
    ''' <summary>
    ''' Assembles the reminder set for the bovine annual fee call. The constructor fills the group
    ''' with letter and call documents chosen by year, and the read-only properties give the fixed
    ''' code, title, type, year range and organisme that describe the group.
    ''' </summary>
    Friend NotInheritable Class Grp_CotisationBovine_Rappel
        Inherits GrpBaseCotisation

#Region "Constructeur"

        ''' <summary>
        ''' The base constructor runs first with the same year, and then the Select adds documents
        ''' to the group. Every document here is built with 1 as its first argument, then the year
        ''' and a model number.
        ''' </summary>
        Public Sub New(ByVal an As Annee)
            MyBase.New(an)

            ' 2009 keeps two letter models and two call models. 2010 to 2013 share one pair, both
            ' Modele0.
            Select Case an
                Case Is = 2009
                    ' For 2009, four documents are added in this order: reminder letter Modele1,
                    ' reminder letter Modele2, call Modele1, then call Modele2.
                    Using Doc As New Documents.Quarelia.Doc_Lettre_Cotis_Bovine_Quarelia_Rappel(1, an, NumeroModeleDocument.Modele1)
                        ' Each Using block disposes its document as soon as AddDocument returns.
                        AddDocument(Doc)
                    End Using
                    Using Doc As New Documents.Quarelia.Doc_Lettre_Cotis_Bovine_Quarelia_Rappel(1, an, NumeroModeleDocument.Modele2)
                        AddDocument(Doc)
                    End Using
                    Using Doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, an, NumeroModeleDocument.Modele1)
                        AddDocument(Doc)
                    End Using
                    Using Doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, an, NumeroModeleDocument.Modele2)
                        AddDocument(Doc)
                    End Using

                ' The years listed here must match Annees (2009 to 2013), since each year offered
                ' there needs a branch.
                Case Is = 2010, 2011, 2012, 2013
                    ' For 2011, for example, exactly two documents are added: the reminder letter
                    ' and then the call.
                    Using Doc As New Documents.Quarelia.Doc_Lettre_Cotis_Bovine_Quarelia_Rappel(1, an, NumeroModeleDocument.Modele0)
                        AddDocument(Doc)
                    End Using
                    Using Doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, an, NumeroModeleDocument.Modele0)
                        AddDocument(Doc)
                    End Using

                ' Unlike the flat-rate group, an unhandled year fails here with the year in four
                ' digits, rather than building an empty group.
                Case Else
                    ' This is reached by 2008 or earlier and by 2014 or later. The constructor
                    ' throws before it finishes, so the caller gets no instance of the group.
                    Throw New InvalidOperationException(
                        "L'année {0} n'est pas gérée dans les rappels de cotisation bovine.".ToFormatInvariant(an.Notation4Chiffres))
            End Select
        End Sub

#End Region

#Region "Informations"

        ''' <summary>
        ''' Differs from the flat-rate group's 20102.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' This is a fixed code for the group, distinct from the 21103 that the sheep/goat
                ' fee group returns.
                Return 20101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Bovins - Appel Cotisation Annuelle - Rappel"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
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
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                ' Returns the same organisme code as the sheep/goat fee group.
                Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region

    End Class
End Namespace
