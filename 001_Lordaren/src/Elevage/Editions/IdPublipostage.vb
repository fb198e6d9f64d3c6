Namespace Elevage.Editions
    ''' <summary> Enumération permettant de désigner les modèles d'éditions mis en oeuvre par la facturation. </summary>
    ''' <remarks>Cette énumération devra impérativement être remaniée si elle doit servir de base pour un modèle unifié valable pour tous les app. de la suite GEA.</remarks>
    Public Enum IdPublipostage
        ''' <summary>
        ''' Every value is explicit, so reordering members changes nothing, but editing a number
        ''' does. VB accepts duplicate values silently, so new codes must stay unique. NonDefini = 0
        ''' is what an unset variable holds.
        ''' </summary>
        NonDefini = 0

        ' Pour la ligne de produits commandés via Arsoé :
        BonCommandeN98Ipg = 1
        BonCommandeN98CL = 2
        BonCommandeN98Pretabule = 3

        ' Bovins :
        CotisationBovinEde = 101
        CotisationForfaitBovinEde = 102
        RecuBovin = 103
        AvisPrelevementBovin = 104

        ' CPB :
        CourrierInformationCpbMai2008 = 201 ' Pour la version Picardie.

        ' CL IAM :
        ConvocationPrelevementAdnInstitut = 901 ' Lettre type de convocation au prélèvement pour déterminer le type racial pour l'IAM.
        EnvoiConventionLogicielDetenteur = 902
        FactureEcb = 903 ' Edition des factures des prestations pour le compte du Ministère de l'Agriculture et des Pêches.
        EnvoiContratEcb = 904
        CourrierInformationElevageBovin = 905
        ContratDetenteurElevageBovin = 906
        CourrierListeTaureauxSaillie = 907 ' Courrier envoyé aux détenteurs afin de rapatrier la liste des taureaux ayant sailli des génisses dont ils sont les propriétaires mais qui se trouvent désormais chez d'autres éleveurs.

        ' OC :
        BonCommandeOvinCaprinPetitTroupeauAvant2008 = 1001
        BonCommandeOvinCaprinGrandTroupeauAvant2008 = 1002
        BonCommandeOvinCaprinChevresNainesAvant2008 = 1003
        BonCommandeOvinCaprinNouvelEleveur = 1004
        BonCommandeOvinCaprinPetitTroupeau = 1005
        BonCommandeOvinCaprinGrandTroupeau = 1006
        BonCommandeOvinCaprinChevresNaines = 1007
        BonCommandeOvinCaprinBarettesSouples = 1008
        BonCommandeOvinCaprinTipTag = 1009

        ''' <summary>
        ''' Ovine-caprine codes split by hundreds: 10xx order forms, 11xx receipts and debit
        ''' notices, 12xx I2 tag orders.
        ''' </summary>
        RecuOvinCaprin = 1101
        AvisPrelevementOvinCaprin = 1102

        BonCommandeOvinCaprinBouclesI2 = 1201

        ' Porcs :
        BonCommandePorcinEleveur = 2001
        ''' <summary>
        ''' Pig codes split the same way: 20xx breeder orders, 21xx billing, 22xx chevillot orders,
        ''' 29xx letters.
        ''' </summary>
        RecuPorcin = 2101
        AvisPrelevementPorcin = 2102
        BonCommandePorcinChevillot = 2201
        PorcinCourrierAttributionMarquage = 2901
        PorcinCourrierInformationReforme2005 = 2902
        PorcinCourrierRecensement = 2903

        ' CL :
        RecuControleLaitier = 4101
        ''' <summary>
        ''' Receipts 4101–4103 and debit notices 4104–4106 cover the same three services in the same
        ''' order.
        ''' </summary>
        RecuControleMat = 4102
        RecuAnalyseFourrage = 4103
        AvisPrelevementControleLaitier = 4104
        AvisPrelevementControleMat = 4105
        AvisPrelevementAnalyseFourrage = 4106

        ' Divers :
        CheptelCourrierRetourEnregistrement = 9001
        CheptelCourrierRetourModificationCheptel = 9002
        RecuDivers = 9101
        DetailTitre = 9102
        RenvoiCheque = 9103
        AvisPrelevementDivers = 9104
        FestivalPanneau = 9201
        ManifestationPanneau = 9202

        ' GDS :
        CotisationGds = 10101
        CotisationForfaitGds = 10102

        ' SPECIFIQUE QUARELIA :
        BonCommandeN98PretabuleQuarelia = 20001 ' Pour la commande prétabulée uniquement.
        ''' <summary>
        ''' Most Quarelia codes are 20000 plus the base code, e.g. CotisationBovinQuarelia 20101 = 20000
        ''' + 101 and PorcinCourrierAttributionMarquageQuarelia 22901 = 20000 + 2901. The
        ''' ovine-caprine order forms 21001–21006 do not follow this offset.
        ''' </summary>
        CotisationBovinQuarelia = 20101
        CotisationForfaitBovinQuarelia = 20102
        CourrierNouvelleAdhesionCpbQuarelia = 20201
        ListeTaureauxAnalyseAdnQuarelia = 20202
        CourrierResignatureAdhesionCpbQuarelia2009 = 20203
        CourrierAdhesionCpbArretCLQuarelia2009 = 20204
        CourrierFactureAdnAvecReprelevementAnimaux = 20205
        CourrierFactureAdnAnimauxOk = 20206
        CourrierNonFactureAdnAvecReprelevementAnimaux = 20207
        CourrierListeTaureauxAdn = 20208
        CourrierConfirmationCessationBovineQuarelia = 20901
        CourrierInformationElevageBovinQuarelia = 20902
        ContratDetenteurElevageBovinQuarelia = 20903
        EnvoiConventionLogicielDetenteurQuarelia = 20904
        BonCommandeOvinCaprinNouvelEleveurQuarelia = 21001
        BonCommandeOvinCaprinPetitTroupeauQuarelia = 21002
        BonCommandeOvinCaprinGrandTroupeauQuarelia = 21003
        BonCommandeOvinCaprinChevresNainesQuarelia = 21004
        BonCommandeOvinCaprinBarettesSouplesQuarelia = 21005
        BonCommandeOvinCaprinTipTagQuarelia = 21006
        BonCommandeOvinCaprinBouclesI2Quarelia = 21201
        CourrierInformationNotificationMouvementOCQuarelia = 21901
        BonCommandePorcinEleveurQuarelia = 22001
        PorcinCourrierAttributionMarquageQuarelia = 22901
        CheptelCourrierRetourEnregistrementQuarelia = 29001
        CheptelCourrierRetourModificationCheptelQuarelia = 29002

        ' SPECIFIQUE INTERREGIONAL D'QUARELIA :
        ListeTaureauxAnalyseAdnFenbeLor = 40201
        CourrierListeTaureauxAdnFenbeLor = 40202
        ListeTaureauxAnalyseAdnGaldeNia = 50201
        ' Edition à l'usage d'EDE Région Quarelia_50901 : 
        ListeBouclesElectroniquesBovinGaldeNia = 50901
    End Enum

End Namespace
