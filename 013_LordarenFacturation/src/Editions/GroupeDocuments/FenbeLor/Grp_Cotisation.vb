' Builds the annual bovine contribution call groups: the regular call and a special mailing. Each
' constructor chooses its documents from the year and throws InvalidOperationException for any
' year it does not handle. Each Annees property declares the same range the constructor accepts,
' so adding a year means updating both.
Imports GallaTor.Extensions
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References


Namespace Editions.GroupeDocuments.FenbeLor
    ''' <summary>
    ''' Représente le <see cref="GroupeDocuments">groupe de documents</see> Cotisation Bovine - LordaRen (FenbeLor).
    ''' </summary>
    Friend NotInheritable Class Grp_CotisationBovine : Inherits GrpBaseCotisation
        ''' <summary>
        ''' Initialise une nouvelle instance de <see cref="Grp_CotisationBovine"/> relatif à une annee de cotisation.
        ''' </summary>
        ''' <param name="annee">Fournit l'annee pour laquelle est crée le groupe de working-documents.</param>
        Public Sub New(annee As Annee)
            ' The year is compared against integer literals, so each Case matches on the year's
            ' numeric value.
            MyBase.New(annee)
            Select Case annee
                ' 2013, 2014 and 2015 all get the same three documents, added in this order: the
                ' letter, the detail of electronic tag re-invoicing, and the call itself, built
                ' with NumeroModeleDocument.Origine.
                Case 2013, 2014, 2015
                    Using doc01 As New Documents.FenbeLor.Doc_Lettre_Cotis_Bovine_FenbeLor(1, annee)
                        MyBase.AddDocument(doc01)
                    End Using
                    Using doc02 As New Documents.FenbeLor.Doc_DetailRefacturationBoucleElecBovin(1, annee)
                        MyBase.AddDocument(doc02)
                    End Using
                    Using doc As New Documents.FenbeLor.Doc_AppelCotisationFenbeLor(1, annee, NumeroModeleDocument.Origine)
                        MyBase.AddDocument(doc)
                    End Using
                Case Else
                    ' The message shows the rejected year in four-digit notation.
                    Throw New InvalidOperationException("L'année {0} n'est pas gérée dans les appels de cotisation bovine.".ToFormatInvariant(annee.Notation4Chiffres))
            End Select
        End Sub

        ''' <summary>
        ''' Représente le numéro du modèle associé au <see cref="GroupeDocuments">groupe de working-documents</see> (ex : 00244)
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 40101
            End Get
        End Property

        ''' <summary>
        ''' Représente le Titre du types Cotisation Bovine.
        ''' </summary>
        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Bovins - Appel Cotisation Annuelle"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' The range 2013 to 2015 matches the years handled in the constructor.
                Return Annee.GetAnnees(2013, 2015)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                ' Returns True, so this group appears in the list, unlike the direct-debit groups.
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return FenbeLorGlobals.ServiceElevageCara
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Représente le <see cref="GroupeDocuments">groupe de documents</see> Cotisation Bovine - Cas Particulier - LordaRen (FenbeLor).
    ''' </summary>
    Friend NotInheritable Class Grp_CotisationBovine_CasParticuliers : Inherits GrpBaseCotisation

        ''' <summary>
        ''' Only 2014 adds a document: the contribution letter for holdings without a direct-debit
        ''' notice.
        ''' </summary>
        Public Sub New(annee As Annee)
            MyBase.New(annee)
            Select Case annee
                Case 2014
                    Using myDoc As New Documents.FenbeLor.Doc_Lettre_Cotis_Bovine_SansAvisPrel_FenbeLor(1, annee)
                        MyBase.AddDocument(myDoc)
                    End Using
                Case 1950
                Case Else
                    Throw New InvalidOperationException("L'année {0} n'est pas gérée dans les appels de cotisation bovine.".ToFormatInvariant(annee.Notation4Chiffres))
            End Select
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 40108
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Bovins - Appel Cotisation Annuelle - Envoi spécial"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                ' Uses the same document type as the regular bovine call.
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' Passing 2014 as both bounds limits the group to that single year, which is the
                ' only year the constructor fills with a document.
                Return Annee.GetAnnees(2014, 2014)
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
                Return FenbeLorGlobals.ServiceElevageCara
            End Get
        End Property
    End Class
End Namespace
