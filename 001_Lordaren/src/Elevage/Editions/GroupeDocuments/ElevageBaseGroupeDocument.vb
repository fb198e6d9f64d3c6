' Abstract base for Elevage document groups bound to one year. It leaves years, document type and
' organisation code to subclasses through the Elevage group interface. It also builds the reminder
' step of an edition history.
Option Strict On

Imports System.ComponentModel
Imports Lordaren.Elevage.Data
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Elevage.Editions.GroupeDocuments

   Public MustInherit Class ElevageBaseGroupeDocument(Of TEntity As BaseEntity)
      Inherits BaseOfficeGroupeDocument(Of TEntity)
      Implements IElevageCapaciteGroupeDocument

#Region " Variables privées "

      Private ReadOnly _Annee As Annee

#End Region

#Region " Constructeurs "

      ''' <summary>
      ''' MyBase.New must come first, so the base constructor runs before this null check. A Nothing
      ''' year still ends in ArgumentNullException.
      ''' </summary>
      Protected Sub New(ByVal annee As Annee,
                        ByVal comportementSuivi As SuiviBehaviour)
         MyBase.New(comportementSuivi)

         If annee Is Nothing Then
            Throw New ArgumentNullException(NameOf(annee))
         End If

         _Annee = annee
      End Sub

#End Region

#Region " Propriétés "

      Public MustOverride Overloads ReadOnly Property Annees As AnneeCollection Implements IElevageCapaciteGroupeDocument.Annees

      Public MustOverride Overloads ReadOnly Property TypeDocument As TypeDocEdit Implements IElevageCapaciteGroupeDocument.TypeDocument

      Public MustOverride Overloads ReadOnly Property CodeOrganisme As String Implements IElevageCapaciteGroupeDocument.CodeOrganisme

#End Region

      ''' <summary>
      ''' Closes the latest suivi as answered now with code RE. It then appends an unanswered suivi
      ''' whose Rang is the previous count, and both use the same timestamp. With suivis of Rang 0
      ''' and 1, index 1 is closed and a Rang 2 suivi is added. At least one suivi must exist, and
      ''' CByte throws OverflowException past 255. The history passed in is changed in place and
      ''' returned.
      ''' </summary>
      Protected Overrides Function CreateEditionRelance(ByVal edit As IEditHisto, ByVal suiviReponse As Boolean) As IEditHisto
         If edit Is Nothing Then
            Throw New ArgumentNullException(NameOf(edit))
         End If

         Dim dtRelance As Date = Date.Now
         Dim suiviCourant As IEditHistoSuivi = edit.Suivis.Item(CInt(edit.Suivis.Count - 1))
         suiviCourant.DateReponse = dtRelance
         suiviCourant.CodeReponse = "RE"
         suiviCourant.SuiviReponse = True

         Dim es As New EditHistoSuiviElevage With {.CodeEditHisto = edit.Id, .DateHeureEdition = dtRelance, .Rang = CByte(edit.Suivis.Count)}
         es.SuiviReponse = suiviReponse
         es.CodeReponse = String.Empty
         es.DateReponse = Date.MinValue
         edit.AddSuivi(es)

         Return edit
      End Function

      Public ReadOnly Property Annee As Annee
         Get
            Return _Annee
         End Get
      End Property

      Public ReadOnly Property EdeEditionId As IdPublipostage
         Get
            Return CType(CodeModele, IdPublipostage)
         End Get
      End Property

   End Class

End Namespace
