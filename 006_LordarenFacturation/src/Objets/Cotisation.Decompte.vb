Imports System.ComponentModel.DataAnnotations
Imports c = GallaTor.SQLServerSpecialized

Imports GallaTor
Imports GallaTor.Extensions

Namespace Objets
Partial Public Class Cotisation
    Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity
    Implements GallaTor.UI.Core.ITiersInformation
    Implements GallaTor.Objets.Core.ICopyable(Of Cotisation)
    Implements IFactureEntity
    Implements IElementTransfertDetteAtm
    Implements IScinderCvo

#Region "Proprietes"

#Region "Proprietes décompte"

    ''' <summary>
    ''' Sets the selection and quantity of every billing line from the cotisation's counts and
    ''' options. It then sets the species group, rebuilds the optional lines and recalculates the
    ''' totals. filtreDecompte limits the refresh to the listed counting-mode codes.
    ''' </summary>
    Private Sub MajArticleFromCotisation(ParamArray filtreDecompte() As String)

        ' Runs before the guard, so it runs even when the refresh is skipped.
        InitUbe()

        ' _MajArticlesEnCours is True for the whole loop. Any path that reaches this method again
        ' during the refresh returns here without doing anything.
        If _Lock_MajArticles OrElse _MajArticlesEnCours Then
            Exit Sub
        End If

        CheckBuildArticles()

        ' Nothing to refresh when no lines could be built.
        If _DicArticlesTous Is Nothing Then Exit Sub

        _MajArticlesEnCours = True

        OnPropertyChanging(NameOf(ArticlesTous), NameOf(ArticlesFacultatifs))

        ' Detached so the selection and quantity writes in the loop do not raise
        ' CotisationArticleUpdated back into this object. It is reattached once the loop
        ' completes.
        RemoveHandler _DicArticlesTous.CotisationArticleUpdated, AddressOf HandleCotisationArticleUpdated
        ' The counting-mode references are fetched once per refresh and used for every selected
        ' line.
        Dim dicModeDecompte = DictionarySpecialized.CotisationModeDecompteDictionary.NewInstance
        Dim NbGpmBovins = 0
        Dim NbGpmOvincaprins = 0
        Dim NbGpmVolailles = 0
        Try
        For Each art In _DicArticlesTous.Values
            ' An empty filter processes every line. With a filter, other lines keep their previous
            ' selection and quantity and are left out of the species count, so the species group
            ' then reflects only the filtered modes.
            If filtreDecompte.Any And Not filtreDecompte.Contains(art.CodeModeDecompte) Then Continue For
            ' The discount applies only to discountable tariffs on invoices of type "P". Every
            ' other processed line is reset to 0, whether or not it ends up selected.
            art.TauxRemise = If(art.TarifArticleRemisable And TypeFacture = "P", Prestation.TauxRemisePrelAuto, 0)
            Select Case art.CodeModeDecompte
                ' When the animal count is zero the option flag itself is cleared, not only this
                ' line's selection. The flag therefore stays False after the count rises again,
                ' until something sets it back. The same rule applies to every case below that
                ' tests a count.
                Case "LB", "SQ"
                    'Les articles par bovin ou par ovin caprin
                    If _NbBovins = 0 Then
                        _AvecNbBovins = False
                    End If
                    art.NombreElement = _NbBovins
                    art.Selectionne = _AvecNbBovins
                Case "LBCL"
                    'Les articles par Cheptel laitier
                    If _NbBovins = 0 Then
                        _AvecNbBovins = False
                    End If
                    art.NombreElement = _NbBovins
                    ' A category starting with "CPL" selects LBCL and never LBHC, and any other
                    ' category does the reverse, so at most one of the two is selected. The prefix
                    ' test is ordinal and case-sensitive.
                    art.Selectionne = _Categorie.StartsWith("CPL", StringComparison.Ordinal) And _AvecNbBovins
                Case "LBHC" 'Selctionne les articles par Hors Cheptel laitier
                    If _NbBovins = 0 Then
                        _AvecNbBovins = False
                    End If
                    art.NombreElement = _NbBovins
                    art.Selectionne = Not _Categorie.StartsWith("CPL", StringComparison.Ordinal) And _AvecNbBovins
                Case "LBRE", "SQRE" 'Selctionne les articles par bovin avec remise notif electrnique
                    If _NbBovins = 0 Then
                        _AvecRemiseNotifElectronique = False
                    End If
                    art.Selectionne = _AvecRemiseNotifElectronique
                    art.NombreElement = _NbBovins
                Case "LBAS", "SQAS" 'Selectionne les articles par Bovins avec prise en charge ASDA.
                    If _NbBovins = 0 Then
                        _AvecPartASDA = False
                    End If
                    art.Selectionne = _AvecPartASDA
                    art.NombreElement = _NbBovins
                Case "LBGD", "SQGD" 'Selectionne les articles par Bovins avec prise en charge GDS.
                    If _NbBovins = 0 Then
                        _AvecPartGDS = False
                    End If
                    art.Selectionne = _AvecPartGDS
                    art.NombreElement = _NbBovins
                Case "LBFD", "SQFD" 'Selectionne les articles par Bovins avec prise en charge FDSEA.
                    If _NbBovins = 0 Then
                        _AvecPartFDSEA = False
                    End If
                    art.Selectionne = _AvecPartFDSEA
                    art.NombreElement = _NbBovins
                Case "LBCS", "SQCS" 'Selectionne les articles par Bovins avec prise en charge Caisse de solidarités.
                    If _NbBovins = 0 Then
                        _AvecPartCaisseSolidarite = False
                    End If
                    art.Selectionne = _AvecPartCaisseSolidarite
                    art.NombreElement = _NbBovins
                Case "LBC2", "SQC2" 'Selectionne les articles par Bovins avec prise en charge Caisse de solidarités.
                    If _NbBovins = 0 Then
                        _AvecPartCaisseSolidarite2 = False
                    End If
                    art.Selectionne = _AvecPartCaisseSolidarite2
                    art.NombreElement = _NbBovins
                Case "SQGA" 'Selectionne les articles par Bovins avec prise en charge GDS ASDA recherche.
                    If _NbBovins = 0 Then
                        _AvecPartGdsAsdaRech = False
                    End If
                    art.Selectionne = _AvecPartGdsAsdaRech
                    art.NombreElement = _NbBovins
                Case "SQCD" 'Selectionne les articles par Bovins avec prise en charge Caisse coup dur.
                    If _NbBovins = 0 Then
                        _AvecPartCaisseCoupDur = False
                    End If
                    art.Selectionne = _AvecPartCaisseCoupDur
                    art.NombreElement = _NbBovins
                Case "SQFM" 'Selectionne les articles par Bovins avec prise en charge FMSE.
                    If _NbBovins = 0 Then
                        _AvecPartFMSE = False
                    End If
                    art.Selectionne = _AvecPartFMSE
                    art.NombreElement = _NbBovins
                ' Flat-rate lines only follow their option flag; their quantity is left untouched
                ' here.
                Case "FIAS" 'Selectionne les articles par Bovins avec prise en charge ASDA.
                    art.Selectionne = _AvecPartASDA
                Case "FIGD" 'Selectionne les articles par Bovins avec prise en charge GDS.
                    art.Selectionne = _AvecPartGDS
                Case "FIFD" 'Selectionne les articles par Bovins avec prise en charge FDSEA.
                    art.Selectionne = _AvecPartFDSEA
                Case "FICS" 'Selectionne les articles par Bovins avec prise en charge Caisse de solidarités.
                    art.Selectionne = _AvecPartCaisseSolidarite
                Case "FIC2" 'Selectionne les articles par Bovins avec prise en charge Caisse de solidarités.
                    art.Selectionne = _AvecPartCaisseSolidarite2
                Case "FIED" 'Selectionne l'article particulier EDE
                    art.Selectionne = _AvecPartEDE
                Case "FIIP" 'Selectionne l'article particulier Forfait BOVINS
                    art.Selectionne = _AvecForfaitBovins
                Case "REMI" 'Selectionne les articles par remises
                    If _QuantiteRemise = 0 Then
                        _AvecRemise = False
                    End If
                    art.Selectionne = _AvecRemise
                    art.NombreElement = _QuantiteRemise
                Case "REBO" 'Selectionne les articles par Bovins avec déduction des bouclettes N98
                    If NombreRemboursementN98 = 0 Then
                        _AvecRemboursementN98 = False
                    End If
                    art.Selectionne = _AvecRemboursementN98
                    art.NombreElement = NombreRemboursementN98
                Case "FIOC" 'Selectionne les Articles relatif aux Forfaits OC
                    art.Selectionne = _AvecForfaitOC
                Case "CVOB" 'Selectionne les Articles relatif aux Forfaits bovins CVO
                    ' The per-UBE CVO lines and the flat-rate lines exclude each other through
                    ' SimulationIsForfait. A per-UBE line is also dropped when its UBE total is
                    ' not above zero.
                    art.Selectionne = _AvecCieEquarrissage And Not SimulationIsForfait And UbeTotalBovins > 0
                    art.NombreElement = UbeTotalBovins
                    ' Every equarrissage case writes the same value, so processing order does not
                    ' matter. If no such line is processed, AvecForfaitCie keeps its previous
                    ' value.
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "FIBF", "FIOF", "FIRT"
                    art.Selectionne = _AvecCieEquarrissage And SimulationIsForfait
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "CIMF"
                    ' Sub-lines are refreshed from TarifsForfaitCvo before the selection is
                    ' decided.
                    art.MajSousArticle(TarifsForfaitCvo, Me)
                    art.Selectionne = _AvecCieEquarrissage And SimulationIsForfait
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "CVOO" 'Selectionne les Articles relatif aux Forfaits ovins CVO
                    art.Selectionne = _AvecCieEquarrissage And Not SimulationIsForfait And UbeTotalOvins > 0
                    art.NombreElement = UbeTotalOvins
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "CIOR" 'Selectionne les Articles relatif aux Forfaits ovins reproducteur CVO
                    art.Selectionne = _AvecCieEquarrissage And Not SimulationIsForfait And UbeOvinsReproducteurs > 0
                    art.NombreElement = UbeOvinsReproducteurs
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "CIOE" 'Selectionne les Articles relatif aux Forfaits ovins engraissement CVO
                    art.Selectionne = _AvecCieEquarrissage And Not SimulationIsForfait And UbeOvinsEngraissement > 0
                    art.NombreElement = UbeOvinsEngraissement
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "CVOC" 'Selectionne les Articles relatif aux Forfaits caprins CVO
                    art.Selectionne = _AvecCieEquarrissage And Not SimulationIsForfait And UbeTotalCaprins > 0
                    art.NombreElement = UbeTotalCaprins
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "CICR" 'Selectionne les Articles relatif aux Forfaits caprins reproducteur CVO
                    art.Selectionne = _AvecCieEquarrissage And Not SimulationIsForfait And UbeCaprinsReproducteurs > 0
                    art.NombreElement = UbeCaprinsReproducteurs
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "CICE" 'Selectionne les Articles relatif aux Forfaits caprins engraissement CVO
                    art.Selectionne = _AvecCieEquarrissage And Not SimulationIsForfait And UbeCaprinsEngraissement > 0
                    art.NombreElement = UbeCaprinsEngraissement
                    AvecForfaitCie = _AvecCieEquarrissage And SimulationIsForfait
                Case "FIEL" 'Selectionne l'article corrspondantà la prise en charge notification électronique.
                    art.Selectionne = _AvecAboNotifElec
                Case "FICP" 'Selectionne l'article corrspondantà la prise en charge CPB.
                    art.Selectionne = _AvecAboCPB
                Case "DOOC" 'Selectionne l'article corrspondantà la prise en charge documents CERFA.
                    If NombreDocumentCirculationOC = 0 Then
                        _AvecDocCircOC = False
                    End If
                    art.Selectionne = _AvecDocCircOC
                    art.NombreElement = NombreDocumentCirculationOC
                Case "FIEB" 'Selectionne l'article corrspondantà la prise en charge du forfait elevage bovin.
                    art.Selectionne = _AvecForfaitElevageBovin
                Case "FIBG" 'Selectionne l'article corrspondantà la prise en charge du forfait elevage bovin + GDS.
                    art.Selectionne = _AvecForfaitElevageBovinGDS
                Case "FIOG" 'Selectionne l'article corrspondantà la prise en charge du forfait elevage ovin-caprin + GDS.
                    art.Selectionne = _AvecForfaitElevageOcGds
                Case "OCFM" 'Selectionne l'article corrspondantà la prise en charge FMSE sur ovins / caprins reproducteurs.
                    If TotalReproducteurs = 0 Then
                        _AvecPartFmseOC = False
                    End If
                    art.Selectionne = _AvecPartFmseOC
                    art.NombreElement = TotalReproducteurs
                Case "OCGD" 'Selectionne l'article corrspondantà la prise en charge GDS sur ovins / caprins reproducteurs.
                    If TotalReproducteurs = 0 Then
                        _AvecPartGdsOC = False
                    End If
                    art.Selectionne = _AvecPartGdsOC
                    art.NombreElement = TotalReproducteurs
                Case "FIVO" 'Selectionne l'article corrspondantà la prise en charge du forfait Volaille.
                    art.Selectionne = _AvecForfaitElevageVolaille
                Case "CVOV" 'Met à jour l'article corrspondantà la Cie d'équarissage volaille
                    art.MajSousArticle(DetailVolailles)
                    ' The update runs the other way here: the article feeds the cotisation, and
                    ' Selectionne is not set by this method. Any call back into this method from
                    ' there returns at the guard, because _MajArticlesEnCours is still True.
                    MajCotisationFromArticle(art)
                Case "BNAI" 'Selectionne les articles par bovin avec boucles de naissance
                    If NombreBouclesNaissanceBovins = 0 Then
                        _AvecFactBouclesNaisBov = False
                    End If
                    art.Selectionne = _AvecFactBouclesNaisBov
                    art.NombreElement = NombreBouclesNaissanceBovins
                Case "BN98" 'Selectionne les articles par bovin avec Bouclettes N98
                    If NombreBouclesN98 = 0 Then
                        _AvecFactBouclesN98 = False
                    End If
                    art.Selectionne = _AvecFactBouclesN98
                    art.NombreElement = NombreBouclesN98
                Case "BN10" 'Selectionne les articles par bovin avec Bouclettes N10
                    If NombreBouclesN10 = 0 Then
                        _AvecFactBouclesN10 = False
                    End If
                    art.Selectionne = _AvecFactBouclesN10
                    art.NombreElement = NombreBouclesN10
                ' The HDX and FDX lines are gated by the total N10 count and its flag, but carry
                ' only their own share as quantity. Example: 5 N10 tags, all FDX, select this HDX
                ' line with a quantity of 0.
                Case "N10H" 'Selectionne les articles par bovin avec Bouclettes N10 type HDX
                    If NombreBouclesN10 = 0 Then
                        _AvecFactBouclesN10 = False
                    End If
                    art.Selectionne = _AvecFactBouclesN10
                    art.NombreElement = NombreBouclesN10Hdx
                Case "N10F" 'Selectionne les articles par bovin avec Bouclettes N10 type FDX
                    If NombreBouclesN10 = 0 Then
                        _AvecFactBouclesN10 = False
                    End If
                    art.Selectionne = _AvecFactBouclesN10
                    art.NombreElement = NombreBouclesN10Fdx
                Case "BREB" 'Selectionne les articles par bovin avec Bouclettes R2    
                    If NombreBouclesR2 = 0 Then
                        _AvecFactBouclesR2 = False
                    End If
                    art.Selectionne = _AvecFactBouclesR2
                    art.NombreElement = NombreBouclesR2
                Case "BR2C" 'Selectionne les articles par bovin avec Bouclettes R2 conventionnee
                    If NombreBouclesR2Conv = 0 Then
                        _AvecFactBouclesR2Conv = False
                    End If
                    art.Selectionne = _AvecFactBouclesR2Conv
                    art.NombreElement = NombreBouclesR2Conv
                Case "BR2E" 'Selectionne les articles par bovin avec Bouclettes R2 electronique 
                    If NombreBouclesR2Elec = 0 Then
                        _AvecFactBouclesR2Elec = False
                    End If
                    art.Selectionne = _AvecFactBouclesR2Elec
                    art.NombreElement = NombreBouclesR2Elec
                ' The HDX and FDX lines are gated by the total electronic R2 count, the same way
                ' as the N10 pair.
                Case "R2EH" 'Selectionne les articles par bovin avec Bouclettes R2 electronique
                    If NombreBouclesR2Elec = 0 Then
                        _AvecFactBouclesR2Elec = False
                    End If
                    art.Selectionne = _AvecFactBouclesR2Elec
                    art.NombreElement = NombreBouclesR2Hdx
                Case "R2EF" 'Selectionne les articles par bovin avec Bouclettes R2 electronique
                    If NombreBouclesR2Elec = 0 Then
                        _AvecFactBouclesR2Elec = False
                    End If
                    art.Selectionne = _AvecFactBouclesR2Elec
                    art.NombreElement = NombreBouclesR2Fdx
                Case "SQAV" ' Selectionne les articles par Bovins avec prise en charge ASDA VERTE.
                    If _NbBovins = 0 Then
                        _AvecPartAsdaVerte = False
                    End If
                    art.Selectionne = _AvecPartAsdaVerte
                    art.NombreElement = _NbBovins
                Case "SQAJ" ' Selectionne les articles par Bovins avec prise en charge ASDA JAUNE.
                    If _NbBovins = 0 Then
                        _AvecPartAsdaJaune = False
                    End If
                    art.Selectionne = _AvecPartAsdaJaune
                    art.NombreElement = _NbBovins
                Case "SQAX" ' Selectionne les articles par Bovins avec prise en charge ASDA VERTE et ASDA JAUNE.
                    If _NbBovins = 0 Then
                        _AvecPartAsdaVerteJaune = False
                    End If
                    art.Selectionne = _AvecPartAsdaVerteJaune
                    art.NombreElement = _NbBovins
                Case "CDVO" 'Cotisation volaille CAISSE COUP DUR
                    If _NbCaisseCoupDurVolaille = 0 Then
                        _AvecCaisseCoupDurVolaille = False
                    End If
                    art.Selectionne = _AvecCaisseCoupDurVolaille
                    art.NombreElement = _NbCaisseCoupDurVolaille
                Case "SMVT"
                    'Sélectionne article multiples mouvements
                    If _NbMvtPapier = 0 Then
                        _AvecFactMouvements = False
                    End If
                    art.Selectionne = _AvecFactMouvements
                    art.NombreElement = (_NbMvtPapier)
                Case "VXCP"
                    'Sélectionne article veaux CPB
                    If _NbVeauxCpb = 0 Then
                        _AvecFactVeauxCpb = False
                    End If
                    art.Selectionne = _AvecFactVeauxCpb
                    art.NombreElement = CDec(_NbVeauxCpb)
                ' An unknown counting mode aborts the whole refresh. Throwing here or in the
                ' reference lookup below clears _MajArticlesEnCours and reattaches the handler
                ' before the exception propagates.
                Case Else
                    'Dans tous les cas si pas reconnu c'est un problème
                    Throw New InvalidOperationException(
                        "Le mode de décompte '{0}' n'est pas géré dans la procédure MajArticleFromCotisation(<args>).".ToFormatInvariant(art.CodeModeDecompte))
            End Select

            ' Unselected lines are not counted toward any species group.
            If Not art.Selectionne Then Continue For

            Dim mdCot As RefFacturationDivers = Nothing
            dicModeDecompte.TryGetValue(art.CodeModeDecompte, mdCot)
            ' Every selected mode must exist in the reference table, even though the select above
            ' already accepted it.
            If mdCot Is Nothing Then Throw New InvalidOperationException("Le mode de décompte '{0}' n'a pas été trouvé dans la table de références.".ToFormatInvariant(art.CodeModeDecompte))
            ' ExtraData of the counting-mode reference gives the species group. Values other than
            ' B, Z and V are counted nowhere.
            Select Case mdCot.ExtraData
                Case "B"
                    NbGpmBovins += 1
                Case "Z"
                    NbGpmOvincaprins += 1
                Case "V"
                    NbGpmVolailles += 1
            End Select
        Next
        Catch
            AddHandler _DicArticlesTous.CotisationArticleUpdated, AddressOf HandleCotisationArticleUpdated
            _MajArticlesEnCours = False
            Throw
        End Try

        ' Only selected lines of processed modes feed this count. Example: two bovine lines and
        ' one ovine-caprine line give "M", and one bovine line alone gives "B". Any mix that
        ' includes poultry, or no counted line at all, leaves EspeceRegroupement as it was.
        If NbGpmBovins > 0 And NbGpmOvincaprins = 0 And NbGpmVolailles = 0 Then
            EspeceRegroupement = "B"
        ElseIf NbGpmBovins = 0 And NbGpmOvincaprins > 0 And NbGpmVolailles = 0 Then
            EspeceRegroupement = "Z"
        ElseIf NbGpmBovins > 0 And NbGpmOvincaprins > 0 And NbGpmVolailles = 0 Then
            EspeceRegroupement = "M"
        ElseIf NbGpmBovins = 0 And NbGpmOvincaprins = 0 And NbGpmVolailles > 0 Then
            EspeceRegroupement = "V"
        End If

        AddHandler _DicArticlesTous.CotisationArticleUpdated, AddressOf HandleCotisationArticleUpdated
        ' Rebuilt from scratch on every refresh, so it only holds optional lines present in
        ' _DicArticlesTous now. Each entry is marked selected whatever the state of its source
        ' line.
        _DicArticlesFacultatifs = New CotisationArticleDictionary
        For Each ArtFac In _DicArticlesTous
            If ArtFac.Value.Facultatif Then
                Dim NewArtFac = ArtFac.Value.Copy
                NewArtFac.Selectionne = True
                _DicArticlesFacultatifs.Add(ArtFac.Key, NewArtFac)
            End If
        Next

        'Attention si tu veux positionner le flag de modif en cours ne rien faire qe toucher à la collection
        'pas 2 collection à chaque fois. donc onvient notifier manuellement que cettelà à changé
        _MajArticlesEnCours = False
        ' Paired with the OnPropertyChanging above. The flag is cleared first, so listeners
        ' reacting to this notification see the refresh as finished.
        OnPropertyChanged(NameOf(ArticlesTous), NameOf(ArticlesFacultatifs))
        ' Totals are recomputed only after all quantities and selections are final.
        Calculer()
        ' Clearing the loaded flag before the reload means the CVO balance is always fetched again
        ' from the new lines.
        _Loaded_BilanCvo = False
        LoadRelatedBilanCvo(True)
    End Sub

#End Region

#Region "Proprietes Tiers"

#End Region


#End Region
End Class
End Namespace
