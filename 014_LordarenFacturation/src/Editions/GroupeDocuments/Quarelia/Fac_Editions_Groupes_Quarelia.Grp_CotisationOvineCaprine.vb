Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.Extensions
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Documents

Namespace Editions.GroupeDocuments.Quarelia
    ''' <summary>
    ''' Builds the sheep/goat fee call for 2009 to 2012. A year outside these branches, 2013
    ''' included, matches no Case and yields an empty group with no error.
    ''' </summary>
    Friend NotInheritable Class Grp_CotisationOvineCaprine
        Inherits GrpBaseCotisation

#Region "Constructeur"

        ''' <summary>
        ''' The base constructor runs first with the year. Then the one branch whose whole-year
        ''' value equals the Annee adds that year's documents, in the order written.
        ''' </summary>
        Public Sub New(ByVal annee As Annee)
            MyBase.New(annee)

            Select Case annee
                Case Is = 2009
                    ' 2009 builds five documents: the letter in Modele1 and Modele2, the recap in
                    ' Modele1 and Modele2, then a single call in Modele3.
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia(1, annee, NumeroModeleDocument.Modele1)
                        ' As in every branch, the document is disposed when its Using block ends,
                        ' right after AddDocument returns.
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using
                    ' In 2009 the recap is added in Modele1 then Modele2. This differs from the
                    ' bovine recap, which uses Modele5 and Modele4.
                    Using doc As New Documents.Quarelia.Doc_Recap_Cotis_OvineCaprine_Quarelia(1, annee, NumeroModeleDocument.Modele1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Recap_Cotis_OvineCaprine_Quarelia(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using
                    'Appels Cotis
                    Using doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee, NumeroModeleDocument.Modele3)
                        ' Modele3 keeps the 2009 sheep/goat call apart from Modele1 and Modele2,
                        ' which the bovine reminder uses for its 2009 calls.
                        AddDocument(doc)
                    End Using
                ' 2010 is the largest set, with ten documents: two letters, two
                ' InfoIdentElectronique documents, two BonCommandeOC documents, the call, and then
                ' three direct-debit documents.
                Case Is = 2010
                    'Cotisation
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia(1, annee, NumeroModeleDocument.Modele1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using

                    ' pas de recap Pour OC
                    'Appels Cotis
                    Using doc As New Documents.Quarelia.Doc_Cotis_InfoIdentElectronique_Quarelia(1, annee, NumeroModeleDocument.Modele1)
                        ' The InfoIdentElectronique and BonCommandeOC documents follow the same
                        ' Modele1-then-Modele2 pairing as the letters.
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_InfoIdentElectronique_Quarelia(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_BonCommandeOC_Quarelia(1, annee, NumeroModeleDocument.Modele1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_BonCommandeOC_Quarelia(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using
                    ' In 2010 the call uses the constructor with no model number, as it does in
                    ' later years.
                    Using doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee)
                        AddDocument(doc)
                    End Using
                    ' The cheque/transfer terms notice that the bovine group adds in 2010 is not
                    ' added here. Only the three direct-debit documents are.
                    Using doc As New Documents.Quarelia.Doc_Cotis_ModalitePrelevementAuto(1)
                        ' The three direct-debit documents take only the leading 1, with no year
                        ' or model number, and they are added last.
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_AdhesionPrelevementAuto(1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_DemandeAutorisationPrelevementAuto(1)
                        AddDocument(doc)
                    End Using

                ' 2011 adds four documents: one letter built without a model, the two
                ' InfoIdentElectronique documents, and the call. The BonCommandeOC and
                ' direct-debit documents of 2010 are not repeated.
                Case Is = 2011
                    'Cotisation
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia(1, annee)
                        AddDocument(doc)
                    End Using
                    'Appels Cotis

                    Using doc As New Documents.Quarelia.Doc_Cotis_InfoIdentElectronique_Quarelia(1, annee, NumeroModeleDocument.Modele1)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_Cotis_InfoIdentElectronique_Quarelia(1, annee, NumeroModeleDocument.Modele2)
                        AddDocument(doc)
                    End Using
                    Using doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee)
                        AddDocument(doc)
                    End Using

                ' 2012 is the smallest set, with just the letter and the call, both built without
                ' a model number.
                Case Is = 2012
                    'Cotisation
                    Using doc As New Documents.Quarelia.Doc_Lettre_Cotis_OvineCaprine_Quarelia(1, annee)
                        AddDocument(doc)
                    End Using
                    'Appels Cotis
                    Using doc As New Documents.Quarelia.Doc_AppelCotisationQuarelia(1, annee)
                        AddDocument(doc)
                    End Using

            End Select
        End Sub

#End Region

#Region "Informations"

        ''' <summary>
        ''' Same value as Grp_CotisationOvineCaprine_Rappel returns.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                ' This is a fixed code identifying the group, distinct from the bovine reminder's
                ' 20101.
                Return 21103
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Ovins/Caprins - Appel Cotisation Annuelle"
            End Get
        End Property

        ''' <summary>
        ''' Reports the sheep/goat fee call type, where the bovine reminder reports
        ''' AppelCotisationBovin.
        ''' </summary>
        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                ' Sheep/goat groups report Identification, where the bovine groups report
                ' AvisEcheance.
                Return TypeDocEdit.AppelCotisationOC
            End Get
        End Property

        Public Overrides ReadOnly Property Annees As AnneeCollection
            Get
                ' The range 2009 to 2012 lines up with the four Case branches, so every year
                ' offered from this list gets at least two documents.
                Return Annee.GetAnnees(2009, 2012)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                ' Reissue is allowed, as it is for the bovine reminder.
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
                ' Uses the same organisme code as the bovine reminder group.
                Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region

    End Class
End Namespace
