' Declares the direct-debit notice document groups. An abstract base registers a single notice
' document and fixes every shared setting: the year range, the reprint flag, hiding from the list,
' the organisation code and the document type. Because those properties are NotOverridable, each
' concrete group can only supply its own model code and title, and it has to pass a year to the
' base constructor.
Option Strict On
Option Explicit On
Option Infer Off

Imports Lordaren.Facturation.Editions.Documents.DalteRio
Imports Lordaren.Facturation.Objets

Namespace Editions.GroupeDocuments.DalteRio

  ''' <summary>Groupe documents Facturation Avis de prélèvement automatique</summary> 
  Friend MustInherit Class GrpBaseAvisPrelevementAuto
    Inherits GrpBaseFacture

    ''' <summary>
    ''' Every group built from this base holds exactly one notice document, printed in one copy.
    ''' </summary>
    Protected Sub New(ByVal annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)

      ' The local document is disposed when the Using block ends, right after AddDocument returns.
      Using mDoc As New Doc_AvisPrelevementAuto(1)
        Call MyBase.AddDocument(mDoc)
      End Using

    End Sub

    ''' <summary>
    ''' Limited to the single year 2008 through GetAnnees(2008, 2008).
    ''' </summary>
    Public NotOverridable Overrides ReadOnly Property Annees() As GallaTor.Objets.References.AnneeCollection
      Get
        Return GallaTor.Objets.References.Annee.GetAnnees(2008, 2008)
      End Get
    End Property

    ''' <summary>
    ''' This and the properties below are sealed with NotOverridable, so all the concrete groups
    ''' reprint, stay out of the list and share one organisation code and one document type.
    ''' </summary>
    Public NotOverridable Overrides ReadOnly Property HasReedition() As Boolean
      Get
        Return True
      End Get
    End Property

    Public NotOverridable Overrides ReadOnly Property ShowInList() As Boolean
      Get
        Return False
      End Get
    End Property

    Public NotOverridable Overrides ReadOnly Property CodeOrganisme() As String
      Get
        Return Elevage.DalteRioGlobals.ServiceElevage67
      End Get
    End Property

    Public NotOverridable Overrides ReadOnly Property TypeDocument() As Editions.TypeDocEdit
      Get
        Return Editions.TypeDocEdit.AvisPrelevement
      End Get
    End Property
  End Class

  ''' <summary>Groupe documents Ovins-Caprins</summary> 
  Friend NotInheritable Class GrpAvisPrelevementAuto_OvinCaprin
    Inherits GrpBaseAvisPrelevementAuto

    ''' <summary>
    ''' Only the model code and the title differ between the concrete groups; the rest is inherited
    ''' unchanged.
    ''' </summary>
    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)
    End Sub

    ''' <summary>
    ''' Each concrete group returns its own fixed model code; these integers tell the groups apart.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele() As Integer
      Get
        Return 1102
      End Get
    End Property

    Public Overrides ReadOnly Property Titre() As String
      Get
        Return "Avis de prélèvement - Ovins/Caprins"
      End Get
    End Property

  End Class

  ''' <summary>Groupe documents Bovins</summary> 
  Friend NotInheritable Class GrpAvisPrelevementAuto_Bovin
    Inherits GrpBaseAvisPrelevementAuto

    ''' <summary>
    ''' Same construction as the other groups: the year goes to the base, which adds the notice
    ''' document.
    ''' </summary>
    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)
    End Sub

    ''' <summary>
    ''' Model code for this group, distinct from the other groups' values.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele() As Integer
      Get
        Return 104
      End Get
    End Property

    Public Overrides ReadOnly Property Titre() As String
      Get
        Return "Avis de prélèvement - Bovins"
      End Get
    End Property


  End Class

  ''' <summary>Groupe documents Porcins</summary> 
  Friend NotInheritable Class GrpAvisPrelevementAuto_Porcins
    Inherits GrpBaseAvisPrelevementAuto

    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)
    End Sub

    ''' <summary>
    ''' Distinct model code for this group.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele() As Integer
      Get
        Return 2102
      End Get
    End Property

    Public Overrides ReadOnly Property Titre() As String
      Get
        Return "Avis de prélèvement - Porcins"
      End Get
    End Property


  End Class

  ''' <summary>Groupe documents Contrôle Laitier</summary> 
  Friend NotInheritable Class GrpAvisPrelevementAuto_ControleLaitier
    Inherits GrpBaseAvisPrelevementAuto

    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)
    End Sub

    ''' <summary>
    ''' Distinct model code for this group.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele() As Integer
      Get
        Return 4104
      End Get
    End Property

    Public Overrides ReadOnly Property Titre() As String
      Get
        Return "Avis de prélèvement - Contrôle Laitier"
      End Get
    End Property

  End Class

  ''' <summary>Groupe documents Contrôle M.A.T</summary> 
  Friend NotInheritable Class GrpAvisPrelevementAuto_ControleMAT
    Inherits GrpBaseAvisPrelevementAuto

    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)
    End Sub

    ''' <summary>
    ''' Distinct model code for this group.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele() As Integer
      Get
        Return 4105
      End Get
    End Property

    Public Overrides ReadOnly Property Titre() As String
      Get
        Return "Avis de prélèvement - Contrôle M.A.T"
      End Get
    End Property


  End Class

  ''' <summary>Groupe documents Analyses Fourrages</summary> 
  Friend NotInheritable Class GrpAvisPrelevementAuto_AnalyseFourrage
    Inherits GrpBaseAvisPrelevementAuto

    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)
    End Sub

    ''' <summary>
    ''' Distinct model code for this group.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele() As Integer
      Get
        Return 4106
      End Get
    End Property

    Public Overrides ReadOnly Property Titre() As String
      Get
        Return "Avis de prélèvement - Analyses Fourrages"
      End Get
    End Property

  End Class

  ''' <summary>Groupe documents Divers</summary> 
  Friend NotInheritable Class GrpAvisPrelevementAuto_Divers
    Inherits GrpBaseAvisPrelevementAuto

    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)
    End Sub

    ''' <summary>
    ''' Distinct model code for this last group, which reuses the same single notice document as the
    ''' others.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele() As Integer
      Get
        Return 9104
      End Get
    End Property

    ''' <summary>
    ''' The title is the only text that sets this group apart in the shared notice layout.
    ''' </summary>
    Public Overrides ReadOnly Property Titre() As String
      Get
        Return "Avis de prélèvement - Divers"
      End Get
    End Property

  End Class

End Namespace
