' Base for BilanBoucBovinElec document groups that keep no history: they use no follow-up, are not
' historised and refuse initial edition creation.
Option Strict On

Imports Lordaren.Elevage.Objets.Statistiques
Imports GallaTor.Objets.References

Namespace Elevage.Editions.GroupeDocuments

   Public MustInherit Class GrpBaseBilanBoucBovinElec
      Inherits ElevageBaseGroupeDocument(Of BilanBoucBovinElec)

#Region " Constructeurs "

      Protected Sub New(ByVal an As Annee)
         ' Every such group uses NoSuivi, so subclasses only choose the year.
         MyBase.New(an, GallaTor.Objets.Editions.SuiviBehaviour.NoSuivi)
      End Sub

#End Region

      Protected Overrides ReadOnly Property CanHistoriseEdition As Boolean
         Get
            Return False
         End Get
      End Property

      ''' <summary>
      ''' Sealed, so no subclass can reopen history creation. Any call throws NotSupportedException,
      ''' in line with CanHistoriseEdition returning False.
      ''' </summary>
      Protected NotOverridable Overloads Overrides Function CreateEditionInitiale(ByVal entity As BilanBoucBovinElec,
                                                                                  ByVal modeEdition As GallaTor.Objets.Editions.ModeEdition,
                                                                                  ByVal suiviReponse As Boolean) As GallaTor.Objets.Editions.IEditHisto
         Throw New NotSupportedException("La fonction CreateEdtionInitiale n'est pas supportée par les objets héritants de <GrpBaseBilanBoucBovinElec>.")
      End Function

   End Class

End Namespace
