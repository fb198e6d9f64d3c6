' Lists the herds returned by a search and turns the ones the user has ticked into saved orders
' for this service. Each order gets one article priced from a tariff table. Rechercher fills the
' shared _Elements collection, and the count properties, selection methods and grid column layout
' all read that collection. GenerateCommandes then walks the ticked entries, saves one order per
' entry and removes each one it has ordered. Because of that, a second call does not order the
' same herd again.
Imports Lordaren.Facturation.Objets.Extractions
Imports GallaTor.Objets.References
Imports GallaTor.Office.Data
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objects
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Core
Imports Lordaren.Elevage.Extern
Imports GallaTor.UI.Core
Imports System.Data.SqlClient
Imports Lordaren.Elevage.Objets

Namespace Process.Extractions.DalteRio
    Public Class CotisationEcbExtractor : Inherits BaseExtractPrestation : Implements ICommandeExtractor

    ''' <summary>
    ''' The working set for all members. It is replaced as a whole by Rechercher, emptied by
    ''' ClearData and made smaller by GenerateCommandes.
    ''' </summary>
    Private _Elements As CotisationCpbCollection = CotisationCpbCollection.NewInstance()

    Public Sub New()
      ' The code "COT_ECB" given to the base class is the same prestation code later used to look
      ' up the tariff in GenerateCommandes.
      MyBase.New(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67, "COT_ECB")
    End Sub

    Public ReadOnly Property Data As Object Implements ICommandeExtractor.Data
      Get
        Return _Elements
      End Get
    End Property

    Public ReadOnly Property NombreSelectionne As Integer Implements ICommandeExtractor.NombreSelectionne
      Get
        Return _Elements.NombreTotalSelectionne
      End Get
    End Property

    Public ReadOnly Property NombreTotal As Integer Implements ICommandeExtractor.NombreTotal
      Get
        Return _Elements.Count
      End Get
    End Property

    Public Function FieldsInfo(an As Annee,
                               periode As String) As DataFieldInfoCollection Implements ICommandeExtractor.FieldsInfo
      Dim fields = New DataFieldInfoCollection

      ' The year and period arguments are not used. Each column is bound by property name to the
      ' elements of _Elements, and the "Selected" checkbox column is the flag that
      ' GenerateCommandes reads.
      fields.Add("*", 20, "Selected", False, True, FieldSortMode.Automatic, FieldVisualType.CheckBox)
      fields.Add("Cheptel", 68, "NumCheptel", True, True, FieldSortMode.Automatic, FieldVisualType.Standard)
      fields.Add("Nom", 120, "NomEleveur", True, True, FieldSortMode.Automatic, FieldVisualType.Standard)
      fields.Add("Commune", 100, "Commune", True, True, FieldSortMode.Automatic, FieldVisualType.Standard)
      fields.Add("Nb.", 30, "NombreBovins", True, False, FieldSortMode.Automatic, FieldVisualType.Standard)
      fields.Add("Deb. ECB", 77, "DateDebutEcb", True, False, FieldSortMode.Automatic, FieldVisualType.Standard)
      fields.Add("Fin ECB", 77, "DateFinEcb", True, False, FieldSortMode.Automatic, FieldVisualType.Standard)
      fields.Add("Deb. CL", 77, "DateDebutCl", True, False, FieldSortMode.Automatic, FieldVisualType.Standard)
      fields.Add("Fin CL", 77, "DateFinCl", True, False, FieldSortMode.Automatic, FieldVisualType.Standard)
      fields.Add("CCBV", 37, "AdherentControlePerfViande", True, False, FieldSortMode.Automatic, FieldVisualType.CheckBox)

      Return fields
    End Function

    Public Shadows ReadOnly Property UseCategorieCheptelPanel As Boolean Implements ICommandeExtractor.UseCategorieCheptelPanel
      Get
        Return True
      End Get
    End Property

    Public Shadows ReadOnly Property ShowErrorsPanel As Boolean Implements ICommandeExtractor.ShowErrorsPanel
      Get
        Return False
      End Get
    End Property

    Public Overloads ReadOnly Property PeriodeFacturation As TypePeriodeFacturation Implements ICommandeExtractor.PeriodeFacturation
      Get
        ' Every periode argument in this class is ignored, which matches having no billing period.
        Return TypePeriodeFacturation.NoPeriode
      End Get
    End Property

    Public Overloads ReadOnly Property Organisme As Organisme Implements ICommandeExtractor.Organisme
      Get
        Return Me.InternalOrganisme
      End Get
    End Property

    Public Shadows ReadOnly Property Prestation As Prestation Implements ICommandeExtractor.Prestation
      Get
        Return Me.InternalPrestation
      End Get
    End Property

    Public Shadows ReadOnly Property Annees As AnneeCollection Implements ICommandeExtractor.Annees
      Get
        ' Only one year, 2008, can be offered for this extraction.
        Return Annee.GetAnnees(2008, 2008)
      End Get
    End Property

    Public Sub SelectAll() Implements ICommandeExtractor.SelectAll
      _Elements.SelectAll()
    End Sub

    Public Sub SelectNone() Implements ICommandeExtractor.SelectNone
      _Elements.SelectNone()
    End Sub

    Public Overloads Sub Rechercher(an As Annee,
                                    periode As String,
                                    departement As Departement,
                                    nbMax As Integer,
                                    adhHcp As Boolean,
                                    adhCpl As Boolean,
                                    adhCpv As Boolean,
                                    adhCplv As Boolean) Implements ICommandeExtractor.Rechercher
      ' With no prestation, the search quietly does nothing. The null-year check comes only after
      ' this test.
      If Me.Prestation Is Nothing Then
        Exit Sub
      End If

      If an Is Nothing Then : Throw New ArgumentNullException("an") : End If

      ' Loading a new collection throws away any ticks made on the earlier results.
      Me._Elements = CotisationCpbCollection.Load(an,
                                                  Me.Prestation,
                                                  departement,
                                                  nbMax, adhHcp, adhCpl, adhCpv, adhCplv,
                                                  AddressOf Me.HandleBaseFormEvents)
    End Sub

    Public Sub ClearData() Implements ICommandeExtractor.ClearData
      Me._Elements.Clear()
    End Sub

    Public Sub GenerateCommandes(an As Annee,
                                 periode As String) Implements ICommandeExtractor.GenerateCommandes
      ' Missing context makes the method return without doing anything, so no order is partly
      ' built.
      If Me.Organisme Is Nothing Then Exit Sub
      If Me.Prestation Is Nothing Then Exit Sub
      If an Is Nothing Then Exit Sub

      For i = 0 To _Elements.Count - 1
        ' A VB For loop works out its upper bound only once. After a RemoveAt shrinks the
        ' collection, this guard stops the loop before it indexes past the new end.
        If i > _Elements.Count - 1 Then
          Exit For
        End If

        If _Elements(i).Selected Then
          Dim cde = New Commande
          ' The value date is today when the year is the current one; otherwise it is the last day
          ' of the chosen year. For example, running for 2008 during 2009 gives 2008's
          ' DernierJour.
          cde.DateValeur = If(New Annee(Date.Now) <> an, an.DernierJour, Date.Today)
          cde.Annee = an
          cde.Prestation = Me.Prestation
          cde.NumeroTiers = _Elements(i).Tiers.NumeroTiers
          cde.Organisme = Me.Organisme
          cde.TypeFacture = "F"
          cde.TypePaiement = String.Empty

          Dim a = New CdeArticle
          a.CodeCommande = -1
          a.NombreElement = 1
          ' The tariff is found using the value date just chosen, so an order for a past year is
          ' priced with that year's end-of-year tariff.
          a.TarifArticle = Objets.TarifArticle.Load(cde.DateValeur,
                                                    cde.CodeOrganisme,
                                                    "ECBOV",
                                                    "COT_ECB")
          cde.Articles.Add(a)
          ' Totals are worked out again after the article is added, so the saved order includes
          ' its price.
          cde.RecalculTotaux()

          cde.SaveToDatabase()

          ' Setting i to -1 makes Next go back to index 0, so the scan starts again on the
          ' shortened collection. For three ticked items, each pass removes index 0 until the
          ' count is 0, and then the guard ends the loop.
          _Elements.RemoveAt(i)
          i = -1
        End If
      Next
    End Sub

    End Class
End Namespace
