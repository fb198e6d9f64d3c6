' Turns CPB contribution records into saved billing orders. Rechercher loads the matching records
' into _Elements, using the year, prestation, department, a maximum count and four membership
' flags. The grid shows them through FieldsInfo, and the selection can be set all at once with
' SelectAll and SelectNone. GenerateCommandes then saves one single-article order per selected
' record and removes that record from the collection. Rechercher must run before
' GenerateCommandes, and both return early when the prestation from the base class is missing.
#Region "Imports"

Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.Extractions
Imports GallaTor.Objets
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets.Interfaces
Imports Lordaren.Elevage.QuareliaGlobals

#End Region

Namespace Process.Extractions.Quarelia
    ''' <summary>
    ''' Cette classe permet d'extraire les cotisations CPB
    ''' </summary>
    Public Class CotisationEcbQuareliaExtractor
        Inherits BaseExtractPrestation
        Implements ICommandeExtractor
        ''' <summary>
        ''' Starts as an empty collection so that Data and the counts work before any search;
        ''' Rechercher replaces this instance instead of filling it.
        ''' </summary>
        Private _Elements As CotisationCpbCollection = CotisationCpbCollection.NewInstance()

#Region "Constructeur"
        Public Sub New()
            ' The base class receives the service and the code "CPB_COT"; InternalOrganisme and
            ' InternalPrestation, used throughout, come from it.
            MyBase.New(ServiceElevageQuarelia, "CPB_COT")
        End Sub
#End Region

#Region "Propriétés"
        ''' <summary>
        ''' Liste des données extraites.
        ''' </summary>
        Public ReadOnly Property Data As Object Implements ICommandeExtractor.Data
            Get
                ' Returns whatever instance _Elements holds now, so a reference kept from before a
                ' Rechercher points to the old collection.
                Return _Elements
            End Get
        End Property

        ''' <summary>
        ''' Nombre de données sélectionnées pour la facturation.
        ''' </summary>
        Public ReadOnly Property NombreSelectionne As Integer Implements ICommandeExtractor.NombreSelectionne
            Get
                ' Counts only the selected elements, while NombreTotal counts all extracted
                ' elements.
                Return _Elements.NombreTotalSelectionne
            End Get
        End Property

        ''' <summary>
        ''' Nombre total de données extraites.
        ''' </summary>
        Public ReadOnly Property NombreTotal As Integer Implements ICommandeExtractor.NombreTotal
            Get
                Return _Elements.Count
            End Get
        End Property

        ''' <summary>
        ''' Retourne les informations d'affichage des données.
        ''' </summary>
        Public Function FieldsInfo(an As Annee, periode As String) As DataFieldInfoCollection Implements ICommandeExtractor.FieldsInfo
            ' The first column is a checkbox bound to Selected, the flag that SelectAll,
            ' SelectNone and GenerateCommandes work on.
            Dim c As New DataFieldInfoCollection

            c.Add("*", 20, "Selected", False, True, FieldSortMode.NoSort, FieldVisualType.CheckBox)
            c.Add("Cheptel", 68, "NumCheptel")
            c.Add("Nom", 120, "NomEleveur")
            c.Add("Commune", 100, "Commune")
            c.Add("Nb.", 30, "NombreBovins", , False)
            c.Add("Deb. ECB", 77, "DateDebutEcb", , False)
            c.Add("Fin ECB", 77, "DateFinEcb", , False)
            c.Add("Deb. CL", 77, "DateDebutCl", , False)
            c.Add("Fin CL", 77, "DateFinCl", , False)
            c.Add("CCBV", 37, "AdherentControlePerfViande", , False, , FieldVisualType.CheckBox)
            Return c
        End Function

        ''' <summary>
        ''' Utilisation du panel d'information de la catégorie pour cheptel.
        ''' </summary>
        Public ReadOnly Property UseCategorieCheptelPanel As Boolean Implements ICommandeExtractor.UseCategorieCheptelPanel
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Utilisation du panel des erreurs.
        ''' </summary>
        Public ReadOnly Property ShowErrorsPanel As Boolean Implements ICommandeExtractor.ShowErrorsPanel
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Type de la facturation (Mensuelle, annuelle ou trimestrielle)
        ''' </summary>
        Public ReadOnly Property PeriodeFacturation As Objets.TypePeriodeFacturation Implements ICommandeExtractor.PeriodeFacturation
            Get
                Return TypePeriodeFacturation.NoPeriode
            End Get
        End Property
#End Region

#Region "Méthodes"
        ''' <summary>
        ''' Récupére l'organisme concerné par cette facturation.
        ''' </summary>
        Public Shadows ReadOnly Property Organisme As InterServices.Objets.Organisme Implements ICommandeExtractor.Organisme
            Get
                Return MyBase.InternalOrganisme
            End Get
        End Property

        ''' <summary>
        ''' Récupére la prestation concernée par cette facturation.
        ''' </summary>
        Public Shadows ReadOnly Property Prestation As Objets.Prestation Implements ICommandeExtractor.Prestation
            Get
                Return MyBase.InternalPrestation
            End Get
        End Property

        ''' <summary>
        ''' Retourne les annéees disponibles pour l'extraction.
        ''' </summary>
        Public Shadows ReadOnly Property Annees As AnneeCollection Implements ICommandeExtractor.Annees
            Get
                ' Offers a single year, because the range starts and ends at 2009.
                Return Annee.GetAnnees(2009, 2009)
            End Get
        End Property

        ''' <summary>
        ''' Selectionne toutes les données extraites.
        ''' </summary>
        Public Sub SelectAll() Implements ICommandeExtractor.SelectAll
            _Elements.SelectAll()
        End Sub

        ''' <summary>
        ''' Déselectionne toutes les données extraites.
        ''' </summary>
        Public Sub SelectNone() Implements ICommandeExtractor.SelectNone
            _Elements.SelectNone()
        End Sub

        ''' <summary>
        ''' Procède à l'extraction des données en fonction des critères.
        ''' </summary>
        Public Overloads Sub Rechercher(an As Annee, mois As String,
                                        departement As Departement, nbMax As Integer,
                                        adhHcp As Boolean, adhCpl As Boolean, adhCpv As Boolean, adhCplv As Boolean) Implements ICommandeExtractor.Rechercher
            ' With no prestation the search returns silently and the previous results stay; a
            ' missing year throws instead.
            If (Me.InternalPrestation Is Nothing) Then Return

            If (an Is Nothing) Then Throw New ArgumentNullException("an")

            ' Replaces the whole collection, so selections from an earlier search are dropped;
            ' HandleBaseFormEvents from the base class is passed as a callback.
            _Elements = CotisationCpbCollection.Load(an, Me.InternalPrestation, departement, nbMax,
                                                                 adhHcp, adhCpl, adhCpv, adhCplv, AddressOf HandleBaseFormEvents)
        End Sub

        ''' <summary>
        ''' Supprime les données extraites.
        ''' </summary>
        Public Sub ClearData() Implements ICommandeExtractor.ClearData
            ' Empties the current instance, so NombreTotal and NombreSelectionne fall to zero.
            _Elements.Clear()
        End Sub

        ''' <summary>
        ''' Génére les commandes à partir des données extraites.
        ''' </summary>
        Public Sub GenerateCommandes(an As Annee, mois As String) Implements ICommandeExtractor.GenerateCommandes
            ' Nothing is generated, and nothing is removed, unless the organisme, prestation and
            ' year are all set.
            If (Me.InternalOrganisme Is Nothing) OrElse (Me.InternalPrestation Is Nothing) _
                OrElse (an Is Nothing) Then Return

            ' The upper bound is fixed when the loop starts, but saved elements are removed during
            ' the loop, so this bound can go stale.
            For i As Integer = 0 To _Elements.Count - 1
                ' Stops once the shrinking collection is shorter than the original bound.
                If i > _Elements.Count - 1 Then Exit For

                If _Elements(i).Selected Then
                    Dim cde As New Objets.Commande
                    Dim art As New Objets.CdeArticle

                    With cde
                        ' Value date is today when the billed year is the current year; for any
                        ' other year it is the year's last day.
                        .DateValeur = If(New Annee(DateTime.Now) = an, DateTime.Today, an.DernierJour)
                        .Annee = an
                        .Prestation = Me.InternalPrestation
                        ' The order is billed to the tiers of the selected element.
                        .NumeroTiers = _Elements(i).Tiers.NumeroTiers
                        .Organisme = Me.InternalOrganisme
                        .TypeFacture = "F"
                        .TypePaiement = String.Empty

                        ' The article holds one unit, and its tariff is looked up for the
                        ' "CPB"/"COTIS" pair.
                        art.CodeCommande = -1
                        art.NombreElement = 1
                        ' DateValeur must already be assigned here, since it picks the tariff in
                        ' force at the value date.
                        art.TarifArticle = Objets.TarifArticle.Load(.DateValeur, .CodeOrganisme, "CPB", "COTIS")
                        .Articles.Add(art)
                        ' Totals are recalculated after the article is added, so the saved order
                        ' includes its amount.
                        .RecalculTotaux()
                        .SaveToDatabase()

                        ' Each saved element leaves the collection, so a second call cannot bill
                        ' it again.
                        _Elements.RemoveAt(i)
                        ' Next raises i to 0, restarting the scan. With three elements and only
                        ' index 1 selected: index 1 is saved and removed, the scan restarts on two
                        ' elements, and it ends when i reaches 2.
                        i = -1
                    End With
                End If
            Next i
        End Sub
#End Region

    End Class
End Namespace
