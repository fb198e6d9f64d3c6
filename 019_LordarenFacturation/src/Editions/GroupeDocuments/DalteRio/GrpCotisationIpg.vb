' Builds the cotisation document sets for the years 2004–2008, as a main group and a reminder
' group on GrpBaseCotisation, both issued by the ServiceElevage67 organism. Each constructor
' passes the year to the base and adds documents by year. 2004–2005 get only the call form. 2006
' gets a letter, an information notice, an operator list and the call form. 2007–2008 get a letter
' and the call form. Any other year adds nothing. The two groups differ only in the letter type;
' all their overrides return the same constants.
Imports Lordaren.Facturation.Editions.Documents.DalteRio
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.DalteRio
    Friend NotInheritable Class GrpCotisationIpg
        Inherits GrpBaseCotisation


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            ' Or evaluates both comparisons. Either year gives one document, the call form.
            If annee = 2004 Or annee = 2005 Then
                Using d As New Doc_AppelCotisation(1)
                    Me.AddDocument(d)
                End Using
            ElseIf annee = 2006 Then
                '  Lettre de facturation (avant l'appel de cotisation)
                Using d As New Doc_Lettre_Cotis_IPG(1, annee)
                    ' In 2006 the group holds four documents in this order: letter, notice,
                    ' operator list and call form.
                    Me.AddDocument(d)
                End Using

                '  Notice d'information
                Using d As New Doc_NoticeIPG_2006(1, annee)
                    ' The operator list added after this notice is created inline without Using,
                    ' so it is the only document in this group that is not disposed here.
                    Me.AddDocument(d)
                End Using

                '  Liste des exploitants (nom / Prenom -> annonce aux TPI)
                Me.AddDocument(New Elevage.Editions.Documents.DocListeVerifN98FromFacture(1))

                '  Appel + BR cotisation départementale IPG
                Using d As New Doc_AppelCotisation(1)
                    Me.AddDocument(d)
                End Using
            ElseIf annee = 2007 Or annee = 2008 Then
                '  Lettre de facturation (avant l'appel de cotisation)
                Using d As New Doc_Lettre_Cotis_IPG(1, annee)
                    ' 2007 and 2008 drop the notice and the list, which leaves the letter and the
                    ' call form.
                    Me.AddDocument(d)
                End Using

                '  Appel + BR cotisation départementale IPG
                Using d As New Doc_AppelCotisation(1)
                    Me.AddDocument(d)
                End Using
            End If
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' The reminder group below returns this same model code.
                Return 101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation EDE"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                ' The span matches the years the constructor handles, so every year offered
                ' produces at least one document.
                Return Annee.GetAnnees(2004, 2008)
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
                Return Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Reminder twin. It uses Doc_Lettre_Cotis_IPG_Rappel in place of the letter; the title, code,
    ''' years and organism are identical.
    ''' </summary>
    Friend NotInheritable Class GrpCotisationIpg_Rappel
        Inherits GrpBaseCotisation


        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)

            If annee = 2004 Or annee = 2005 Then
                '  Appel + BR cotisation départementale IPG
                Using d As New Doc_AppelCotisation(1)
                    Me.AddDocument(d)
                End Using
            ElseIf annee = 2006 Then
                '  Lettre de facturation (avant l'appel de cotisation)
                Using d As New Doc_Lettre_Cotis_IPG_Rappel(1, annee)
                    Me.AddDocument(d)
                End Using

                '  Notice d'information
                Using d As New Doc_NoticeIPG_2006(1, annee)
                    ' As in the main group, the operator list that follows is not wrapped in
                    ' Using.
                    Me.AddDocument(d)
                End Using

                '  Liste des exploitants (nom / Prenom -> annonce aux TPI)
                Me.AddDocument(New Elevage.Editions.Documents.DocListeVerifN98FromFacture(1))

                '  Appel + BR cotisation départementale IPG
                Using d As New Doc_AppelCotisation(1)
                    Me.AddDocument(d)
                End Using
            ElseIf annee = 2007 Or annee = 2008 Then
                '  Lettre de facturation (avant l'appel de cotisation)
                Using d As New Doc_Lettre_Cotis_IPG_Rappel(1, annee)
                    ' Years outside 2004–2008 fall through every branch and leave the group empty.
                    Me.AddDocument(d)
                End Using

                '  Appel + BR cotisation départementale IPG
                Using d As New Doc_AppelCotisation(1)
                    Me.AddDocument(d)
                End Using
            End If
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation EDE"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                Return Annee.GetAnnees(2004, 2008)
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
                Return Elevage.DalteRioGlobals.ServiceElevage67
            End Get
        End Property

    End Class

End Namespace
