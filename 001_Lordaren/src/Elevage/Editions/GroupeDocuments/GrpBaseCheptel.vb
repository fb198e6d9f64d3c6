' Base for Cheptel document groups whose editions are historised; it builds the history record of
' a first edition for a herd.
Option Strict On

Imports Lordaren.Belterex.Objets
Imports Lordaren.Core.Annexes
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Params
Imports GallaTor.Objets.References

Namespace Elevage.Editions.GroupeDocuments

   Public MustInherit Class GrpBaseCheptel
      Inherits ElevageBaseGroupeDocument(Of Cheptel)

#Region " Constructeurs "

      Protected Sub New(ByVal annee As Annee, ByVal comportementSuivi As GallaTor.Objets.Editions.SuiviBehaviour)
         MyBase.New(annee, comportementSuivi)
      End Sub

#End Region

      ''' <summary>
      ''' True, unlike the BilanBoucBovinElec groups, so editions of these groups are historised.
      ''' </summary>
      Protected Overrides ReadOnly Property CanHistoriseEdition As Boolean
         Get
            Return True
         End Get
      End Property

      ''' <summary>
      ''' Builds a new history with one first suivi: CodeEditHisto -1, Rang 0, an empty answer code
      ''' and DateReponse MinValue, meaning not yet answered. CreateEditionRelance later closes this
      ''' Rang 0 step and appends Rang 1. Model, year and organisation come from the group, and
      ''' CodeExterne is the herd number. The external link is NoLink with id 0.
      ''' </summary>
      Protected NotOverridable Overrides Function CreateEditionInitiale(ByVal entity As Cheptel,
                                                                        ByVal modeEdition As GallaTor.Objets.Editions.ModeEdition,
                                                                        ByVal suiviReponse As Boolean) As GallaTor.Objets.Editions.IEditHisto
         If entity Is Nothing Then
            Throw New ArgumentNullException(NameOf(entity))
         End If

         Dim edit As New EditHistoSuiviElevage
         edit.CodeEditHisto = -1
         edit.CodeReponse = String.Empty
         edit.DateHeureEdition = Date.Now
         edit.DateReponse = Date.MinValue
         edit.Rang = 0
         edit.SuiviReponse = suiviReponse

         Dim histo As New EditHistoElevage
         histo.CodeModele = Me.CodeModele
         histo.Annee = Me.Annee
         histo.Tiers = entity
         histo.CodeExterne = entity.NumeroCheptel.Numero
         histo.TypeEdition = modeEdition
         histo.ExternalLink = New EditLinkedObjectElevage(0, LinkedObject.NoLink)
         histo.CodeOrganisme = Me.CodeOrganisme

         histo.AddSuivi(edit)

         Return histo
      End Function

   End Class

End Namespace
