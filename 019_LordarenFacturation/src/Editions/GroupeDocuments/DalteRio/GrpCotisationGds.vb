' Builds the document sets for the departmental GDS bovine cotisation: a main group and a reminder
' group on GrpBaseCotisation. Each constructor hands the year to the base and then walks a chain
' of year branches. The chosen branch decides which letters, letter model numbers (NonDefini,
' Modele01, Modele02) and call form are added, and in what order. No branch covers years after
' 2014, so such a year leaves the group with no documents. The overrides are constants: model code
' 10101, organism Gds67, reprint allowed, shown in the list, and years from Annee.GetAnnees(2007).
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.Documents.DalteRio
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.DalteRio
    Friend NotInheritable Class GrpCotisationGds
        Inherits GrpBaseCotisation


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Every year up to 2008 gets a single letter with no model number and no call form.
            If annee <= 2008 Then
                Using d As New Doc_Lettre_Cotis_GDS(1, annee, NumeroModeleDocument.NonDefini)
                    Me.AddDocument(d)
                End Using
            ElseIf annee = 2009 Then
                '  Lettre de facturation (avant l'appel de cotisation)
                Using d As New Doc_Lettre_Cotis_GDS(1, annee, NumeroModeleDocument.Modele01)
                    Me.AddDocument(d)
                End Using
                ' Only 2009 issues two variants of the letter, Modele01 then Modele02, ahead of
                ' the call form. 2010 goes back to one NonDefini letter.
                Using d As New Doc_Lettre_Cotis_GDS(1, annee, NumeroModeleDocument.Modele02)

                    Me.AddDocument(d)
                End Using
                Using d As New Doc_AppelCotisation_GDS(1)
                    Me.AddDocument(d)
                End Using
            ElseIf annee = 2010 Then
                '  Lettre de facturation (avant l'appel de cotisation)
                Using d As New Doc_Lettre_Cotis_GDS(1, annee, NumeroModeleDocument.NonDefini)

                    Me.AddDocument(d)
                End Using

                '  Appel + BR cotisation départementale GDS (2010)
                Using d As New Doc_AppelCotisation_GDS(1)
                    Me.AddDocument(d)
                End Using
            ElseIf annee = 2011 Or annee = 2012 Then
                '  appel Cotisation GDS 2011 départemental et autres cotisations
                Using d As New Doc_AppelCotisation_GDS(1)
                    ' In 2011 and 2012 the call form is the only document; no letter is added.
                    Me.AddDocument(d)
                End Using
            ElseIf annee = 2013 Or annee = 2014 Then
                ' 2013 and 2014 switch to the optional (Facultatif) call form. Any year past 2014,
                ' for example 2015, matches no branch and adds nothing.
                Using d As New Doc_AppelCotisation_GDS_Facultatif(1)
                    Me.AddDocument(d)
                End Using
            End If
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 10101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation GDS"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                ' GetAnnees gets a single year here, unlike the two-bound calls in the other
                ' groups.
                Return Annee.GetAnnees(2007)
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
    ''' Reminder group. It shares model code 10101 with the main group, but its title is its own.
    ''' </summary>
    Friend NotInheritable Class GrpCotisationGds_Rappel
        Inherits GrpBaseCotisation


        Public Sub New(ByVal an As Annee)
            MyBase.New(an)

            ' The reminder letter model depends on the year. Before 2007 it is Modele01; 2007 gets
            ' Modele01 and Modele02; 2008 gets Modele01 only; from 2009 it is NonDefini followed
            ' by a call form.
            If an < 2007 Then
                Using d As New Doc_Lettre_Cotis_GDS_Rappel(1, an, NumeroModeleDocument.Modele01)
                    Me.AddDocument(d)
                End Using
            ElseIf an = 2007 Then
                Using d As New Doc_Lettre_Cotis_GDS_Rappel(1, an, NumeroModeleDocument.Modele01)
                    Me.AddDocument(d)
                End Using
                Using d As New Doc_Lettre_Cotis_GDS_Rappel(1, an, NumeroModeleDocument.Modele02)
                    Me.AddDocument(d)
                End Using
            ElseIf an = 2008 Then
                Using d As New Doc_Lettre_Cotis_GDS_Rappel(1, an, NumeroModeleDocument.Modele01)
                    Me.AddDocument(d)
                End Using

            ElseIf an >= 2009 And an <= 2012 Then
                ' Example: an = 2010 fails the first three tests, falls in 2009–2012, and adds a
                ' NonDefini reminder letter and then the GDS call form.
                Using d As New Doc_Lettre_Cotis_GDS_Rappel(1, an, NumeroModeleDocument.NonDefini)
                    Me.AddDocument(d)
                End Using
                '  Appel + BR cotisation départementale GDS
                Using d As New Doc_AppelCotisation_GDS(1)
                    Me.AddDocument(d)
                End Using
            ElseIf an = 2013 Or an = 2014 Then
                Using d As New Doc_Lettre_Cotis_GDS_Rappel(1, an, NumeroModeleDocument.NonDefini)
                    Me.AddDocument(d)
                End Using
                ' Unlike the main group, 2013–2014 keep a letter before the optional call form.
                ' Years after 2014 add nothing.
                Using d As New Doc_AppelCotisation_GDS_Facultatif(1)
                    Me.AddDocument(d)
                End Using
            End If
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 10101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation GDS - Rappel"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                Return Annee.GetAnnees(2007)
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
