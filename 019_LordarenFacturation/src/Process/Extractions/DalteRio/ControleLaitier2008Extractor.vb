' Extracts the 2008 milk-recording visits and turns the selected ones into orders. Rechercher
' loads a ControleLaitier2008Collection for one period, the columns from FieldsInfo let the user
' tick rows, and GenerateCommandes builds and saves a Commande for each usable selected row, with
' base-contribution, present-cow and robot articles. _Elements is the state every member shares:
' the count and selection members read it, ClearData empties it, and each saved order removes its
' row. Rechercher has to run first, because until then the members only see the collection created
' by the constructor.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Core
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets.Extractions.DalteRio
Imports Lordaren.Elevage
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.InterServices.Objets

Namespace Process.Extractions.DalteRio

    ''' <summary>
    ''' Implémente l'extractor pour les contrôles laitiers année 2008
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ControleLaitier2008Extractor
        Inherits BaseExtractPrestation
        Implements ICommandeExtractor

        ''' <summary>
        ''' Each successful Rechercher replaces this collection outright, so a reference taken
        ''' earlier through Data still points to the old rows.
        ''' </summary>
        Private _Elements As ControleLaitier2008Collection

        Public Sub New()
            ' The base class receives the service key and the CONT_LAIT code. The Organisme and
            ' Prestation properties return what it exposes as InternalOrganisme and
            ' InternalPrestation.
            MyBase.New(DalteRioGlobals.ServiceElevage67, "CONT_LAIT")
            _Elements = ControleLaitier2008Collection.NewInstance()
        End Sub

        Public ReadOnly Property Data() As Object Implements ICommandeExtractor.Data
            Get
                Return _Elements
            End Get
        End Property

        Public ReadOnly Property NombreSelectionne() As Integer Implements ICommandeExtractor.NombreSelectionne
            Get
                ' Reports the collection's own count of selected rows, while NombreTotal reports
                ' every loaded row, selected or not.
                Return _Elements.NombreTotalSelectionne
            End Get
        End Property

        Public ReadOnly Property NombreTotal() As Integer Implements ICommandeExtractor.NombreTotal
            Get
                Return _Elements.Count
            End Get
        End Property

        Public Function FieldsInfo(an As Annee, periode As String) As DataFieldInfoCollection Implements ICommandeExtractor.FieldsInfo
            Dim fields As New DataFieldInfoCollection()

            ' The third argument names the row property each column shows. The columns from the
            ' control date onward are given False for both boolean flags, and the earlier ones
            ' True.
            fields.Add("*", 20, "Selected", False, True, FieldSortMode.NaturalSort, FieldVisualType.CheckBox)
            fields.Add("Type facture", 75, "LibelleTypeFacture", True, True, FieldSortMode.NaturalSort, FieldVisualType.Text)
            fields.Add("Cheptel", 63, "NumeroCheptel", True, True, FieldSortMode.NaturalSort, FieldVisualType.Text)
            fields.Add("Nom", 150, "NomEleveur", True, True, FieldSortMode.NaturalSort, FieldVisualType.Text)
            fields.Add("Commune", 100, "Commune", True, True, FieldSortMode.NaturalSort, FieldVisualType.Text)
            fields.Add("Type contrat", 63, "TypeContrat", True, True, FieldSortMode.NaturalSort, FieldVisualType.Text)
            fields.Add("Sect.", 45, "SecteurCl", True, True, FieldSortMode.NaturalSort, FieldVisualType.Text)
            fields.Add("Ballmann sans cotis.", 45, "BallmannExemptCotisationBase", True, True, FieldSortMode.NaturalSort, FieldVisualType.CheckBox)
            fields.Add("Date Contrôle", 63, "LibelleDateControle", False, False, FieldSortMode.NaturalSort, FieldVisualType.DateText)
            fields.Add("Nb. VP", 30, "NombreVachesPresentes", False, False, FieldSortMode.NaturalSort, FieldVisualType.Text)
            fields.Add("Observations", 400, "Commentaire", False, False, FieldSortMode.NaturalSort, FieldVisualType.Text)

            Return fields
        End Function

        Public ReadOnly Property UseCategorieCheptelPanel() As Boolean Implements ICommandeExtractor.UseCategorieCheptelPanel
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property ShowErrorsPanel() As Boolean Implements ICommandeExtractor.ShowErrorsPanel
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property PeriodeFacturation() As TypePeriodeFacturation Implements ICommandeExtractor.PeriodeFacturation
            Get
                Return TypePeriodeFacturation.Mensuel
            End Get
        End Property

        Public ReadOnly Property Organisme() As Organisme Implements ICommandeExtractor.Organisme
            Get
                Return InternalOrganisme
            End Get
        End Property

        Public ReadOnly Property Prestation() As Prestation Implements ICommandeExtractor.Prestation
            Get
                Return InternalPrestation
            End Get
        End Property

        Public ReadOnly Property Annees() As AnneeCollection Implements ICommandeExtractor.Annees
            Get
                ' la seule année de cette extraction est 2008
                Return Annee.GetAnnees(2008, 2008)
            End Get
        End Property

        Public Sub SelectAll() Implements ICommandeExtractor.SelectAll
            _Elements.SelectAll()
        End Sub

        Public Sub SelectNone() Implements ICommandeExtractor.SelectNone
            _Elements.SelectNone()
        End Sub

        Public Sub Rechercher(an As Annee, periode As String, departement As Departement, nbMax As Integer, adhHcp As Boolean, adhCpl As Boolean, adhCpv As Boolean, adhCplv As Boolean) Implements ICommandeExtractor.Rechercher
            ' Without a Prestation from the base class, the search does nothing and the previously
            ' loaded rows stay in place.
            If InternalPrestation IsNot Nothing Then
                If an Is Nothing Then Throw New ArgumentNullException("an")
                ' Any year other than 2008 shows a critical message and returns, leaving _Elements
                ' unchanged. This matches the single year offered by Annees.
                If an <> 2008 Then
                    UserMessage.MessageCritical("Année non valide", "L'extraction n'est pas permise pour des années différentes de 2008.")
                    Return
                End If

                ' periode must be a numeric string, because CInt turns it into the period number
                ' whose last day becomes the cut-off date. For example, "3" gives the last day of
                ' period 3 of 2008; a non-numeric value makes CInt throw.
                Dim dateLimite As Date = an.DonneDernierJourPeriode(CInt(periode))
                _Elements = ControleLaitier2008Collection.Load(an, InternalPrestation, departement, nbMax, periode, dateLimite, AddressOf HandleBaseFormEvents)
            End If
        End Sub

        Public Sub ClearData() Implements ICommandeExtractor.ClearData
            _Elements.Clear()
        End Sub

        Public Sub GenerateCommandes(an As Annee, periode As String) Implements ICommandeExtractor.GenerateCommandes
            ' If the organisme, the prestation or the year is missing, no order is produced and
            ' nothing is reported.
            If InternalOrganisme IsNot Nothing AndAlso InternalPrestation IsNot Nothing AndAlso an IsNot Nothing Then

                ' on fait des commandes avec ces éléments
                For i As Integer = 0 To _Elements.Count - 1
                    ' The For bound is fixed at the starting count while rows are being removed.
                    ' This guard ends the loop once i passes the end of the shorter list.
                    If i > _Elements.Count - 1 Then Exit For

                    ' A row is ordered only if it is selected, has a non-zero present-cow count, a
                    ' set control date and a defined contract type. Any other row stays in the
                    ' list untouched.
                    If _Elements(i).Selected And _Elements(i).NombreVachesPresentes <> 0 And _Elements(i).DateControle <> Date.MinValue And _Elements(i).TypeContrat <> TypageProtocolePeseeCL.NonDefini Then
                        Dim cde As New Commande()
                        Dim ch As Cheptel = TryCast(_Elements(i).Tiers, Cheptel)

                        ' on remplit la bête avec les élements connus 
                        cde.DateValeur = If(New Annee(Date.Now) = an, Date.Today, an.DernierJour)
                        cde.Annee = an
                        cde.MoisCL = periode
                        cde.Prestation = InternalPrestation
                        cde.NumeroTiers = CType(ch.NumeroCheptel, IdentifiantTiers)
                        ' The milk-recording sector is filled only when the cheptel has an active
                        ' milk unit; otherwise the new Commande keeps its default.
                        If ch.UniteLaitiereActive IsNot Nothing Then
                            cde.SecteurCL = ch.UniteLaitiereActive.NumSecteur
                        End If

                        cde.Organisme = InternalOrganisme
                        cde.TypeFacture = _Elements(i).TypeFacture
                        cde.TypePaiement = String.Empty
                        cde.Commentaire = _Elements(i).Commentaire

                        ' les articles de la facture
                        Dim ca0 As CdeArticle = Nothing
                        ' Ballmann-exempt rows get no base-contribution article. ca0 then stays
                        ' Nothing and is skipped both when validating and when adding articles.
                        If Not _Elements(i).BallmannExemptCotisationBase Then
                            Dim artF As New CdeArticle() With {.CodeCommande = -1}
                            artF.NombreElement = 1
                            artF.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "COT_BASE_M")
                            ca0 = artF
                        End If

                        ' la vache présente
                        Dim ca1 As New CdeArticle() With {.CodeCommande = -1}
                        ca1.NombreElement = _Elements(i).NombreVachesPresentes
                        ca1.Observations = If(_Elements(i).BallmannExemptCotisationBase, "Contrôle du " & _Elements(i).DateControle.ToShortDateString & " - Cheptel BALLMANN exempt de cotisation", "Contrôle du " & _Elements(i).DateControle.ToShortDateString)

                        ' Maps the contract type to the tariff reference for present cows; for
                        ' example, A11 or A12 loads VP_A4_M. A defined type not listed here leaves
                        ' ca1 without a TarifArticle when ca1.Validate runs.
                        Select Case _Elements(i).TypeContrat
                            Case TypageProtocolePeseeCL.A11, TypageProtocolePeseeCL.A12
                                ca1.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "VP_A4_M")
                            Case TypageProtocolePeseeCL.AR11, TypageProtocolePeseeCL.AR12
                                ca1.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "VP_AR4_M")
                            Case TypageProtocolePeseeCL.A9
                                ca1.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "VP_A5_M")
                            Case TypageProtocolePeseeCL.AT11, TypageProtocolePeseeCL.AT12
                                ca1.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "VP_AT_M")
                            Case TypageProtocolePeseeCL.CZ11Lacto, TypageProtocolePeseeCL.CZ12Lacto, TypageProtocolePeseeCL.CZ11Compteur, TypageProtocolePeseeCL.CZ12Compteur
                                ca1.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "VP_CZ4_M")
                            Case TypageProtocolePeseeCL.BR11, TypageProtocolePeseeCL.BR12
                                ca1.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "VP_BR4_M")
                        End Select

                        ' article robot?
                        Dim ca2 As CdeArticle = Nothing
                        ' A milking robot adds one article of quantity 1 with the LOC_PR_ROB
                        ' tariff.
                        If _Elements(i).PresenceRobot Then
                            Dim artRr As New CdeArticle() With {.CodeCommande = -1}
                            artRr.NombreElement = 1
                            artRr.TarifArticle = TarifArticle.Load(cde.DateValeur, cde.CodeOrganisme, "CLAIT", "LOC_PR_ROB")
                            ca2 = artRr
                        End If

                        ' sauve
                        If (ca0 Is Nothing OrElse ca0.Validate()) Then
                            If ca1.Validate() Then
                                If ca2 Is Nothing OrElse ca2.Validate() Then

                                    ' on ajoute tout dans la commande (exception : ca0 pas ajouté si ballmann exempté)
                                    If ca0 IsNot Nothing Then cde.Articles.Add(ca0)
                                    cde.Articles.Add(ca1)
                                    If Not ca2 Is Nothing Then cde.Articles.Add(ca2)
                                    ' Totals are recomputed once, after all articles are in and
                                    ' before the save.
                                    cde.RecalculTotaux()

                                    ' sauvegarde la facture
                                    If cde.SaveToDatabase() Then
                                        ' Only a successful save removes the row; after a failed
                                        ' save the row stays listed.
                                        _Elements.RemoveAt(i)
                                        ' Setting i to -1 makes Next bring it to 0, so the scan
                                        ' starts again from the first row after every save. For
                                        ' example, with rows A, B and C where B saves, the list
                                        ' becomes A and C, the loop revisits A and then C, and it
                                        ' stops at i = 2 through the guard.
                                        i = -1
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End Sub

    End Class

End Namespace
