' Declares the receipt document groups and one bovine contribution group. The abstract receipt
' base chooses, through a constructor flag, between the sheep/goat receipt and the general
' receipt, and fixes the years, the reprint and list flags, the organisation and the type. The
' contribution group derives from a different base and registers two documents. Its properties
' remain overridable.
#Region "Directives Imports/Option"
Option Strict On
Option Explicit On
Option Infer Off

Imports Lordaren.Facturation.Editions.Documents.DalteRio
Imports Lordaren.Facturation.Objets
#End Region

Namespace Editions.GroupeDocuments.DalteRio

#Region "Classe abstraite"
  ''' <summary>
  ''' Groupe documents Facturation Reçu
  ''' </summary>
  Friend MustInherit Class GrpBaseRecu
    Inherits GrpBaseFacture

#Region "Constructeur"

    ''' <summary>
    ''' The flag decides which of the two receipt documents is registered; the group then holds
    ''' exactly one, printed in one copy.
    ''' </summary>
    Protected Sub New(annee As GallaTor.Objets.References.Annee, ByVal bOvinCaprin As Boolean)
      MyBase.New(annee)

      'chargement du modèle bulletin
      If bOvinCaprin Then
        ' Disposed when the Using block ends, right after AddDocument.
        Using mDoc As New Doc_Recu_OC(1)
          Call MyBase.AddDocument(mDoc)
        End Using
      Else
        Using mDoc As New Doc_Recu(1)
          Call MyBase.AddDocument(mDoc)
        End Using
      End If

    End Sub

#End Region

#Region "Propriétés"

    Public NotOverridable Overrides ReadOnly Property Annees() As GallaTor.Objets.References.AnneeCollection
      Get
        ' Receipt groups cover the years 2007 to 2008.
        Return GallaTor.Objets.References.Annee.GetAnnees(2007, 2008)
      End Get
    End Property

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
        Return Editions.TypeDocEdit.Recu
      End Get
    End Property

#End Region

  End Class
#End Region

#Region "Cotisation Bovins Forfait"
  ''' <summary>
  ''' Groupe documents Facturation Cotisation Bovins Forfait
  ''' </summary>
  Friend NotInheritable Class GrpCotisationForfaitEde
    Inherits GrpBaseCotisation

#Region "Constructeur"

    ''' <summary>
    ''' Registers two documents in order: the notice built for the given year, then the verification
    ''' list.
    ''' </summary>
    Public Sub New(annee As GallaTor.Objets.References.Annee)
      MyBase.New(annee)

      'chargement du modèle bulletin
      Using mDoc As New Doc_NoticeIPG_2006(1, annee) : Call MyBase.AddDocument(mDoc) : End Using
      ' This second document is created inline, not in a Using block, so it is not disposed here,
      ' unlike the notice above.
      Call MyBase.AddDocument(New Elevage.Editions.Documents.DocListeVerifN98FromFacture(1))
    End Sub

#End Region

#Region "Propriétés"

    Public Overrides ReadOnly Property CodeModele() As Integer
      Get
        Return 102
      End Get
    End Property

    Public Overrides ReadOnly Property Titre() As String
      Get
        Return "Bovins - Cotisation forfaitaire"
      End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument() As Editions.TypeDocEdit
      Get
        Return Editions.TypeDocEdit.AppelCotisationBovin
      End Get
    End Property

    Public Overrides ReadOnly Property Annees() As GallaTor.Objets.References.AnneeCollection
      Get
        ' Limited to the single year 2006.
        Return GallaTor.Objets.References.Annee.GetAnnees(2006, 2006)
      End Get
    End Property

    Public Overrides ReadOnly Property HasReedition() As Boolean
      Get
        Return True
      End Get
    End Property

    Public Overrides ReadOnly Property ShowInList() As Boolean
      Get
        ' Unlike the receipt and direct-debit groups, this group is shown in the list.
        Return True
      End Get
    End Property

    Public Overrides ReadOnly Property CodeOrganisme() As String
      Get
        Return Elevage.DalteRioGlobals.ServiceElevage67
      End Get
    End Property

#End Region

  End Class
#End Region

End Namespace
