Namespace Editions
''' <summary>
''' Bases de publipostage
''' </summary>
''' <remarks>
''' </remarks>
Public Enum IdPublipostage
    ''' <summary>
    ''' Every value is explicit, so reordering members keeps their numbers; NonDefini = 0 is also
    ''' the value of an unset variable.
    ''' </summary>
    NonDefini = 0
    '*** BOVIN ***
    CotisationBovinEde = 101
    ''' <summary>
    ''' Each kind keeps the same last digits from block to block, only the leading part changes,
    ''' e.g. RecuBovin 103, RecuBovinQuarelia 20103, RecuBovinFenbeLor 40103, RecuBovinGaldeNia
    ''' 60103.
    ''' </summary>
    CotisationForfaitBovinEde = 102
    RecuBovin = 103
    AvisPrelevementBovin = 104
    '*** OVIN-CAPRIN ***
    RecuOvinCaprin = 1101
    ''' <summary>
    ''' The thousands digit follows the section heading: ovin-caprin 1 (1101), porcin 2 (2101), milk
    ''' avenir 4 (4101), divers 9 (9101); where a base member exists, the Quarelia, FenbeLor and
    ''' GaldeNia blocks add 20000, 40000 and 60000 to it.
    ''' </summary>
    AvisPrelevementOvinCaprin = 1102
    '*** PORCIN ***
    RecuPorcin = 2101
    AvisPrelevementPorcin = 2102
    ''' <summary>
    ''' Order forms use 2 in the hundreds place (2201), apart from the receipts and direct-debit
    ''' notices of the same species at x1xx.
    ''' </summary>
    BonCommandePorcinChevillot = 2201
    '*** MILK AVENIR ***
    RecuControleLaitier = 4101
    RecuControleMat = 4102
    RecuAnalyseFourrage = 4103
    AvisPrelevementControleLaitier = 4104
    AvisPrelevementControleMat = 4105
    AvisPrelevementAnalyseFourrage = 4106
    '*** DIVERS ***
    RecuDivers = 9101
    DetailTitre = 9102
    RenvoiCheque = 9103
    AvisPrelevementDivers = 9104
    '*** GDS ***
    CotisationGds = 10101
    CotisationForfaitGds = 10102

#Region "*** QUARELIA ***"
    '*** BOVIN ***
    CotisationBovineQuarelia = 20101
    CotisationBovineForfaitQuarelia = 20102
    RecuBovinQuarelia = 20103
    AvisPrelevementBovinQuarelia = 20104
    AvisPrelevementCotisationBovinQuarelia = 20105
    AvisPrelevementAnalyseFourrageQuarelia = 20106
    RecuAnalyseFourrageQuarelia = 20107
    '*** ADN ***
    RecuAnalysesAdnQuarelia = 20201
    '*** OVIN-CAPRIN ***
    RecuOvinCaprinQuarelia = 21101
    AvisPrelevementOvinCaprinQuarelia = 21102
    CotisationOvineCaprineQuarelia = 21103
    AvisPrelevementCotisationOvinCaprinQuarelia = 21104
    ''' <summary>
    ''' This member has no Quarelia suffix, yet its value 21105 lies in the Quarelia ovin-caprin
    ''' range, in line with 41105 and 61105 in the FenbeLor and GaldeNia blocks.
    ''' </summary>
    AvisPrelevementAnalyseAdn = 21105
    AvisPrelevementControleCroissanceOvinsQuarelia = 21106
    RecuControleCroissanceOvinsQuarelia = 21107
    '*** PORCIN ***
    RecuPorcinQuarelia = 22101
    AvisPrelevementPorcinQuarelia = 22102
    BonCommandePorcinChevillotQuarelia = 22201
    '*** MILK AVENIR ***
    RecuControleLaitierQuarelia = 24101
    RecuControleMatQuarelia = 24102
    AvisPrelevementControleLaitierQuarelia = 24104
    AvisPrelevementControleMatQuarelia = 24105
    '*** PERF VIANDE ***
    RecuControlePerfViandeQuarelia = 25101
    AvisPrelevementControlePerfViandeQuarelia = 25102
    '*** DIVERS ***
    RecuDiversQuarelia = 29101
    DetailTitreQuarelia = 29102
    RenvoiChequeQuarelia = 29103
    AvisPrelevementDiversQuarelia = 29104
    ''' <summary>
    ''' Enrolment, amendment and CVO letter (29105 to 29107) appear only in the organisation blocks,
    ''' not in the base divers section.
    ''' </summary>
    AdhesionPrelevementAutomatiqueQuarelia = 29105
    AvenantPrelevementAutomatiqueQuarelia = 29106
    LettreAbandonCvoQuarelia = 29107
    '*** VOLAILLE ***
    CotisationAtmVolailleChair = 30101
    CotisationAtmVolailleLabel = 30102
    CotisationAtmVolaille = 30103
#End Region

#Region "*** FENBELOR ***"
    '*** BOVIN ***
    CotisationBovineFenbeLor = 40101
    CotisationBovineForfaitFenbeLor = 40102
    RecuBovinFenbeLor = 40103
    AvisPrelevementBovinFenbeLor = 40104
    AvisPrelevementCotisationBovinFenbeLor = 40105
    AvisPrelevementAnalyseFourrageFenbeLor = 40106
    RecuAnalyseFourrageFenbeLor = 40107
    ''' <summary>
    ''' 40108 has no Quarelia counterpart at 20108.
    ''' </summary>
    CotisationBovineCasParticuliersFenbeLor = 40108
    '*** ADN ***
    RecuAnalysesAdnFenbeLor = 40201
    '*** OVIN-CAPRIN ***
    RecuOvinCaprinFenbeLor = 41101
    AvisPrelevementOvinCaprinFenbeLor = 41102
    CotisationOvineCaprineFenbeLor = 41103
    AvisPrelevementCotisationOvinCaprinFenbeLor = 41104
    AvisPrelevementAnalyseAdnFenbeLor = 41105
    AvisPrelevementControleCroissanceOvinsFenbeLor = 41106
    RecuControleCroissanceOvinsFenbeLor = 41107
    '*** PORCIN ***
    RecuPorcinFenbeLor = 42101
    AvisPrelevementPorcinFenbeLor = 42102
    BonCommandePorcinChevillotFenbeLor = 42201
    ''' <summary>
    ''' The wild-boar order form takes 42202, just after the pork order form at 42201.
    ''' </summary>
    BonCommandeSangliersChevillotFenbeLor = 42202
    '*** MILK AVENIR ***
    RecuControleLaitierFenbeLor = 44101
    RecuControleMatFenbeLor = 44102
    AvisPrelevementControleLaitierFenbeLor = 44104
    AvisPrelevementControleMatFenbeLor = 44105
    '*** PERF VIANDE ***
    RecuControlePerfViandeFenbeLor = 45101
    AvisPrelevementControlePerfViandeFenbeLor = 45102
    '*** DIVERS ***
    RecuDiversFenbeLor = 49101
    DetailTitreFenbeLor = 49102
    RenvoiChequeFenbeLor = 49103
    AvisPrelevementDiversFenbeLor = 49104
    AdhesionPrelevementAutomatiqueFenbeLor = 49105
    AvenantPrelevementAutomatiqueFenbeLor = 49106
    LettreAbandonCvoFenbeLor = 49107
    ''' <summary>
    ''' Codes 49108 to 49111 extend the divers section past Quarelia's last code, 29107.
    ''' </summary>
    AvisPrelevementAppuiTechniqueFenbeLor = 49108
    RecuAppuiTechniqueFenbeLor = 49109
    AvisPrelevementApicultureFenbeLor = 49110
    RecuApicultureFenbeLor = 49111
#End Region

#Region "*** DEPT68 ***"
    '*** GDS ***
    CotisationBovineGdsQuarelia = 50101
    CotisationOvineCaprineGdsQuarelia = 51101
    RenvoiChequeGdsQuarelia = 59101
#End Region

#Region "*** INTER-DEPARTEM, *** "
    '*** BOVIN ***
    CotisationBovineGaldeNia = 60101
    CotisationBovineForfaitGaldeNia = 60102
    RecuBovinGaldeNia = 60103
    AvisPrelevementBovinGaldeNia = 60104
    AvisPrelevementCotisationBovinGaldeNia = 60105
    AvisPrelevementAnalyseFourrageGaldeNia = 60106
    RecuAnalyseFourrageGaldeNia = 60107
    '*** ADN ***
    RecuAnalysesAdnGaldeNia = 60201
    '*** OVIN-CAPRIN ***
    RecuOvinCaprinGaldeNia = 61101
    AvisPrelevementOvinCaprinGaldeNia = 61102
    CotisationOvineCaprineGaldeNia = 61103
    AvisPrelevementCotisationOvinCaprinGaldeNia = 61104
    AvisPrelevementAnalyseAdnGaldeNia = 61105
    AvisPrelevementControleCroissanceOvinsGaldeNia = 61106
    RecuControleCroissanceOvinsGaldeNia = 61107
    '*** PORCIN ***
    RecuPorcinGaldeNia = 62101
    AvisPrelevementPorcinGaldeNia = 62102
    BonCommandePorcinChevillotGaldeNia = 62201
    BonCommandeSangliersChevillotGaldeNia = 62202
    '*** MILK AVENIR ***
    RecuControleLaitierGaldeNia = 64101
    RecuControleMatGaldeNia = 64102
    AvisPrelevementControleLaitierGaldeNia = 64104
    AvisPrelevementControleMatGaldeNia = 64105
    '*** PERF VIANDE ***
    RecuBovinsViandeGaldeNia = 65101
    AvisPrelevementBovinsViandeGaldeNia = 65102
    '*** DIVERS ***
    RecuDiversGaldeNia = 69101
    DetailTitreGaldeNia = 69102
    RenvoiChequeGaldeNia = 69103
    AvisPrelevementDiversGaldeNia = 69104
    AdhesionPrelevementAutomatiqueGaldeNia = 69105
    ''' <summary>
    ''' No GaldeNia amendment member exists, so 69106 is unused and 69105 is followed by 69107.
    ''' </summary>
    LettreAbandonCvoGaldeNia = 69107
    AvisPrelevementAppuiTechniqueGaldeNia = 69108
    RecuAppuiTechniqueGaldeNia = 69109
    AvisPrelevementApicultureGaldeNia = 69110
    RecuApicultureGaldeNia = 69111

    ''' <summary>
    ''' Declared after the miscellaneous members, but its value 60112 falls in the 601xx bovine
    ''' range, not in 691xx.
    ''' </summary>
    AvisPrelevementCotisationMixteGaldeNia = 60112
#End Region


End Enum
End Namespace
