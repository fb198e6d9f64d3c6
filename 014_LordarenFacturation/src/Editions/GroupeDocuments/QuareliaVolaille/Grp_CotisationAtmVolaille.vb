' Defines the group of documents printed for the poultry ATM fee call of one year. The constructor
' chooses the documents from that year, and fixed properties give the group its model code, title,
' document type, organisation and the years it offers. Years before 2010 leave the group empty,
' and later years get more documents than earlier ones.
Imports Lordaren.Elevage
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.QuareliaVolaille
Friend NotInheritable Class Grp_CotisationAtmVolaille
    Inherits GrpBaseCotisation

    Public Sub New(annee As Annee)
        MyBase.New(annee)

        ' Years before 2010 add nothing. 2010 and 2011 to 2014 each add the same single fee call
        ' built on the optional-item model. Any later year adds four documents in this order: the
        ' letter, the fee call, the attestation and a copy of the fee call, each made with 1 as
        ' its first argument.
        Select Case annee
            Case Is < 2010
                ' Pas de cotisation

            Case 2010
                ' Each Using block disposes its document at End Using, right after it has been
                ' passed to AddDocument.
                Using doc As New Documents.QuareliaVolaille.Doc_AppelCotisationCotisationAtmVolaille(1, annee, NumeroModeleDocument.AppelCotisation_AvecFacultatif)
                    Me.AddDocument(doc)
                End Using

            Case 2011, 2012, 2013, 2014
                Using doc As New Documents.QuareliaVolaille.Doc_AppelCotisationCotisationAtmVolaille(1, annee, NumeroModeleDocument.AppelCotisation_AvecFacultatif)
                    Me.AddDocument(doc)
                End Using

            Case Else
                Using doc As New Documents.QuareliaVolaille.Doc_Lettre_AppelCotisationAtmVolaille(1, annee)
                    Me.AddDocument(doc)
                End Using

                Using doc As New Documents.QuareliaVolaille.Doc_AppelCotisationCotisationAtmVolaille(1, annee, NumeroModeleDocument.AppelCotisation_AvecFacultatif)
                    Me.AddDocument(doc)
                End Using

                Using doc As New Documents.QuareliaVolaille.Doc_Attestation_AtmVolaille(1, annee)
                    Me.AddDocument(doc)
                End Using

                Using doc As New Documents.QuareliaVolaille.Doc_AppelCotisationCotisationAtmVolailleCopie(1, annee, NumeroModeleDocument.AppelCotisation_AvecFacultatif)
                    Me.AddDocument(doc)
                End Using

        End Select
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 30103
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Volailles - Cotisation ATM"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.AppelCotisationVolaille
        End Get
    End Property

    Public Overrides ReadOnly Property Annees As AnneeCollection
        Get
            ' The years offered come from Annee.GetAnnees with 2011 as its only argument. The
            ' constructor's 2010 and earlier branches run only when it is built with such a year.
            Return Annee.GetAnnees(2011)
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
            Return QuareliaGlobals.QuareliaVolaille
        End Get
    End Property
End Class
End Namespace
