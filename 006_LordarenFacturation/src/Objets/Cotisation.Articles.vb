' Keeps a cotisation's option flags in step with the articles selected on it. CheckBuildArticles
' builds the article dictionary once from the cotisation type and subscribes
' HandleCotisationArticleUpdated to its update event. Each modified article is then passed to
' MajCotisationFromArticle. That method maps the article's counting-mode code to the matching
' "Avec…" flag, raises change notifications, recalculates, and reloads the CVO balance. The
' automatic direct-debit decision is delegated to Facture.MettrePrelevementAuto, with or without
' saving.
Imports Lordaren.Core.Sql
Imports GallaTor.VisualBasic.Helpers
Imports GallaTor.Extensions
Imports GallaTor.SqlServer
Imports GallaTor.Objets.SqlActions
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Objets.DetailCotisationVolailleCollection.SqlActions
Imports Lordaren.Facturation.Objets.TarifArticleCollection.SqlActions
Imports Lordaren.Core.Objets.BaseLordarenUpdatableDataEntityCollection
Imports Lordaren.Facturation.Objets.Codes
Imports Lordaren.Facturation.Objets.Tarif
Imports Lordaren.Facturation.Objets.BilanCvo
Imports Lordaren.Facturation.Objets.Factures
Imports GallaTor.Objets.Sql

Namespace Objets
Partial Public Class Cotisation
  Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity
  Implements GallaTor.UI.Core.ITiersInformation
  Implements GallaTor.Objets.Core.ICopyable(Of Cotisation)
  Implements IFactureEntity
  Implements IElementTransfertDetteAtm
  Implements IScinderCvo

#Region "Déclarations"
#End Region

  ''' <summary>
  ''' A Nothing article is ignored. Every code an article type can carry must have a case below,
  ''' because an unknown code ends in the Case Else throw.
  ''' </summary>
  Private Sub MajCotisationFromArticle(ByVal cotisArt As CotisationArticle)
    If cotisArt IsNot Nothing Then
      InitUbe()
      ' The Changing notification here and the Changed one after the Select bracket all flag
      ' updates, so listeners on both collections see one change.
      OnPropertyChanging("ArticlesTous", "ArticlesFacultatifs")


      Select Case cotisArt.CodeModeDecompte
        Case "LB", "LBCL", "LBHC", "SQ" : Me.AvecNombreBovins = cotisArt.Selectionne
        Case "LBAS", "FIAS", "SQAS" : Me.AvecPartAsda = cotisArt.Selectionne
        Case "LBGD", "FIGD", "SQGD" : Me.AvecPartGds = cotisArt.Selectionne
        Case "LBFD", "FIFD", "SQFD" : Me.AvecPartFdsea = cotisArt.Selectionne
        Case "LBCS", "FICS", "SQCS" : Me.AvecPartCaisseSolidarite = cotisArt.Selectionne
        Case "LBC2", "FIC2", "SQC2" : Me.AvecPartCaisseSolidarite2 = cotisArt.Selectionne
        Case "SQGA" : Me.AvecPartGdsAsdaRech = cotisArt.Selectionne
        ' Unlike the neighbouring cases, this assigns the backing field rather than a property.
        Case "SQCD" : Me._AvecPartCaisseCoupDur = cotisArt.Selectionne
        Case "SQFM" : Me.AvecPartFmse = cotisArt.Selectionne
        Case "FIED" : Me.AvecPartEde = cotisArt.Selectionne
        Case "LBRE", "SQRE" : Me.AvecRemiseNotifElectronique = cotisArt.Selectionne
        ' A discount is the only case that also copies the article's element count, into
        ' QuantiteRemise.
        Case "REMI" : Me.AvecRemise = cotisArt.Selectionne : Me.QuantiteRemise = cotisArt.NombreElement
        Case "REBO" : Me.AvecRemboursementN98 = cotisArt.Selectionne
        Case "FIIP" : Me.AvecForfaitBovins = cotisArt.Selectionne
        Case "FIOC" : Me.AvecForfaitOC = cotisArt.Selectionne
        ' These codes are matched with an empty branch only so they don't reach the throw;
        ' selecting them sets no flag here.
        Case "CVOB", "CVOO", "CIOR", "CIOE", "CVOC", "CICR", "CICE", "FIBF", "FIRT", "FIOF", "CIMF"
        Case "FIEL" : Me.AvecAbonnementNotifElectronique = cotisArt.Selectionne
        Case "FICP" : Me.AvecAbonnementCpb = cotisArt.Selectionne
        Case "DOOC" : Me.AvecDocumentCirculationOC = cotisArt.Selectionne
        Case "FIEB" : Me.AvecForfaitElevageBovin = cotisArt.Selectionne
        Case "FIBG" : Me.AvecForfaitElevageBovinGds = cotisArt.Selectionne
        Case "FIOG" : Me.AvecForfaitElevageGdsOC = cotisArt.Selectionne
        Case "OCFM" : Me.AvecPartFmseOC = cotisArt.Selectionne
        Case "OCGD" : Me.AvecPartGdsOC = cotisArt.Selectionne
        Case "FIVO" : Me.AvecForfaitElevageVolaille = cotisArt.Selectionne
        Case "CVOV" : Me.AvecCvoVolaille = cotisArt.Selectionne
        Case "BNAI" : Me.AvecFactBouclesNaissanceBovins = cotisArt.Selectionne
        Case "BN98" : Me.AvecFactBouclesN98 = cotisArt.Selectionne
        ' These three articles share one flag, read from ArticlesTous rather than from cotisArt.
        ' With BN10 selected and N10H just deselected, the flag stays True. Absent codes simply
        ' don't count.
        Case "BN10", "N10H", "N10F"
          Dim bSelec As Boolean = False
          If Me.ArticlesTous.ContainsKey("BN10") AndAlso Me.ArticlesTous("BN10").Selectionne Then bSelec = True
          If Me.ArticlesTous.ContainsKey("N10H") AndAlso Me.ArticlesTous("N10H").Selectionne Then bSelec = True
          If Me.ArticlesTous.ContainsKey("N10F") AndAlso Me.ArticlesTous("N10F").Selectionne Then bSelec = True
          Me.AvecFactBouclesN10 = bSelec
        Case "BREB" : Me.AvecFactBouclesR2 = cotisArt.Selectionne
        Case "BR2C" : Me.AvecFactBouclesR2Conv = cotisArt.Selectionne
        ' Same pooling as the N10 case: AvecFactBouclesR2Elec is True when any present one of
        ' BR2E, R2EH or R2EF is selected.
        Case "BR2E", "R2EH", "R2EF"
          Dim bSelec As Boolean = False
          If Me.ArticlesTous.ContainsKey("BR2E") AndAlso Me.ArticlesTous("BR2E").Selectionne Then bSelec = True
          If Me.ArticlesTous.ContainsKey("R2EH") AndAlso Me.ArticlesTous("R2EH").Selectionne Then bSelec = True
          If Me.ArticlesTous.ContainsKey("R2EF") AndAlso Me.ArticlesTous("R2EF").Selectionne Then bSelec = True
          Me.AvecFactBouclesR2Elec = bSelec
        Case "SQAV" : Me.AvecPartAsdaVerte = cotisArt.Selectionne
        Case "SQAJ" : Me.AvecPartAsdaJaune = cotisArt.Selectionne
        Case "SQAX" : Me.AvecPartAsdaVerteJaune = cotisArt.Selectionne
        Case "CDVO" : Me.AvecCaisseCoupDurVolaille = cotisArt.Selectionne
        Case "SMVT" : Me.AvecFactMouvements = cotisArt.Selectionne
        Case "VXCP" : Me.AvecFactVeauxCPB = cotisArt.Selectionne

        Case Else
          Throw New InvalidOperationException("Le mode de décompte '{0}' n'est pas géré dans la procédure MajCotisationFromArticle(<args>).".ToFormatInvariant(cotisArt.CodeModeDecompte))
      End Select

      OnPropertyChanged("ArticlesTous", "ArticlesFacultatifs")

      ' Recalculation runs only after all flags are set, so totals reflect the new selection.
      Calculer()

      ' The loaded marker is cleared before LoadRelatedBilanCvo(True), so the balance is loaded
      ' again after the recalculation.
      Me._Loaded_BilanCvo = False
      LoadRelatedBilanCvo(True)

    End If

  End Sub

#Region "Construction des articles"

  ''' <summary>
  ''' The dictionary is built only while _DicArticlesTous is Nothing. If the type or its Articles is
  ''' Nothing, it stays Nothing and a later call tries again. Every article starts unselected, since
  ''' False is passed. CVOV gets the poultry details, CIMF gets the flat-rate CVO tariffs plus this
  ''' cotisation, and all other codes get the type's fixed quantity and tariff article.
  ''' </summary>
  Private Sub CheckBuildArticles()

    If Me._DicArticlesTous Is Nothing Then
      Dim oTypeCotisation = Me.TypeCotisation
      If oTypeCotisation IsNot Nothing AndAlso oTypeCotisation.Articles IsNot Nothing Then
        Me._DicArticlesTous = New CotisationArticleDictionary()
        For Each oTypeCoti As TypeCotisationArticle In oTypeCotisation.Articles
          Dim oCoti As CotisationArticle
          Select Case oTypeCoti.CodeModeDecompte
            Case "CVOV" : oCoti = New CotisationArticle(Me._TypeFacture, Me._DtValeur, oTypeCoti.CodeModeDecompte, False, oTypeCoti.Facultatif, Me.DetailVolailles)
            Case "CIMF" : oCoti = New CotisationArticle(Me._TypeFacture, Me._DtValeur, oTypeCoti.CodeModeDecompte, False, oTypeCoti.Facultatif, Me.TarifsForfaitCvo, Me)
            Case Else : oCoti = New CotisationArticle(Me._TypeFacture, Me._DtValeur, oTypeCoti.CodeModeDecompte, False, oTypeCoti.Facultatif, oTypeCoti.QuantiteFixe, oTypeCoti.TarifArticle)
          End Select
          Me._DicArticlesTous.Add(oTypeCoti.CodeModeDecompte, oCoti)
        Next
        ' The handler is attached only after all articles have been added.
        AddHandler Me._DicArticlesTous.CotisationArticleUpdated, AddressOf HandleCotisationArticleUpdated
      End If
    End If

  End Sub

  Private Sub HandleCotisationArticleUpdated(ByVal sender As Object, ByVal e As CotisationArticleUpdatedEventArgs)
    ' Only Modifie actions reach the flag update; any other action is ignored.
    If e.Action = GallaTor.Objets.Core.ActionRealiseSurObjet.Modifie Then MajCotisationFromArticle(e.CurrentCotisationArticle)
  End Sub

#End Region 'Construction des articles

#Region "Supports impochage fact et receptio pour prelvt auto"
  ''' <summary>
  ''' The interface entry point always saves, by passing True.
  ''' </summary>
  Public Function DeterminerPrelevementAuto() As Boolean Implements IFactureEntity.DeterminerPrelevementAuto
    Return Facture.MettrePrelevementAuto(Me, True)
  End Function
  ''' <summary>
  ''' This overload lets the caller decide whether MettrePrelevementAuto saves.
  ''' </summary>
  Public Function DeterminerPrelevementAuto(ByVal bSave As Boolean) As Boolean
    Return Facture.MettrePrelevementAuto(Me, bSave)
  End Function
#End Region

End Class
End Namespace
