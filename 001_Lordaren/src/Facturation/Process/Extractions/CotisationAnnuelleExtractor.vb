' Builds the yearly Cotisation records for one TypeCotisation, either for a single cheptel or for
' every cheptel matching a department filter, and saves them in one batch. The two public
' ExtraireCotisations overloads set the mode and call InternalExtraireCotisations. That method
' copies the parameters into the shared fields, validates them, asks the user to confirm, then
' dispatches on the species code plus the selection-mode code to one of five Extract methods. Each
' Extract method loads candidate cheptels, processes each cheptel number once, skips cheptels that
' fail its own criteria, builds a Cotisation through the matching CreateCotisation overload, then
' walks the type's articles to set quantity and selection by counting-mode code. Nothing is
' written until its loop ends. An unhandled counting mode jumps to ErrorExit, which drops every
' cotisation built so far in that run.
Option Explicit On
Option Strict On
Option Infer Off

Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.Extractions
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex

Namespace Facturation.Process.Extractions

    ''' <summary>
    ''' Every field below holds state for one extraction call. InitializeParametres overwrites all
    ''' of them at the start of each call, and the Extract methods read them instead of taking
    ''' parameters, so they are only meaningful while a call is running.
    ''' </summary>
    Public NotInheritable Class CotisationAnnuelleExtractor
        Inherits BaseExtractCotisation

        ''' <summary>
        ''' Set by the public ExtraireCotisations overloads before InternalExtraireCotisations runs.
        ''' It decides which parameter checks apply and how DetermineFiltreCheptel builds the
        ''' cheptel filter. NonDefini is its default value and is rejected as a missing parameter.
        ''' </summary>
        Private _Mode As ModeTraitement
        Private _TypeCotisation As TypeCotisation
        ''' <summary>
        ''' Always the campaign minus one, set in InitializeParametres. For campaign N, every loader
        ''' keyed on this field reads year N-1 data: the livre des bovins edition, the notification
        ''' statistics, the UBE figures, the APCA period and the boucle bilans.
        ''' </summary>
        Private _AnneeReference As GallaTor.Objets.References.Annee
        ''' <summary>
        ''' Cap on the number of new cotisations per run, where 0 means no cap. The individual
        ''' overload passes 1. Each Extract loop compares it with NbNewCotisation before building
        ''' the next cotisation, so with a cap of 3 the fourth distinct eligible cheptel ends the
        ''' loop.
        ''' </summary>
        Private _NbMaxElev As Integer
        ''' <summary>
        ''' Breeder-category flags passed to the bovine and mixed cheptel loaders.
        ''' InternalExtraireCotisations requires at least one of them to be True when the type has
        ''' bovine species, and forces all four to False otherwise.
        ''' </summary>
        Private _AdhHcp As Boolean
        Private _AdhCpl As Boolean
        Private _AdhCpv As Boolean
        Private _AdhCplv As Boolean
        ''' <summary>
        ''' Department code used only in mass mode, where it must not be empty;
        ''' DetermineFiltreCheptel maps it to the cheptel filter string.
        ''' </summary>
        Private _DepartementSelect As String
        ''' <summary>
        ''' Only set in individual mode. It must be non-null there, because DetermineFiltreCheptel
        ''' reads its number to build the filter.
        ''' </summary>
        Private _Cheptel As Cheptel
        ''' <summary>
        ''' Handed unchanged to every cheptel loader. The individual overload takes it from the
        ''' caller, and mass mode always passes False.
        ''' </summary>
        Private _AllowDoublon As Boolean

        Private _VerifGetNombreOk As Boolean
        Private _VerifGetNombreDifCalc As Boolean
        Private _VerifGetInactifDateJour As Boolean

        ''' <summary>
        ''' Bovine extraction driven by the last livre des bovins edition of the reference year. It
        ''' loads candidate cheptels and handles each number once. It skips cheptels that have no
        ''' edition, zero valid bovines, or a count outside the type's band. It then builds a
        ''' cotisation from the edition, the notification statistics, the N98 boucles and the UBE,
        ''' and sets each article by its counting-mode code. It is only reached for a BO/LB type
        ''' that InternalExtraireCotisations has accepted, which excludes campaigns after its year
        ''' limit.
        ''' </summary>
        Private Function ExtractFromLivreBovin() As ResultatExtraction
            Dim cots As CotisationCollection = CotisationCollection.NewInstance()
            ' ResultatExtraction is a structure, so without any assignment this starts with
            ' Cotisations Nothing, NbNewCotisation 0 and ErrorOccured False. NbNewCotisation is
            ' the counter that the cap check and the final message read.
            Dim result As ResultatExtraction

            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations en cours ...")

            ' REM - 01/09/2015 - Récupération de la liste des cheptels avec prise en compte de l'historique des éditions belterex
            Dim filtreChep As String = DetermineFiltreCheptel(_Cheptel, _DepartementSelect)
            ' The loader receives the filter, the duplicate flag, the reference year and the four
            ' category flags, with HandleBaseFormEvents as its event callback. The order of the
            ' returned cheptels is the processing order, which decides which cheptels are kept
            ' when the cap stops the loop early.
            Dim cheps As CotisationAnnuelleCollection = CotisationAnnuelleCollection.LoadBovin(_TypeCotisation, filtreChep, _AllowDoublon, _AnneeReference, _AdhHcp, _AdhCpl, _AdhCpv, _AdhCplv, AddressOf HandleBaseFormEvents)
            If cheps Is Nothing OrElse cheps.Count = 0 Then
                UserMessage.MessageWarning("Aucune édition trouvée !", "Aucune édition de livre des bovins n'a pu être trouvée pour la campagne {0} !",
                                           _AnneeReference.Notation4Chiffres)
                result.Cotisations = CotisationCollection.NewInstance()
            End If

            Dim idx As Integer = 0
            ' The progress bar spans every loaded row. idx is advanced before any check, so
            ' repeated and skipped cheptels still move the bar.
            OnParentRequireProgressBarInitialize(New ProgressBarInitializeEventArgs(cheps.Count))

            ' Holds the cheptel numbers already handled in this run. A cheptel that the loader
            ' returns on several rows gets a cotisation only from its first row; later rows are
            ' passed over before any data is loaded.
            Dim cheptContrainte1 As New HashSet(Of IdentifiantCheptel)
            ' The complement type is loaded once, with the fixed code pair, before the loop. Each
            ' cheptel is then tested against it at the current date and time. When the complement
            ' is active, the LB, LBHC, LBCL and LBRE articles end unselected.
            Dim cipa As Lordaren.Elevage.Objets.GestionCheptel.TypeComplementCheptel = Lordaren.Elevage.Objets.GestionCheptel.TypeComplementCheptel.Load("FAIP_VXBOU", "CRAEL")
            For Each ch As Cheptel In cheps
                idx += 1
                ParentStatusSetInfo(FormIcons.Processing, "Traitement du cheptel <{0}> en cours ...".ToFormat(ch.FormattedNumeroTiers))
                ParentProgressBarSetValue(idx)
                If cheptContrainte1.Contains(ch.NumeroCheptel) Then
                    Continue For
                Else
                    cheptContrainte1.Add(ch.NumeroCheptel)

                    Dim cipaOk As Boolean = cipa.IsComplementActif(ch, Date.Now)
                    ' The cap is tested after the cheptel number has been recorded but before
                    ' anything is built, so exactly _NbMaxElev cotisations are produced; in
                    ' individual mode that is 1. And evaluates both operands, which has no side
                    ' effect here.
                    If _NbMaxElev <> 0 And result.NbNewCotisation = _NbMaxElev Then Exit For


                    Dim hab As HistoBelterexEdit = ch.EditionsBelterex.GetLastEditionLivreBovin(_AnneeReference, False)
                    ' Three cases skip the cheptel before any cotisation is built: a missing
                    ' edition, which only shows a warning and lets the run continue; zero valid
                    ' bovines; and, when the type has a bovine limit, a count below
                    ' MinimumNombreBovins or above MaximumNombreBovins. Both bounds are inclusive.
                    ' For example, with a band of 10 to 50, editions with 8 or 51 bovines produce
                    ' nothing, while 10 and 50 are kept.
                    If hab Is Nothing Then
                        ' L'éditon de livre des bovins n'a pas été trouvée, c'est gênant mais on n'a pas notre mot à dire ... 
                        ' On ignore donc ce cheptel et on affiche une message d'avertissement uniquement.
                        UserMessage.MessageWarning("ATTENTION !",
                                                   "Impossible de récupérer la dernière édition de livre des bovins de la campagne {0} pour le cheptel {1}." & Environment.NewLine &
                                                   "L'extraction de ce cheptel est ignorée !",
                                                   _AnneeReference.Notation4Chiffres, ch.FormattedNumeroTiers)
                    ElseIf hab.NombreBovinsValide = 0 Then
                        ' RAS on n'a pas à créer de cotisations pour des cheptels sans aucun bovin ainsi déclaré ....
                    ElseIf _TypeCotisation.HasLimiteNombreBovins AndAlso
                      (hab.NombreBovinsValide < _TypeCotisation.MinimumNombreBovins OrElse hab.NombreBovinsValide > _TypeCotisation.MaximumNombreBovins) Then
                        ' Le nombre de bovins en cheptel ne répond pas aux critères de la nomenclature de la cotisation, 
                        ' On n'a pas à créer de cotisations pour des cheptels hors-barèmes ....
                    Else
                        ' These three loads feed CreateCotisation. That method accepts Nothing for
                        ' each of them and writes zero counts in that case instead of failing.
                        Dim statNotif As Statistiques.StatTypeNotif = Statistiques.StatTypeNotif.Load(ch, _AnneeReference)
                        Dim stockN98 As BoucleNaissBovinCollection = BoucleNaissBovinCollection.Load(ch, _AnneeReference.PremierJour, _AnneeReference.DernierJour)
                        Dim ubes As Lordaren.Elevage.Objets.Statistiques.CalculUbe = Lordaren.Elevage.Objets.Statistiques.CalculUbe.Load(ch, _AnneeReference)

                        ' The "LB" argument becomes the cotisation's ModeNombreBovins. The edition
                        ' itself supplies the bovine count, the page count and the edition date.
                        Dim cot As Cotisation = CreateCotisation(_TypeCotisation, ch, "LB", hab, statNotif, stockN98, ubes)

                        ' REM - 05/08/2019 - Valorisation de la quantité des articles pour cas particulier OC 2017
                        cot.RegenererArticles()
                        ' RegenererArticles has already run on the new cotisation, and
                        ' ArticlesTous is indexed by each type article's CodeModeDecompte. The
                        ' loop overwrites quantity and selection in the order of the type's
                        ' Articles collection.
                        For Each x As TypeCotisationArticle In _TypeCotisation.Articles
                            Dim art As CotisationArticle = cot.ArticlesTous(x.CodeModeDecompte)

                            ' Remisable tariffs take the prestation's automatic-debit discount
                            ' rate only when the invoice type is "P". GetTypeFacture itself only
                            ' returns "F" or "O".
                            If art.TarifArticle.Remisable AndAlso cot.TypeFacture = "P" Then art.TauxRemise = cot.Prestation.TauxRemisePrelAuto

                            ' Each counting-mode code picks where the quantity comes from and
                            ' which selection rule applies. A code not listed here shows a
                            ' critical message and jumps to ErrorExit, which discards every
                            ' cotisation already built in this run, including those from earlier
                            ' cheptels.
                            Select Case x.CodeModeDecompte
                                Case "LB"
                                    art.NombreElement = hab.NombreBovinsValide
                                    art.Selectionne = Not cipaOk
                                ' LBHC and LBCL are not selected for herds whose
                                ' CategorieCheptelBovin starts with "CPL", compared ordinally and
                                ' so case-sensitively, nor for herds with an active complement.
                                ' The non-short-circuit And evaluates both tests.
                                Case "LBHC"
                                    art.NombreElement = hab.NombreBovinsValide
                                    art.Selectionne = Not ch.CategorieCheptelBovin.StartsWith("CPL", StringComparison.Ordinal) And Not cipaOk
                                Case "LBCL"
                                    art.NombreElement = hab.NombreBovinsValide
                                    art.Selectionne = Not ch.CategorieCheptelBovin.StartsWith("CPL", StringComparison.Ordinal) And Not cipaOk
                                ' These per-head articles are billed on the valid bovine count and
                                ' always selected, although the optional-article rule below can
                                ' still turn them off.
                                Case "LBAS", "LBFD", "LBGD", "LBCS"
                                    art.NombreElement = hab.NombreBovinsValide
                                    art.Selectionne = True
                                ' Flat-rate codes take the type's QuantiteFixe instead of a herd
                                ' count and start selected.
                                Case "FIAS", "FIFD", "FIGD", "FICS", "FIED", "FIXE", "FIIP"
                                    art.NombreElement = x.QuantiteFixe
                                    art.Selectionne = True
                                Case "LBRE"
                                    art.NombreElement = hab.NombreBovinsValide
                                    ' Selected when the electronic share of movements reaches the
                                    ' type's percentage threshold, unless the complement is
                                    ' active. TauxMouvementElectronique is scaled by 100 for the
                                    ' comparison: a rate of 0.62 gives 62, which passes a
                                    ' threshold of 60 but not 65.
                                    art.Selectionne = cot.TauxMouvementElectronique * 100D >= _TypeCotisation.TauxMinRemiseNotifElectronique AndAlso Not cipaOk
                                Case "REBO"
                                    ' Billed on the cotisation's NombreRemboursementN98. A count
                                    ' of zero leaves the article unselected.
                                    art.NombreElement = cot.NombreRemboursementN98
                                    art.Selectionne = cot.NombreRemboursementN98 > 0D
                                Case "CVOB"
                                    ' Billed on the cotisation's total bovine UBE and selected
                                    ' only when that total is above zero.
                                    art.NombreElement = cot.UbeTotalBovins
                                    art.Selectionne = cot.UbeTotalBovins > 0
                                Case Else
                                    UserMessage.MessageCritical("Erreur  !", "Le mode de décompte <{0}> n'est pas géré pour la Cotisation Bovine basée sur le livre des bovins.", x.CodeModeDecompte)
                                    GoTo ErrorExit
                            End Select

                            ' This optional-article rule can only turn a selection off. An
                            ' optional article that is not active by default ends unselected
                            ' whatever the case above decided. Mandatory articles and default-on
                            ' optional articles keep the value set above.
                            If x.Facultatif AndAlso Not x.FacultatifActiveDefaut AndAlso art.Selectionne Then art.Selectionne = False

                        Next

                        ' The counter feeds both the cap check at the top of the loop and the
                        ' count reported by InternalExtraireCotisations.
                        result.NbNewCotisation += 1
                        cots.Add(cot)
                    End If
                End If

            Next ch
            ' Progress and status are cleared once the loop ends. The whole batch is then written
            ' in a single SaveToDatabase call, and the save is skipped when no cotisation was
            ' built.
            ParentProgressBarReset()
            ParentStatusClearInfo()

            If cots.Count > 0 Then
                ParentStatusSetInfo(FormIcons.Disquette, "Enregistrement des cotisations dans la base de donnée en cours ...")

                cots.SaveToDatabase()

                ParentStatusClearInfo()
            End If

            result.Cotisations = cots
            result.ErrorOccured = False
            Return result
' Reached only through GoTo from an unhandled counting mode. Saving happens after the loop, so
' nothing from this run has been written. The caller receives an empty collection with
' ErrorOccured True, and InternalExtraireCotisations turns that into a Nothing return after a
' critical message.
ErrorExit:
            result.Cotisations = CotisationCollection.NewInstance()
            result.ErrorOccured = True
            Return result
        End Function

        ''' <summary>
        ''' Builds an unsaved bovine Cotisation from the type, the cheptel and its livre des bovins
        ''' edition. The header and billing address come from the cheptel. The bovine count, page
        ''' count and edition date come from the edition, the movement counts from statNotif, the
        ''' N98 total from the boucle list and the UBE from the calculation. Every share, OC,
        ''' poultry and subscription flag is set explicitly, so the article pass starts from a known
        ''' state. typCotis, chep and livreBovin are mandatory.
        ''' </summary>
        Private Shared Function CreateCotisation(ByVal typCotis As TypeCotisation, ByVal chep As Cheptel, ByVal modeNombreBovins As String,
                                                 ByVal livreBovin As HistoBelterexEdit, ByVal statNotif As Statistiques.StatTypeNotif,
                                                 ByVal stockN98 As BoucleNaissBovinCollection, ByVal ube As Lordaren.Elevage.Objets.Statistiques.CalculUbe) As Cotisation

            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")
            If chep Is Nothing Then Throw New ArgumentNullException("chep")
            If livreBovin Is Nothing Then Throw New ArgumentNullException("livreBovin")

            Dim cot As New Cotisation(typCotis)
            ' The billing address is the cheptel's mailing address when the type asks for
            ' Courrier. Otherwise the cheptel object itself is used as the IAdresse, so its own
            ' address fields fill the invoice.
            Dim adresse As GallaTor.Objets.Core.IAdresse = If(typCotis.TypeAdresseFacturation = CotisTypeAdresseFact.Courrier, chep.AdresseCourrier, chep)

            With cot
                .TypeFacture = GetTypeFacture(typCotis)
                ' The value date is the current date and time, capped at the campaign's last day.
                ' A run after the campaign has closed dates the cotisation on that last day; a run
                ' during the campaign uses the current moment.
                .DateValeur = If(Date.Now <= typCotis.Campagne.DernierJour, Date.Now, typCotis.Campagne.DernierJour)
                .Organisme = typCotis.Organisme
                .CodeOrganismePrestation = typCotis.CodeOrganisme
                .NumeroTiers = chep.NumeroCheptel
                .AdherantNotificationElectronique = chep.EstAbonneNotifElec
                .Annee = typCotis.Campagne
                ' All share and discount flags start False, and none of them is switched on
                ' anywhere in this class.
                .AvecPartAsda = False
                .AvecPartAsdaVerte = False
                .AvecPartAsdaJaune = False
                .AvecPartAsdaVerteJaune = False
                .AvecPartCaisseSolidarite = False
                .AvecPartEde = False
                .AvecPartFdsea = False
                .AvecPartGds = False
                .AvecPartGdsAsdaRech = False
                .AvecPartFmse = False
                .AvecPartCaisseCoupDur = False
                .AvecRemise = False
                .AvecRemiseNotifElectronique = False

                .Categorie = chep.CategorieCheptelBovin
                .Commentaire = String.Empty
                .DateEditionLivreBovin = livreBovin.DateHeureEdition

                .FactureDestinataire1 = adresse.Destinataire1
                .FactureDestinataire2 = adresse.Destinataire2
                .FactureComplementAdresse = adresse.ComplementAdresse
                .FactureAdresseVoie = adresse.AdresseVoie
                .FactureDistributionSpeciale = adresse.DistributionSpeciale
                .FactureCodePostal = adresse.CodePostal
                .FactureCommune = adresse.Commune
                .FacturePays = adresse.Pays
                .FactureAnnule = False

                ' The edition's valid bovine count is converted to Decimal and, when the type asks
                ' for rounding, passed through Arrondi(0). Both the article pass and the band
                ' check in the extractor read NombreBovinsValide from the edition, not this stored
                ' value.
                .NombreBovins = If(typCotis.NombreBovinsArrondi, CDec(livreBovin.NombreBovinsValide).Arrondi(0), CDec(livreBovin.NombreBovinsValide))
                ' CByte raises an OverflowException for an edition with more than 255 pages, and
                ' nothing in this method catches it.
                .NombrePagesLivreBovins = CByte(livreBovin.NombrePages)
                .ModeNombreBovins = modeNombreBovins
                .AvecNombreBovins = True

                If statNotif Is Nothing Then
                    .NombreMouvementElectronique = 0
                    .NombreMouvementIgnore = 0
                    .NombreMouvementPapier = 0
                Else
                    .NombreMouvementElectronique = statNotif.NombreElectronique
                    .NombreMouvementIgnore = statNotif.NombreIgnore
                    .NombreMouvementPapier = statNotif.NombrePapier
                End If
                .AvecRemboursementN98 = False
                ' NombreTotalN98 is the number of N98 boucle entries loaded for the reference
                ' year, or 0 when the load returned Nothing. AvecRemboursementN98 still starts
                ' False.
                .NombreTotalN98 = If(stockN98 Is Nothing, 0, stockN98.Count)
                .AvecCieEquarrissage = False

                If ube Is Nothing Then
                    .UbeVache = 0D
                    .UbeAutreBovins = 0D
                Else
                    .UbeVache = ube.UbeVache
                    .UbeAutreBovins = ube.UbeAutresBovins
                End If
                .QuantiteRemise = 0D

                ' A sector number is stored only for CL members whose active UniteLaitiere and its
                ' Secteur both exist; otherwise the field is empty. AndAlso short-circuits, so a
                ' missing unit never leads to reading Secteur.
                .SecteurCL = If(chep.InfoCheptel.EstAdherantCL AndAlso chep.UniteLaitiereActive IsNot Nothing AndAlso chep.UniteLaitiereActive.Secteur IsNot Nothing,
                                chep.UniteLaitiereActive.Secteur.NumeroSecteur, String.Empty)
                .AvecAbonnementNotifElectronique = False
                .EstAbonneEstElevageBovin = False
                .EstAbonneSiteNeutreBovin = False
                .EstAbonneFtp = False
                .AvecAbonnementCpb = False

                ' This builder picks the GDS forfait by the literal organism code "GDS67", while
                ' the other bovine builders test Organisme.EstGds. In this path, any other
                ' organism code gets the standard bovine forfait.
                If typCotis.CodeOrganisme = "GDS67" Then
                    .AvecForfaitElevageBovin = False
                    .AvecForfaitElevageBovinGds = True
                Else
                    .AvecForfaitElevageBovin = True
                    .AvecForfaitElevageBovinGds = False
                End If
                ' The OC and poultry fields are zeroed because a livre-based cotisation covers
                ' bovines only.
                .AvecForfaitOC = False
                .AvecForfaitElevageGdsOC = False
                .AnneeRecensementOC = Nothing
                .OvinsLaitReproducteurs = 0D
                .OvinsViandeReproducteurs = 0D
                .OvinsLaitNesAnneePassee = 0D
                .OvinsViandeNesAnneePassee = 0D
                .OvinsEngraissesAnneePassee = 0D
                .CaprinsLaitReproducteurs = 0D
                .CaprinsViandeReproducteurs = 0D
                .CaprinsLaitNesAnneePassee = 0D
                .CaprinsViandeNesAnneePassee = 0D
                .CaprinsEngraissesAnneePassee = 0D
                .EstAbonneEstElevageOvin = False
                .EstAbonneSiteNeutreOvin = False
                .AvecDocumentCirculationOC = False
                .NombreDocumentCirculationOC = 0
                .AvecPartGdsOC = False
                .AvecPartFmseOC = False
                .AvecForfaitElevageVolaille = False
                .AvecCvoVolaille = False
                .AvecCaisseCoupDurVolaille = False
                .NombreCaisseCoupDurVolaille = 0D
            End With

            ' DeterminerPrelevementAuto runs after every field is set. The extractor then calls
            ' RegenererArticles on the returned object and applies its article rules.
            cot.DeterminerPrelevementAuto(False)
            Return cot
        End Function

        Public Property VerifGetNombreOk As Boolean
            Get
                Return _VerifGetNombreOk
            End Get
            Set(ByVal value As Boolean)
                _VerifGetNombreOk = value
            End Set
        End Property

        Public Property VerifGetNombreDifCalc As Boolean
            Get
                Return _VerifGetNombreDifCalc
            End Get
            Set(ByVal value As Boolean)
                _VerifGetNombreDifCalc = value
            End Set
        End Property


        Public Property VerifGetInactifDateJour As Boolean
            Get
                Return _VerifGetInactifDateJour
            End Get
            Set(ByVal value As Boolean)
                _VerifGetInactifDateJour = value
            End Set
        End Property

        ''' <summary>
        ''' Bovine extraction in which the herd size is the TBE003 value of the APCA quality
        ''' follow-up for the reference year. Before the cheptel loop it preloads two dictionaries
        ''' keyed by cheptel number, one for the follow-ups and one for the summed boucle counts.
        ''' Per cheptel, it then loads the notification statistics, active subscriptions, CPB
        ''' contracts and calves, UBE and ASDA status, builds a cotisation and sets its articles by
        ''' counting mode.
        ''' </summary>
        Private Function ExtractFromSuiviAPCA() As ResultatExtraction
            Dim cots As CotisationCollection = CotisationCollection.NewInstance()
            Dim result As ResultatExtraction

            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations en cours ...")

            ' Récupération de la liste des cheptels à incrire en cotisation
            Dim filtreChep As String = DetermineFiltreCheptel(_Cheptel, _DepartementSelect)
            Dim cheps As CotisationAnnuelleCollection = CotisationAnnuelleCollection.LoadBovin(_TypeCotisation, filtreChep, _AllowDoublon, _AnneeReference, _AdhHcp, _AdhCpl, _AdhCpv, _AdhCplv, AddressOf HandleBaseFormEvents)
            If cheps Is Nothing OrElse cheps.Count = 0 Then
                UserMessage.MessageWarning("Aucun suivi qualité trouvée !",
                                           "Aucun calcul de suivi qualité non traité n'a été trouvé pour l'année civile {0} dans le cadre cette cotisation !", _AnneeReference.Notation4Chiffres)
                result.Cotisations = CotisationCollection.NewInstance()
            End If

            Dim idx As Integer = 0
            ' As in the livre path, the bar counts every loaded row, including repeated and
            ' skipped cheptels.
            OnParentRequireProgressBarInitialize(New ProgressBarInitializeEventArgs(cheps.Count))

            ' Récupération de tous les suivis APCA sur la période de facturation pour déterminer ceux à facturer
            Dim mapAPCAs As New Dictionary(Of String, SuiviApca)
            ' The period key is the four-digit reference year followed by "12", so a year written
            ' YYYY gives the key "YYYY12". This is the same period named in the per-cheptel
            ' warning below.
            Dim suivis As SuiviApcaCollection = SuiviApcaCollection.Load(_AnneeReference.Notation4Chiffres & "12", "TBE003")
            For Each s As SuiviApca In suivis
                ' Only the first follow-up per cheptel number is kept and later ones are ignored,
                ' so the order of the loaded collection decides which value is billed.
                If Not mapAPCAs.ContainsKey(s.NumeroCheptel.Numero) Then mapAPCAs.Add(s.NumeroCheptel.Numero, s)
            Next s

            ' Récupération de tous - ou presque - les bilans de boucles conventionnels sur la période
            Dim mapBoucles As New Dictionary(Of String, DecompteBoucles)
            ' Conventional bilans: type "4" adds to NombreN98 and type "8" adds to NombreR2Conv. A
            ' row of any other type still creates an all-zero entry. For example, two type "4"
            ' rows of 3 and 2 boucles for one cheptel give NombreN98 = 5.
            For Each b As BilanBoucleBovin In BilanBoucleBovinCollection.LoadBilanConv(_AnneeReference.PremierJour, _AnneeReference.DernierJour, Nothing)
                Dim numChep As String = b.NumeroCheptel.Numero
                If Not mapBoucles.ContainsKey(numChep) Then mapBoucles.Add(numChep, New DecompteBoucles)
                If b.TypeBoucle = "4" Then
                    mapBoucles(numChep).NombreN98 += b.NombreBoucles
                ElseIf b.TypeBoucle = "8" Then
                    mapBoucles(numChep).NombreR2Conv += b.NombreBoucles
                End If
            Next b
            ' Electronic bilans are split by TypeElectronique. Type "4" goes to the N10 HDX or FDX
            ' counter and type "8" to the R2 HDX or FDX counter; any other TypeElectronique adds
            ' nothing. Both loops add into the same DecompteBoucles, so a cheptel with
            ' conventional and electronic rows ends with one combined entry.
            For Each b As BilanBoucleBovin In BilanBoucleBovinCollection.LoadBilanElec(_AnneeReference.PremierJour, _AnneeReference.DernierJour, Nothing)
                Dim numChep As String = b.NumeroCheptel.Numero
                If Not mapBoucles.ContainsKey(numChep) Then mapBoucles.Add(numChep, New DecompteBoucles)
                If b.TypeBoucle = "4" Then
                    If b.TypeElectronique = "HDX" Then mapBoucles(numChep).NombreN10Hdx += b.NombreBoucles
                    If b.TypeElectronique = "FDX" Then mapBoucles(numChep).NombreN10Fdx += b.NombreBoucles
                ElseIf b.TypeBoucle = "8" Then
                    If b.TypeElectronique = "HDX" Then mapBoucles(numChep).NombreR2Hdx += b.NombreBoucles
                    If b.TypeElectronique = "FDX" Then mapBoucles(numChep).NombreR2Fdx += b.NombreBoucles
                End If
            Next b

            ' Eviter de générer deux cotisations pour le même cheptel sur le même suivi qualité (cas surfacturation prix vaches Ht vs Bt).
            Dim cheptContrainte1 As New HashSet(Of IdentifiantCheptel)
            For Each ch As Cheptel In cheps
                idx += 1
                ParentStatusSetInfo(FormIcons.Processing, "Traitement du cheptel <{0}> en cours ...".ToFormat(ch.FormattedNumeroTiers))
                ParentProgressBarSetValue(idx)
                If cheptContrainte1.Contains(ch.NumeroCheptel) Then
                    Continue For
                Else
                    cheptContrainte1.Add(ch.NumeroCheptel)
                    ' Same cap rule as the livre path: the cap is tested after the number is
                    ' recorded and before anything is loaded for this cheptel.
                    If _NbMaxElev <> 0 And result.NbNewCotisation = _NbMaxElev Then Exit For

                    Dim sqTbe003 As SuiviApca
                    ' A loaded cheptel with no follow-up in the map gets a warning and is skipped.
                    ' The mixed extraction handles the same case differently and keeps the cheptel
                    ' for its OC part.
                    If mapAPCAs.ContainsKey(ch.NumeroCheptel.Numero) Then
                        sqTbe003 = mapAPCAs(ch.NumeroCheptel.Numero)
                    Else
                        ' On ne devrait pas en arriver là mais on sait jamais ...
                        UserMessage.MessageWarning("ATTENTION !",
                                                   "Impossible de récupérer le critère 'TBE003' du suivi qualité APCA pour la période '{0}12' pour le cheptel {1}." & Environment.NewLine &
                                                   "L'extraction de ce cheptel est ignorée !",
                                                   _AnneeReference.Notation4Chiffres, ch.FormattedNumeroTiers)

                        Continue For
                    End If

                    ' The cheptel is skipped without a warning when its TBE003 value is zero or
                    ' negative, or, when the type has a bovine limit, outside the inclusive
                    ' min/max band. The test uses the unrounded value, so 9.6 is rejected against
                    ' a minimum of 10 even if rounding would later bill it as 10.
                    If sqTbe003.Valeur <= 0 OrElse
                      (_TypeCotisation.HasLimiteNombreBovins AndAlso
                       (sqTbe003.Valeur < _TypeCotisation.MinimumNombreBovins OrElse
                        sqTbe003.Valeur > _TypeCotisation.MaximumNombreBovins)) Then
                        Continue For
                    End If

                    Dim statNotif As Statistiques.StatTypeNotif = Statistiques.StatTypeNotif.Load(ch, _AnneeReference)
                    ' The subscriptions are read as active on the last day of the reference year,
                    ' while the CPB contracts are read without a date. CreateCotisation throws
                    ' ArgumentNullException when either collection is Nothing, and it also reads
                    ' the calf count from vxCpb.
                    Dim notElecs As AboNotifElecCollection = AboNotifElecCollection.LoadActif(ch, _AnneeReference.DernierJour)
                    Dim contratCpbs As ContratCpbCollection = ContratCpbCollection.LoadActif(ch)
                    Dim vxCpb As BovinCollection = BovinCollection.LoadVeauxCBP(ch.NumeroCheptel, _AnneeReference)
                    Dim ubes As Lordaren.Elevage.Objets.Statistiques.CalculUbe = Lordaren.Elevage.Objets.Statistiques.CalculUbe.Load(ch, _AnneeReference)
                    ' ASDA status is read at today's date, not at the reference year, and it only
                    ' drives the SQAV, SQAJ and SQAX rules below.
                    Dim chepAsda As Gds.CheptelAsda = Gds.CheptelAsda.Load(ch, Date.Now.Date)

                    Dim decBoucles As DecompteBoucles = Nothing
                    ' decBoucles stays Nothing when the cheptel has no bilan of either kind;
                    ' CreateCotisation then sets every boucle counter to zero.
                    If mapBoucles.ContainsKey(ch.NumeroCheptel.Numero) Then decBoucles = mapBoucles(ch.NumeroCheptel.Numero)

                    Dim cot As Cotisation = CreateCotisation(_TypeCotisation, ch, "SQ", sqTbe003, statNotif, notElecs, contratCpbs, vxCpb, ubes, decBoucles)

                    ' REM - 05/08/2019 - Valorisation de la quantité des articles pour cas particulier OC 2017
                    cot.RegenererArticles()
                    For Each x As TypeCotisationArticle In _TypeCotisation.Articles
                        Dim art As CotisationArticle = cot.ArticlesTous(x.CodeModeDecompte)
                        If art.TarifArticle.Remisable AndAlso cot.TypeFacture = "P" Then art.TauxRemise = cot.Prestation.TauxRemisePrelAuto
                        ' nbBovs is recomputed for each article from the same follow-up value and
                        ' is rounded when the type asks for it. It is the quantity of every
                        ' SQ-family article.
                        Dim nbBovs As Decimal = sqTbe003.Valeur
                        If _TypeCotisation.NombreBovinsArrondi Then nbBovs = nbBovs.Arrondi(0)
                        Select Case x.CodeModeDecompte
                            Case "SQ"
                                art.NombreElement = nbBovs
                                art.Selectionne = True
                            Case "SQAS", "SQFD", "SQGD", "SQCS", "SQC2", "SQFM", "SQCD", "SQGA"
                                art.NombreElement = nbBovs
                                art.Selectionne = True
                            ' The three ASDA articles split herds by their colour flags. SQAV is
                            ' selected when there is no ASDA record or AsdaVerte is set; SQAJ only
                            ' for AsdaJaune without AsdaVerte; SQAX when both flags are set. A
                            ' herd with both flags therefore gets SQAV and SQAX, and a herd
                            ' without a record gets SQAV only.
                            Case "SQAV"
                                art.NombreElement = nbBovs
                                art.Selectionne = (chepAsda Is Nothing OrElse chepAsda.AsdaVerte)
                            Case "SQAJ"
                                art.NombreElement = nbBovs
                                art.Selectionne = (chepAsda IsNot Nothing AndAlso chepAsda.AsdaJaune AndAlso Not chepAsda.AsdaVerte)
                            Case "SQAX"
                                art.NombreElement = nbBovs
                                art.Selectionne = (chepAsda IsNot Nothing AndAlso chepAsda.AsdaVerte AndAlso chepAsda.AsdaJaune)
                            Case "FIAS", "FIFD", "FIGD", "FIED", "FIXE", "FIIP", "FIEB", "FIBG"
                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = True
                            Case "SQRE"
                                art.NombreElement = nbBovs
                                ' Same percentage threshold as the livre path, with
                                ' TauxMouvementElectronique scaled by 100. There is no complement
                                ' override here.
                                art.Selectionne = cot.TauxMouvementElectronique * 100D >= _TypeCotisation.TauxMinRemiseNotifElectronique
                            Case "CVOB"
                                art.NombreElement = cot.UbeTotalBovins
                                ' Per-UBE CVO is chosen only when the cotisation has
                                ' CieEquarrissage and the flat amount MontantCvoForfaitHT is below
                                ' the article's CvoTotal.HT. AvecForfaitCie is set to the
                                ' opposite. For example, a forfait of 50 against a per-UBE total
                                ' of 80 selects CVOB and clears the forfait flag, while 90 against
                                ' 80 leaves CVOB off and sets it.
                                art.Selectionne = (cot.AvecCieEquarrissage AndAlso cot.MontantCvoForfaitHT < art.CvoTotal.HT)
                                cot.AvecForfaitCie = Not art.Selectionne
                            Case "FIBF"
                                art.NombreElement = x.QuantiteFixe
                                ' FIBF can only be turned off here: without CieEquarrissage it is
                                ' unselected; otherwise it keeps the selection that
                                ' RegenererArticles gave it.
                                If Not cot.AvecCieEquarrissage Then art.Selectionne = False
                            Case "FIEL"
                                art.NombreElement = x.QuantiteFixe
                                ' FIEL and FICP follow the subscription flags set in
                                ' CreateCotisation: an electronic notification subscription for
                                ' bovines or FTP, and at least one active CPB contract.
                                art.Selectionne = cot.AvecAbonnementNotifElectronique
                            Case "FICP"
                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = cot.AvecAbonnementCpb
                            Case "BNAI"
                                ' Each boucle article is billed on its counter from the
                                ' cotisation. The selection tests are as written below: N10F
                                ' follows NombreBouclesN10, R2EH and R2EF follow
                                ' NombreBouclesR2Elec, and every other boucle code follows its own
                                ' counter being non-zero.
                                art.NombreElement = cot.NombreBouclesNaissanceBovins
                                art.Selectionne = (cot.NombreBouclesNaissanceBovins <> 0)
                            Case "BN98"
                                art.NombreElement = cot.NombreBouclesN98
                                art.Selectionne = (cot.NombreBouclesN98 <> 0)
                            Case "BN10"
                                art.NombreElement = cot.NombreBouclesN10
                                art.Selectionne = (cot.NombreBouclesN10 <> 0)
                            Case "N10H"
                                art.NombreElement = cot.NombreBouclesN10Hdx
                                art.Selectionne = (cot.NombreBouclesN10Hdx <> 0)
                            Case "N10F"
                                art.NombreElement = cot.NombreBouclesN10Fdx
                                art.Selectionne = (cot.NombreBouclesN10 <> 0)
                            Case "BREB"
                                art.NombreElement = cot.NombreBouclesR2
                                art.Selectionne = (cot.NombreBouclesR2 <> 0)
                            Case "BR2C"
                                art.NombreElement = cot.NombreBouclesR2Conv
                                art.Selectionne = (cot.NombreBouclesR2Conv <> 0)
                            Case "BR2E"
                                art.NombreElement = cot.NombreBouclesR2Elec
                                art.Selectionne = (cot.NombreBouclesR2Elec <> 0)
                            Case "R2EH"
                                art.NombreElement = cot.NombreBouclesR2Hdx
                                art.Selectionne = (cot.NombreBouclesR2Elec <> 0)
                            Case "R2EF"
                                art.NombreElement = cot.NombreBouclesR2Fdx
                                art.Selectionne = (cot.NombreBouclesR2Elec <> 0)
                            Case "SMVT"
                                art.NombreElement = cot.NombreMouvementPapier
                                ' Same formula as AvecFactMouvements in CreateCotisation. Paper
                                ' movements are billed when there are some and either no bovine
                                ' subscription date was found (Date.MinValue), or there were no
                                ' electronic movements and the subscription dates from before the
                                ' first day of the reference year. For example, 4 paper movements
                                ' and no subscription are selected; the same 4 with a subscription
                                ' starting after that day are not.
                                art.Selectionne = (cot.NombreMouvementPapier <> 0 And (cot.DateMinimumAboNotifBovin = Date.MinValue Or (cot.NombreMouvementElectronique = 0 AndAlso cot.DateMinimumAboNotifBovin < (cot.Annee - 1).PremierJour)))
                            Case "VXCP"
                                art.NombreElement = cot.NombreVeauxCPB
                                ' CPB calves are billed only when there are some and
                                ' AvecFactVeauxCPB is set, and that flag already requires an
                                ' active CPB contract.
                                art.Selectionne = (cot.NombreVeauxCPB <> 0 AndAlso cot.AvecFactVeauxCPB)
                            Case Else
                                UserMessage.MessageCritical("Erreur  !", "Le mode de décompte <{0}> n'est pas géré pour la Cotisation Bovine basée sur le suivi qualité APCA.", x.CodeModeDecompte)
                                GoTo ErrorExit
                        End Select

                        If x.Facultatif AndAlso Not x.FacultatifActiveDefaut AndAlso art.Selectionne Then art.Selectionne = False

                    Next

                    ' Only cotisations that passed every check are counted and added, so the final
                    ' count equals the number saved.
                    result.NbNewCotisation += 1
                    cots.Add(cot)
                End If
            Next ch
            ParentProgressBarReset()
            ParentStatusClearInfo()

            If cots.Count > 0 Then
                ParentStatusSetInfo(FormIcons.Disquette, "Enregistrement des cotisations dans la base de donnée en cours ...")

                cots.SaveToDatabase()

                ParentStatusClearInfo()
            End If

            result.Cotisations = cots
            result.ErrorOccured = False
            Return result
ErrorExit:
            result.Cotisations = CotisationCollection.NewInstance()
            result.ErrorOccured = True
            Return result
        End Function

        ''' <summary>
        ''' Builds an unsaved bovine cotisation from the APCA follow-up value instead of a livre
        ''' edition, so there is no edition date or page count. Subscription and CPB flags come from
        ''' the two collections, the boucle counters from decBoucles, and the boucle and movement
        ''' billing flags are derived from those counters. typCotis, chep, suivi, aboNotElec and
        ''' aboCpb must be non-null. vxCpb is also dereferenced.
        ''' </summary>
        Private Shared Function CreateCotisation(ByVal typCotis As TypeCotisation, ByVal chep As Cheptel,
                  ByVal modeNombreBovins As String, _
                  ByVal suivi As SuiviApca, ByVal statNotif As Statistiques.StatTypeNotif, _
                  ByVal aboNotElec As AboNotifElecCollection, ByVal aboCpb As ContratCpbCollection, _
                  ByVal vxCpb As BovinCollection, ByVal ube As Lordaren.Elevage.Objets.Statistiques.CalculUbe, _
                  ByVal decBoucles As DecompteBoucles) As Cotisation

            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")
            If chep Is Nothing Then Throw New ArgumentNullException("chep")
            If suivi Is Nothing Then Throw New ArgumentNullException("suivi")
            If aboNotElec Is Nothing Then Throw New ArgumentNullException("aboNotElec")
            If aboCpb Is Nothing Then Throw New ArgumentNullException("aboCpb")

            Dim cot As New Cotisation(typCotis)
            Dim adresse As GallaTor.Objets.Core.IAdresse = If(typCotis.TypeAdresseFacturation = CotisTypeAdresseFact.Courrier, chep.AdresseCourrier, chep)

            With cot
                .TypeFacture = GetTypeFacture(typCotis)
                .DateValeur = If(Date.Now <= typCotis.Campagne.DernierJour, Date.Now, typCotis.Campagne.DernierJour)
                .Organisme = typCotis.Organisme
                .CodeOrganismePrestation = typCotis.CodeOrganisme
                .NumeroTiers = chep.NumeroCheptel
                .AdherantNotificationElectronique = chep.EstAbonneNotifElec
                .Annee = typCotis.Campagne
                .AvecPartAsda = False
                .AvecPartAsdaVerte = False
                .AvecPartAsdaJaune = False
                .AvecPartAsdaVerteJaune = False
                .AvecPartCaisseSolidarite = False
                .AvecPartEde = False
                .AvecPartFdsea = False
                .AvecPartGds = False
                .AvecPartGdsAsdaRech = False
                .AvecPartFmse = False
                .AvecPartCaisseCoupDur = False
                .AvecRemise = False
                .AvecRemiseNotifElectronique = False

                .Categorie = chep.CategorieCheptelBovin
                .Commentaire = ""
                ' There is no livre edition in this mode, so the edition date is stored as
                ' Date.MinValue and the page count below as 0.
                .DateEditionLivreBovin = Date.MinValue

                .FactureDestinataire1 = adresse.Destinataire1
                .FactureDestinataire2 = adresse.Destinataire2
                .FactureComplementAdresse = adresse.ComplementAdresse
                .FactureAdresseVoie = adresse.AdresseVoie
                .FactureDistributionSpeciale = adresse.DistributionSpeciale
                .FactureCodePostal = adresse.CodePostal
                .FactureCommune = adresse.Commune
                .FacturePays = adresse.Pays
                .FactureAnnule = False

                .NombreBovins = If(typCotis.NombreBovinsArrondi, suivi.Valeur.Arrondi(0), suivi.Valeur)
                .NombrePagesLivreBovins = 0
                .ModeNombreBovins = modeNombreBovins
                .AvecNombreBovins = True

                If statNotif Is Nothing Then
                    .NombreMouvementElectronique = 0
                    .NombreMouvementIgnore = 0
                    .NombreMouvementPapier = 0
                Else
                    .NombreMouvementElectronique = statNotif.NombreElectronique
                    .NombreMouvementIgnore = statNotif.NombreIgnore
                    .NombreMouvementPapier = statNotif.NombrePapier
                End If
                .AvecRemboursementN98 = False
                .NombreTotalN98 = 0D
                ' AvecCieEquarrissage is True only when a UBE calculation exists and its cow plus
                ' other-bovine UBE is above zero. For example, 0 cow UBE and 1.2 other UBE turn it
                ' on. The CVOB and FIBF rules in ExtractFromSuiviAPCA depend on this flag.
                If ube Is Nothing Then
                    .UbeVache = 0D
                    .UbeAutreBovins = 0D
                    .AvecCieEquarrissage = False
                Else
                    .UbeVache = ube.UbeVache
                    .UbeAutreBovins = ube.UbeAutresBovins
                    .AvecCieEquarrissage = (ube.UbeVache + ube.UbeAutresBovins > 0D)
                End If
                .QuantiteRemise = 0D
                .SecteurCL = If(chep.InfoCheptel.EstAdherantCL AndAlso chep.UniteLaitiereActive IsNot Nothing AndAlso chep.UniteLaitiereActive.Secteur IsNot Nothing,
                                chep.UniteLaitiereActive.Secteur.NumeroSecteur, String.Empty)
                ' Electronic notification counts as subscribed when the herd is subscribed for
                ' bovines or by FTP. Or evaluates both operands.
                .AvecAbonnementNotifElectronique = aboNotElec.EstAbonneBovins Or aboNotElec.EstAbonneFtp
                .EstAbonneEstElevageBovin = aboNotElec.EstAbonneEstElevageBovin
                .EstAbonneSiteNeutreBovin = aboNotElec.EstAbonneSiteNeutreBovin
                .EstAbonneFtp = aboNotElec.EstAbonneFtp
                ' CPB counts as subscribed when at least one active contract exists.
                ' NombreVeauxCPB holds the raw calf count, while billing of calves needs both a
                ' contract and at least one calf.
                .AvecAbonnementCpb = (aboCpb.Count > 0)
                .NombreVeauxCPB = CShort(vxCpb.Count)
                .AvecFactVeauxCPB = (.AvecAbonnementCpb And vxCpb.Count <> 0)
                ' Here the GDS forfait is chosen by Organisme.EstGds rather than by an organism
                ' code.
                If typCotis.Organisme.EstGds Then
                    .AvecForfaitElevageBovin = False
                    .AvecForfaitElevageBovinGds = True
                Else
                    .AvecForfaitElevageBovin = True
                    .AvecForfaitElevageBovinGds = False
                End If
                ' Without boucle data all six counters are zero. Otherwise each summed counter is
                ' narrowed with CShort, which raises an OverflowException for a total above 32767;
                ' nothing in this method catches it.
                If decBoucles Is Nothing Then
                    .NombreBouclesN98 = 0
                    .NombreBouclesN10Hdx = 0
                    .NombreBouclesN10Fdx = 0
                    .NombreBouclesR2Conv = 0
                    .NombreBouclesR2Hdx = 0
                    .NombreBouclesR2Fdx = 0
                Else
                    .NombreBouclesN98 = CShort(decBoucles.NombreN98)
                    .NombreBouclesN10Hdx = CShort(decBoucles.NombreN10Hdx)
                    .NombreBouclesN10Fdx = CShort(decBoucles.NombreN10Fdx)
                    .NombreBouclesR2Conv = CShort(decBoucles.NombreR2Conv)
                    .NombreBouclesR2Hdx = CShort(decBoucles.NombreR2Hdx)
                    .NombreBouclesR2Fdx = CShort(decBoucles.NombreR2Fdx)
                End If
                ' Each boucle billing flag needs a non-zero counter and the type's matching
                ' enablement flag. These lines read counters back from the cotisation, including
                ' NombreBouclesNaissanceBovins, NombreBouclesN10, NombreBouclesR2 and
                ' NombreBouclesR2Elec, which are not assigned here, so they must stay after the
                ' six counter assignments.
                .AvecFactBouclesNaissanceBovins = (.NombreBouclesNaissanceBovins <> 0 And typCotis.AvecFactBouclesNaisBovin)
                .AvecFactBouclesN98 = (.NombreBouclesN98 <> 0 And typCotis.AvecFactBouclesN98)
                .AvecFactBouclesN10 = (.NombreBouclesN10 <> 0 And typCotis.AvecFactBouclesN10)
                .AvecFactBouclesR2 = (.NombreBouclesR2 <> 0 And typCotis.AvecFactBouclesR2)
                .AvecFactBouclesR2Elec = (.NombreBouclesR2Elec <> 0 And typCotis.AvecFactBouclesR2Elec)
                .AvecFactBouclesR2Conv = (.NombreBouclesR2Conv <> 0 And typCotis.AvecFactBouclesR2Conv)

                ' The earliest active bovine notification subscription is looked up from the
                ' campaign's first day. The next line treats Date.MinValue, meaning none found, as
                ' a reason to bill paper movements.
                .DateMinimumAboNotifBovin = AboNotifElecCollection.DateMinimumActifBovin(chep, .Annee.PremierJour)
                .AvecFactMouvements = (.NombreMouvementPapier <> 0 And (.DateMinimumAboNotifBovin = Date.MinValue Or (.NombreMouvementElectronique = 0 AndAlso .DateMinimumAboNotifBovin < (.Annee - 1).PremierJour)))

                .AvecForfaitOC = False
                .AvecForfaitElevageGdsOC = False
                .AnneeRecensementOC = Nothing
                .OvinsLaitReproducteurs = 0D
                .OvinsViandeReproducteurs = 0D
                .OvinsLaitNesAnneePassee = 0D
                .OvinsViandeNesAnneePassee = 0D
                .OvinsEngraissesAnneePassee = 0D
                .CaprinsLaitReproducteurs = 0D
                .CaprinsViandeReproducteurs = 0D
                .CaprinsLaitNesAnneePassee = 0D
                .CaprinsViandeNesAnneePassee = 0D
                .CaprinsEngraissesAnneePassee = 0D
                .EstAbonneEstElevageOvin = False
                .EstAbonneSiteNeutreOvin = False
                .AvecDocumentCirculationOC = False
                .NombreDocumentCirculationOC = 0
                .AvecPartGdsOC = False
                .AvecPartFmseOC = False

                .AvecForfaitElevageVolaille = False
                .AvecCvoVolaille = False
                .AvecCaisseCoupDurVolaille = False
                .NombreCaisseCoupDurVolaille = 0D
            End With

            cot.DeterminerPrelevementAuto(False)
            Return cot
        End Function

        ''' <summary>
        ''' Mixed extraction of bovines plus ovines/caprines. It loads cheptels with LoadMixte and
        ''' preloads APCA follow-ups and boucle counts as the APCA path does. For each distinct
        ''' cheptel it gathers bovine data only when a follow-up exists, and always gathers OC data:
        ''' subscriptions, the latest recensement and the circulation documents of the year before
        ''' the campaign. A cheptel without a follow-up is still built with its bovine part zeroed.
        ''' An empty cheptel list or an empty follow-up set ends the method at once with an empty,
        ''' non-error result.
        ''' </summary>
        Private Function ExtractFromSuiviApcaAndDernierRecensementOC() As ResultatExtraction
            Dim cots As CotisationCollection = CotisationCollection.NewInstance()
            Dim result As ResultatExtraction

            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations en cours ...")

            ' Récupération de la liste des cheptels à incrire en cotisation
            Dim filtreChep As String = DetermineFiltreCheptel(_Cheptel, _DepartementSelect)
            Dim cheps As CotisationAnnuelleCollection = CotisationAnnuelleCollection.LoadMixte(_TypeCotisation, filtreChep, _AllowDoublon, _AnneeReference, _AdhHcp, _AdhCpl, _AdhCpv, _AdhCplv, AddressOf HandleBaseFormEvents)
            If cheps Is Nothing OrElse cheps.Count = 0 Then
                UserMessage.MessageWarning("Aucune cheptel trouvé !", _
                 "Aucun autre cheptel à générer en cotisation mixte n'a été trouvé pour l'année civile {0} dans le cadre cette cotisation !", _
                  _AnneeReference.Notation4Chiffres)
                result.Cotisations = CotisationCollection.NewInstance()
                Return result
            End If

            Dim idx As Integer = 0
            OnParentRequireProgressBarInitialize(New ProgressBarInitializeEventArgs(cheps.Count))

            ' Récupération de tous les suivis APCA sur la période de facturation pour déterminer ceux à facturer
            Dim mapAPCAs As New Dictionary(Of String, SuiviApca)
            Dim suivis As SuiviApcaCollection = SuiviApcaCollection.Load(_AnneeReference.Notation4Chiffres & "12", "TBE003")
            ' An empty follow-up set stops the whole mixed run, even for cheptels that would only
            ' be billed for their OC part. InternalExtraireCotisations then reports zero new
            ' cotisations.
            If suivis.Count = 0 Then
                UserMessage.MessageWarning("Aucun suivi qualité trouvé !", _
                 "Aucun suivi qualité APCA n'a été trouvé pour l'année civile {0} dans le cadre cette cotisation !", _
                  _AnneeReference.Notation4Chiffres)
                result.Cotisations = CotisationCollection.NewInstance()
                Return result
            End If
            For Each s As SuiviApca In suivis
                If Not mapAPCAs.ContainsKey(s.NumeroCheptel.Numero) Then mapAPCAs.Add(s.NumeroCheptel.Numero, s)
            Next s

            ' Récupération de tous - ou presque - les bilans de boucles conventionnels sur la période
            Dim mapBoucles As New Dictionary(Of String, DecompteBoucles)
            For Each b As BilanBoucleBovin In BilanBoucleBovinCollection.LoadBilanConv(_AnneeReference.PremierJour, _AnneeReference.DernierJour, Nothing)
                Dim numChep As String = b.NumeroCheptel.Numero
                If Not mapBoucles.ContainsKey(numChep) Then mapBoucles.Add(numChep, New DecompteBoucles)
                If b.TypeBoucle = "4" Then
                    mapBoucles(numChep).NombreN98 += b.NombreBoucles
                ElseIf b.TypeBoucle = "8" Then
                    mapBoucles(numChep).NombreR2Conv += b.NombreBoucles
                End If
            Next b
            For Each b As BilanBoucleBovin In BilanBoucleBovinCollection.LoadBilanElec(_AnneeReference.PremierJour, _AnneeReference.DernierJour, Nothing)
                Dim numChep As String = b.NumeroCheptel.Numero
                If Not mapBoucles.ContainsKey(numChep) Then mapBoucles.Add(numChep, New DecompteBoucles)
                If b.TypeBoucle = "4" Then
                    If b.TypeElectronique = "HDX" Then mapBoucles(numChep).NombreN10Hdx += b.NombreBoucles
                    If b.TypeElectronique = "FDX" Then mapBoucles(numChep).NombreN10Fdx += b.NombreBoucles
                ElseIf b.TypeBoucle = "8" Then
                    If b.TypeElectronique = "HDX" Then mapBoucles(numChep).NombreR2Hdx += b.NombreBoucles
                    If b.TypeElectronique = "FDX" Then mapBoucles(numChep).NombreR2Fdx += b.NombreBoucles
                End If
            Next b

            ' Eviter de générer deux cotisations pour le même cheptel sur le même suivi qualité (cas surfacturation prix vaches Ht vs Bt).
            Dim cheptContrainte1 As New HashSet(Of IdentifiantCheptel)

            For Each ch As Cheptel In cheps
                idx += 1
                ParentStatusSetInfo(FormIcons.Processing, "Traitement du cheptel <{0}> en cours ...".ToFormat(ch.FormattedNumeroTiers))
                ParentProgressBarSetValue(idx)

                If cheptContrainte1.Contains(ch.NumeroCheptel) Then
                    Continue For
                Else
                    cheptContrainte1.Add(ch.NumeroCheptel)

                    If _NbMaxElev <> 0 And result.NbNewCotisation = _NbMaxElev Then Exit For

                    ' All bovine inputs start as Nothing and are loaded only when the cheptel has
                    ' a follow-up value that passes the band check. A follow-up that fails the
                    ' check skips the whole cheptel, OC part included.
                    Dim sqTbe003 As SuiviApca = Nothing
                    Dim statNotif As Statistiques.StatTypeNotif = Nothing
                    Dim notElecs As AboNotifElecCollection = Nothing
                    Dim contratCpbs As ContratCpbCollection = Nothing
                    Dim vxCpb As BovinCollection = Nothing
                    Dim ubes As Lordaren.Elevage.Objets.Statistiques.CalculUbe = Nothing
                    Dim chepAsda As Gds.CheptelAsda = Nothing
                    Dim decBoucles As DecompteBoucles = Nothing

                    If mapAPCAs.TryGetValue(ch.NumeroCheptel.Numero, sqTbe003) Then
                        If sqTbe003.Valeur <= 0 OrElse
                          (_TypeCotisation.HasLimiteNombreBovins AndAlso
                           (sqTbe003.Valeur < _TypeCotisation.MinimumNombreBovins OrElse
                            sqTbe003.Valeur > _TypeCotisation.MaximumNombreBovins)) Then
                            Continue For
                        End If
                        statNotif = Statistiques.StatTypeNotif.Load(ch, _AnneeReference)
                        notElecs = AboNotifElecCollection.LoadActif(ch, _AnneeReference.DernierJour)
                        contratCpbs = ContratCpbCollection.LoadActif(ch)
                        vxCpb = BovinCollection.LoadVeauxCBP(ch.NumeroCheptel, _AnneeReference)
                        ubes = Lordaren.Elevage.Objets.Statistiques.CalculUbe.Load(ch, _AnneeReference)
                        chepAsda = Gds.CheptelAsda.Load(ch, Date.Now.Date)
                        If mapBoucles.ContainsKey(ch.NumeroCheptel.Numero) Then decBoucles = mapBoucles(ch.NumeroCheptel.Numero)
                    End If

                    '  MESURES SPECIALES CET COOP
                    Dim aboNotifElec As AboNotifElecCollection = Nothing
                    Dim recens As RecensementOC = Nothing
                    Dim docCirc As DocumentCircOCCollection = Nothing

                    ' These subscriptions feed the OC part of CreateCotisation. notElecs, loaded
                    ' in the bovine branch, feeds the bovine part, and the OC part later
                    ' overwrites the shared subscription fields.
                    aboNotifElec = AboNotifElecCollection.LoadActif(ch, _AnneeReference.DernierJour)

                    Dim org As Lordaren.InterServices.Objets.Organisme = _TypeCotisation.Organisme
                    ' For an EDE organism the recensement lookup is bounded by the campaign minus
                    ' one; any other organism, or a Nothing organism, gets LoadMaxAnnee without a
                    ' year bound.
                    If org IsNot Nothing AndAlso org.EstEde Then
                        'Campagne - 1 car on prend la date de recensement de l'année précédente
                        recens = RecensementOC.LoadMaxAnnee(ch, _TypeCotisation.Campagne - 1)

                    Else
                        recens = RecensementOC.LoadMaxAnnee(ch)
                    End If

                    ' Circulation documents cover the whole year before the campaign, with the "P"
                    ' argument as passed. A Nothing result is replaced by an empty collection
                    ' because CreateCotisation throws on a Nothing docCirc whenever the cheptel
                    ' qualifies for OC.
                    Dim anneeDoc As GallaTor.Objets.References.Annee = _TypeCotisation.Campagne - 1

                    docCirc = DocumentCircOCCollection.Load(ch, anneeDoc.PremierJour, anneeDoc.DernierJour, "P")
                    ' REM - 21/02/2014 - PATCH Lordaren67 ! 
                    If docCirc Is Nothing Then docCirc = DocumentCircOCCollection.NewInstance()


                    ' The mixed overload takes no mode string; it writes "SQ" itself when a
                    ' follow-up is present.
                    Dim cot As Cotisation = CreateCotisation(_TypeCotisation, ch,
                                                              sqTbe003, statNotif, notElecs, contratCpbs, vxCpb, ubes, decBoucles,
                                                              recens, aboNotifElec, docCirc)
                    If cot Is Nothing Then

                        ' Elle peut être nulle en cas de modification de l'effectif cheptel on est trop récent ....
                        Continue For
                    End If
                    ' REM - 05/08/2019 - Valorisation de la quantité des articles pour cas particulier OC 2017
                    cot.RegenererArticles()
                    For Each x As TypeCotisationArticle In _TypeCotisation.Articles
                        Dim art As CotisationArticle = cot.ArticlesTous(x.CodeModeDecompte)
                        ' The automatic-debit discount goes to each sub-article when the article
                        ' has them, and otherwise to the article itself, under the same "P"
                        ' invoice-type condition.
                        If art.HasSousArticles Then
                            For Each c As CotisationArticle In art.SousArticles
                                If c.TarifArticle.Remisable AndAlso cot.TypeFacture = "P" Then c.TauxRemise = cot.Prestation.TauxRemisePrelAuto
                            Next
                        Else
                            If art.TarifArticle.Remisable AndAlso cot.TypeFacture = "P" Then art.TauxRemise = cot.Prestation.TauxRemisePrelAuto
                        End If

                        ' nbBovs stays 0 for a cheptel without a follow-up, so every SQ-family
                        ' article is then billed at quantity 0 while still being selected by the
                        ' rules below.
                        Dim nbBovs As Decimal = 0D
                        If sqTbe003 IsNot Nothing Then nbBovs = sqTbe003.Valeur
                        If _TypeCotisation.NombreBovinsArrondi Then nbBovs = nbBovs.Arrondi(0)

                        Select Case x.CodeModeDecompte
                            ' Mode Bovine orientation APCA
                            Case "SQ"
                                art.NombreElement = nbBovs
                                art.Selectionne = True
                            Case "SQAS", "SQFD", "SQGD", "SQCS", "SQC2", "SQFM", "SQCD", "SQGA"

                                art.NombreElement = nbBovs
                                art.Selectionne = True
                            Case "SQAV"
                                art.NombreElement = nbBovs
                                art.Selectionne = (chepAsda Is Nothing OrElse chepAsda.AsdaVerte)
                            Case "SQAJ"
                                art.NombreElement = nbBovs
                                art.Selectionne = (chepAsda IsNot Nothing AndAlso chepAsda.AsdaJaune AndAlso Not chepAsda.AsdaVerte)
                            Case "SQAX"
                                art.NombreElement = nbBovs
                                art.Selectionne = (chepAsda IsNot Nothing AndAlso chepAsda.AsdaVerte AndAlso chepAsda.AsdaJaune)
                            ' In the mixed path, flat bovine rates follow AvecForfaitElevageBovin.
                            ' CreateCotisation sets that flag False for GDS organisms and for
                            ' cheptels without a follow-up.
                            Case "FIAS", "FIFD", "FIGD", "FIED", "FIXE", "FIIP", "FIEB", "FIBG"
                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = cot.AvecForfaitElevageBovin
                            Case "SQRE"
                                art.NombreElement = nbBovs
                                art.Selectionne = cot.TauxMouvementElectronique * 100D >= _TypeCotisation.TauxMinRemiseNotifElectronique
                            Case "CVOB"

                                art.NombreElement = cot.UbeTotalBovins
                                ' Same rule as the APCA path, except that the compared amount is
                                ' SimulationCvoHT rather than MontantCvoForfaitHT.
                                art.Selectionne = (cot.AvecCieEquarrissage AndAlso cot.SimulationCvoHT < art.CvoTotal.HT)
                                cot.AvecForfaitCie = Not art.Selectionne
                            Case "FIBF"
                                art.NombreElement = x.QuantiteFixe
                                If Not cot.AvecCieEquarrissage Then art.Selectionne = False
                            Case "FIEL"
                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = cot.AvecAbonnementNotifElectronique
                            Case "FICP"
                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = cot.AvecAbonnementCpb
                            Case "BNAI"
                                art.NombreElement = cot.NombreBouclesNaissanceBovins
                                art.Selectionne = (cot.NombreBouclesNaissanceBovins <> 0)
                            Case "BN98"
                                art.NombreElement = cot.NombreBouclesN98
                                art.Selectionne = (cot.NombreBouclesN98 <> 0)
                            Case "BN10"
                                art.NombreElement = cot.NombreBouclesN10
                                art.Selectionne = (cot.NombreBouclesN10 <> 0)
                            Case "N10H"
                                art.NombreElement = cot.NombreBouclesN10Hdx
                                art.Selectionne = (cot.NombreBouclesN10Hdx <> 0)
                            Case "N10F"
                                art.NombreElement = cot.NombreBouclesN10Fdx
                                art.Selectionne = (cot.NombreBouclesN10 <> 0)
                            Case "BREB"
                                art.NombreElement = cot.NombreBouclesR2
                                art.Selectionne = (cot.NombreBouclesR2 <> 0)
                            Case "BR2C"
                                art.NombreElement = cot.NombreBouclesR2Conv
                                art.Selectionne = (cot.NombreBouclesR2Conv <> 0)
                            Case "BR2E"
                                art.NombreElement = cot.NombreBouclesR2Elec
                                art.Selectionne = (cot.NombreBouclesR2Elec <> 0)
                            Case "R2EH"
                                art.NombreElement = cot.NombreBouclesR2Hdx
                                art.Selectionne = (cot.NombreBouclesR2Elec <> 0)
                            Case "R2EF"
                                art.NombreElement = cot.NombreBouclesR2Fdx
                                art.Selectionne = (cot.NombreBouclesR2Elec <> 0)
                            Case "SMVT"
                                art.NombreElement = cot.NombreMouvementPapier
                                art.Selectionne = (cot.NombreMouvementPapier <> 0 And (cot.DateMinimumAboNotifBovin = Date.MinValue Or (cot.NombreMouvementElectronique = 0 AndAlso cot.DateMinimumAboNotifBovin < (cot.Annee - 1).PremierJour)))
                            Case "VXCP"
                                art.NombreElement = cot.NombreVeauxCPB
                                art.Selectionne = (cot.NombreVeauxCPB <> 0 AndAlso cot.AvecFactVeauxCPB)
                            ' AvecForfaitOC was set by CreateCotisation: it is True only for a
                            ' non-GDS organism when IsValidForOC accepts the cheptel.
                            Case "FIOC"

                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = cot.AvecForfaitOC

                            Case "FIRT"

                                ' FIRT forces CieEquarrissage on and is selected only when the
                                ' ovine plus caprine UBE total is exactly 0, so a herd with any
                                ' such UBE does not get it.
                                cot.AvecCieEquarrissage = True
                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = cot.UbeTotalOvins + cot.UbeTotalCaprins = 0D

                                ' REM - 18/11/2014 - recalcul pour le bilan ..
                            Case "CVOO"

                                cot.AvecCieEquarrissage = True
                                ' For campaigns up to the threshold in the test, the article is
                                ' selected on any ovine UBE and AvecForfaitCie is left alone. For
                                ' later campaigns a simulated forfait also blocks it, and
                                ' AvecForfaitCie is set to the opposite of the selection.
                                If cot.Campagne <= 2014 Then
                                    art.NombreElement = cot.UbeTotalOvins
                                    art.Selectionne = (cot.UbeTotalOvins > 0)
                                Else
                                    art.NombreElement = cot.UbeTotalOvins
                                    ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                    ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                    art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeTotalOvins > 0D)
                                    ' REM - 18/11/2014 - on indique au départ que l'article OC a été activé en totalité et on l'annule dans l'alimentation des articles 
                                    cot.AvecForfaitCie = Not art.Selectionne
                                End If


                                ' REM - 17/08/2013 - Correction mauvais article lors extraction.
                            Case "CIOR"

                                cot.AvecCieEquarrissage = True
                                art.NombreElement = cot.UbeOvinsReproducteurs
                                ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeOvinsReproducteurs > 0D)

                                ' CVOB, CIOR, CIOE, CICR, CICE and the later-campaign CVOO and
                                ' CVOC each overwrite AvecForfaitCie with the opposite of their
                                ' own selection. The value left by the last of them in the type's
                                ' article order is the one FIOF and CIMF read. For example, CIOR
                                ' selected (flag False) followed by CICE unselected (flag True)
                                ' makes a later FIOF selected.
                                cot.AvecForfaitCie = Not art.Selectionne


                            Case "CIOE" ' REM - 31/07/2013

                                cot.AvecCieEquarrissage = True
                                art.NombreElement = cot.UbeOvinsEngraissement
                                ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeOvinsEngraissement > 0D)

                                cot.AvecForfaitCie = Not art.Selectionne
                            Case "CVOC"

                                cot.AvecCieEquarrissage = True
                                If cot.Campagne <= 2014 Then
                                    art.NombreElement = cot.UbeTotalCaprins
                                    art.Selectionne = (cot.UbeTotalCaprins > 0)
                                Else
                                    art.NombreElement = cot.UbeTotalCaprins
                                    ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                    ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                    art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeTotalCaprins > 0D)
                                    cot.AvecForfaitCie = Not art.Selectionne
                                End If

                                ' REM - 17/09/2013 - Remise en cause suppression.
                            Case "CICR"
                                cot.AvecCieEquarrissage = True
                                art.NombreElement = cot.UbeCaprinsReproducteurs
                                ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeCaprinsReproducteurs > 0D)
                                cot.AvecForfaitCie = Not art.Selectionne

                            Case "CICE"
                                cot.AvecCieEquarrissage = True
                                art.NombreElement = cot.UbeCaprinsEngraissement
                                ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeCaprinsEngraissement > 0D)

                                cot.AvecForfaitCie = Not art.Selectionne

                            ' FIOF and CIMF are selected from AvecForfaitCie as it stands at this
                            ' point of the loop. Moving them before or after the per-UBE articles
                            ' in the type's article list can change the result.
                            Case "FIOF"
                                cot.AvecCieEquarrissage = True
                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = cot.AvecForfaitCie

                            Case "CIMF"
                                cot.AvecCieEquarrissage = True

                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = cot.AvecForfaitCie

                            ' Circulation documents are billed per document and selected when at
                            ' least one was found; the count is 0 for campaigns below the
                            ' threshold in CreateCotisation.
                            Case "DOOC"
                                art.NombreElement = cot.NombreDocumentCirculationOC
                                art.Selectionne = (cot.NombreDocumentCirculationOC > 0)

                            Case "FIOG"
                                art.NombreElement = x.QuantiteFixe
                                art.Selectionne = True


                            ' OCGD and OCFM are billed on the recensement's total reproducers and
                            ' selected only when that total is above zero.
                            Case "OCGD", "OCFM"
                                art.NombreElement = cot.TotalReproducteurs
                                art.Selectionne = (cot.TotalReproducteurs > 0D)

                            Case Else
                                UserMessage.MessageCritical("Erreur  !", "Le mode de décompte <{0}> n'est pas géré pour la Cotisation Bovine basée sur le suivi qualité APCA.", x.CodeModeDecompte)
                                GoTo ErrorExit


                        End Select


                        If x.Facultatif AndAlso Not x.FacultatifActiveDefaut AndAlso art.Selectionne Then art.Selectionne = False
                    Next

                    ' A mixed cheptel counts once even when only its OC part or only its bovine
                    ' part produced selected articles.
                    result.NbNewCotisation += 1
                    cots.Add(cot)
                End If
            Next ch
            ParentProgressBarReset()
            ParentStatusClearInfo()

            If cots.Count > 0 Then
                ParentStatusSetInfo(FormIcons.Disquette, "Enregistrement des cotisations dans la base de donnée en cours ...")

                cots.SaveToDatabase()

                ParentStatusClearInfo()
            End If

            result.Cotisations = cots
            result.ErrorOccured = False
            Return result
ErrorExit:
            result.Cotisations = CotisationCollection.NewInstance()
            result.ErrorOccured = True
            Return result
        End Function

        ''' <summary>
        ''' Builds a mixed cotisation in three independent parts. The bovine part is filled only
        ''' when suivi is present, and its inputs then become mandatory. The OC part is filled only
        ''' when IsValidForOC accepts the cheptel at the type's search date, and aboNotElecOC and
        ''' docCirc then become mandatory. A closing block overrides the CIE flags from the type's
        ''' articles. Only typCotis and chep are checked in every case.
        ''' </summary>
        Private Shared Function CreateCotisation(ByVal typCotis As TypeCotisation, ByVal chep As Cheptel, _
                                                 ByVal suivi As SuiviApca, ByVal statNotif As Statistiques.StatTypeNotif, _
                           ByVal aboNotElecBov As AboNotifElecCollection, ByVal aboCpb As ContratCpbCollection, _
                           ByVal vxCpb As BovinCollection, ByVal ube As Lordaren.Elevage.Objets.Statistiques.CalculUbe, _
                           ByVal decBoucles As DecompteBoucles, _
                           ByVal recens As RecensementOC, ByVal aboNotElecOC As AboNotifElecCollection, ByVal docCirc As DocumentCircOCCollection) As Cotisation

            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")
            If chep Is Nothing Then Throw New ArgumentNullException("chep")

            Dim cot As New Cotisation(typCotis)
            Dim adresse As GallaTor.Objets.Core.IAdresse = If(typCotis.TypeAdresseFacturation = CotisTypeAdresseFact.Courrier, chep.AdresseCourrier, chep)

            With cot
                .TypeFacture = GetTypeFacture(typCotis)
                .DateValeur = If(Date.Now <= typCotis.Campagne.DernierJour, Date.Now, typCotis.Campagne.DernierJour)
                .Organisme = typCotis.Organisme
                .CodeOrganismePrestation = typCotis.CodeOrganisme
                .NumeroTiers = chep.NumeroCheptel
                .AdherantNotificationElectronique = chep.EstAbonneNotifElec
                .Annee = typCotis.Campagne
                .AvecPartAsda = False
                .AvecPartAsdaVerte = False
                .AvecPartAsdaJaune = False
                .AvecPartAsdaVerteJaune = False
                .AvecPartCaisseSolidarite = False
                .AvecPartEde = False
                .AvecPartFdsea = False
                .AvecPartGds = False
                .AvecPartGdsAsdaRech = False
                .AvecPartFmse = False
                .AvecPartCaisseCoupDur = False
                .AvecRemise = False
                .AvecRemiseNotifElectronique = False

                .Categorie = chep.CategorieCheptelBovin
                .Commentaire = ""
                .DateEditionLivreBovin = Date.MinValue

                .FactureDestinataire1 = adresse.Destinataire1
                .FactureDestinataire2 = adresse.Destinataire2
                .FactureComplementAdresse = adresse.ComplementAdresse
                .FactureAdresseVoie = adresse.AdresseVoie
                .FactureDistributionSpeciale = adresse.DistributionSpeciale
                .FactureCodePostal = adresse.CodePostal
                .FactureCommune = adresse.Commune
                .FacturePays = adresse.Pays
                .FactureAnnule = False

                ' The subscription and contract collections are checked only inside this branch,
                ' because the extractor loads them only when a follow-up exists.
                If suivi IsNot Nothing Then
                    If aboNotElecBov Is Nothing Then Throw New ArgumentNullException("aboNotElecBov")
                    If aboCpb Is Nothing Then Throw New ArgumentNullException("aboCpb")

                    .NombreBovins = If(typCotis.NombreBovinsArrondi, suivi.Valeur.Arrondi(0), suivi.Valeur)
                    .NombrePagesLivreBovins = 0
                    .ModeNombreBovins = "SQ"
                    .AvecNombreBovins = True

                    If statNotif Is Nothing Then
                        .NombreMouvementElectronique = 0
                        .NombreMouvementIgnore = 0
                        .NombreMouvementPapier = 0
                    Else
                        .NombreMouvementElectronique = statNotif.NombreElectronique
                        .NombreMouvementIgnore = statNotif.NombreIgnore
                        .NombreMouvementPapier = statNotif.NombrePapier
                    End If
                    .AvecRemboursementN98 = False
                    .NombreTotalN98 = 0
                    If ube Is Nothing Then
                        .UbeVache = 0D
                        .UbeAutreBovins = 0D
                    Else
                        .UbeVache = ube.UbeVache
                        .UbeAutreBovins = ube.UbeAutresBovins
                    End If
                    .QuantiteRemise = 0D
                    .SecteurCL = If(chep.InfoCheptel.EstAdherantCL AndAlso chep.UniteLaitiereActive IsNot Nothing AndAlso chep.UniteLaitiereActive.Secteur IsNot Nothing,
                                    chep.UniteLaitiereActive.Secteur.NumeroSecteur, String.Empty)
                    .AvecAbonnementNotifElectronique = aboNotElecBov.EstAbonneBovins Or aboNotElecBov.EstAbonneFtp
                    .EstAbonneEstElevageBovin = aboNotElecBov.EstAbonneEstElevageBovin
                    .EstAbonneSiteNeutreBovin = aboNotElecBov.EstAbonneSiteNeutreBovin
                    .EstAbonneFtp = aboNotElecBov.EstAbonneFtp
                    .AvecAbonnementCpb = (aboCpb.Count > 0)
                    .NombreVeauxCPB = CShort(vxCpb.Count)
                    .AvecFactVeauxCPB = (.AvecAbonnementCpb And vxCpb.Count <> 0)
                    If typCotis.Organisme.EstGds Then
                        .AvecForfaitElevageBovin = False
                        .AvecForfaitElevageBovinGds = True
                    Else
                        .AvecForfaitElevageBovin = True
                        .AvecForfaitElevageBovinGds = False
                    End If
                    If decBoucles Is Nothing Then
                        .NombreBouclesN98 = 0
                        .NombreBouclesN10Hdx = 0
                        .NombreBouclesN10Fdx = 0
                        .NombreBouclesR2Conv = 0
                        .NombreBouclesR2Hdx = 0
                        .NombreBouclesR2Fdx = 0
                    Else
                        .NombreBouclesN98 = CShort(decBoucles.NombreN98)
                        .NombreBouclesN10Hdx = CShort(decBoucles.NombreN10Hdx)
                        .NombreBouclesN10Fdx = CShort(decBoucles.NombreN10Fdx)
                        .NombreBouclesR2Conv = CShort(decBoucles.NombreR2Conv)
                        .NombreBouclesR2Hdx = CShort(decBoucles.NombreR2Hdx)
                        .NombreBouclesR2Fdx = CShort(decBoucles.NombreR2Fdx)
                    End If
                    .AvecFactBouclesNaissanceBovins = (.NombreBouclesNaissanceBovins <> 0 And typCotis.AvecFactBouclesNaisBovin)
                    .AvecFactBouclesN98 = (.NombreBouclesN98 <> 0 And typCotis.AvecFactBouclesN98)
                    .AvecFactBouclesN10 = (.NombreBouclesN10 <> 0 And typCotis.AvecFactBouclesN10)
                    .AvecFactBouclesR2 = (.NombreBouclesR2 <> 0 And typCotis.AvecFactBouclesR2)
                    .AvecFactBouclesR2Elec = (.NombreBouclesR2Elec <> 0 And typCotis.AvecFactBouclesR2Elec)
                    .AvecFactBouclesR2Conv = (.NombreBouclesR2Conv <> 0 And typCotis.AvecFactBouclesR2Conv)

                    .DateMinimumAboNotifBovin = AboNotifElecCollection.DateMinimumActifBovin(chep, .Annee.PremierJour)
                    .AvecFactMouvements = (.NombreMouvementPapier <> 0 And (.DateMinimumAboNotifBovin = Date.MinValue Or (.NombreMouvementElectronique = 0 AndAlso .DateMinimumAboNotifBovin < (.Annee - 1).PremierJour)))
                Else
                    ' Without a follow-up every bovine field is zeroed and AvecNombreBovins is
                    ' False. ModeNombreBovins is not assigned in this branch.
                    .NombreBovins = 0D
                    .NombrePagesLivreBovins = 0
                    .AvecNombreBovins = False
                    .NombreMouvementElectronique = 0
                    .NombreMouvementIgnore = 0
                    .NombreMouvementPapier = 0
                    .AvecRemboursementN98 = False
                    .NombreTotalN98 = 0D
                    .UbeVache = 0D
                    .UbeAutreBovins = 0D
                    .QuantiteRemise = 0D
                    .SecteurCL = String.Empty

                    .AvecAbonnementCpb = False
                    .NombreVeauxCPB = 0
                    .AvecFactVeauxCPB = False
                    .AvecForfaitElevageBovin = False
                    .AvecForfaitElevageBovinGds = False
                    .NombreBouclesN98 = 0
                    .NombreBouclesN10Hdx = 0
                    .NombreBouclesN10Fdx = 0
                    .NombreBouclesR2Conv = 0
                    .NombreBouclesR2Hdx = 0
                    .NombreBouclesR2Fdx = 0
                    .AvecFactBouclesNaissanceBovins = False
                    .AvecFactBouclesN98 = False
                    .AvecFactBouclesN10 = False
                    .AvecFactBouclesR2 = False
                    .AvecFactBouclesR2Elec = False
                    .AvecFactBouclesR2Conv = False
                    .DateMinimumAboNotifBovin = Date.MinValue
                    .AvecFactMouvements = False
                End If


                ' OC eligibility is judged on the cheptel's production periods at the type's
                ' DateRechercheActifOC. With OnlyActifsDateJourTraitement, only open-ended periods
                ' count.
                If IsValidForOC(chep, typCotis.DateRechercheActifOC, typCotis.OnlyActifsDateJourTraitement) Then

                    If aboNotElecOC Is Nothing Then Throw New ArgumentNullException("aboNotElecOC")
                    If docCirc Is Nothing Then Throw New ArgumentNullException("docCirc")

                    ' Exactly one of the two OC forfait flags is set: the standard one for a
                    ' non-GDS organism, the GDS one otherwise.
                    .AvecForfaitOC = Not typCotis.Organisme.EstGds
                    .AvecForfaitElevageGdsOC = typCotis.Organisme.EstGds

                    If recens Is Nothing Then
                        .AnneeRecensementOC = Nothing
                        .OvinsLaitReproducteurs = 0D
                        .OvinsViandeReproducteurs = 0D
                        .OvinsLaitNesAnneePassee = 0D
                        .OvinsViandeNesAnneePassee = 0D
                        .OvinsEngraissesAnneePassee = 0D
                        .CaprinsLaitReproducteurs = 0D
                        .CaprinsViandeReproducteurs = 0D
                        .CaprinsLaitNesAnneePassee = 0D
                        .CaprinsViandeNesAnneePassee = 0D
                        .CaprinsEngraissesAnneePassee = 0D
                        .AvecPartGdsOC = False
                        .AvecPartFmseOC = False

                    Else
                        .OvinsLaitReproducteurs = recens.OvinsLaitReproducteurs
                        .OvinsViandeReproducteurs = recens.OvinsViandeReproducteurs
                        .OvinsLaitNesAnneePassee = recens.OvinsLaitAnneePassee
                        .OvinsViandeNesAnneePassee = recens.OvinsViandeAnneePassee
                        .OvinsEngraissesAnneePassee = recens.OvinsEngraissesAnneePassee
                        .CaprinsLaitReproducteurs = recens.CaprinsLaitReproducteurs
                        .CaprinsViandeReproducteurs = recens.CaprinsViandeReproducteurs
                        .CaprinsLaitNesAnneePassee = recens.CaprinsLaitAnneePassee
                        .CaprinsViandeNesAnneePassee = recens.CaprinsViandeAnneePassee
                        .CaprinsEngraissesAnneePassee = recens.CaprinsEngraissesAnneePassee
                        ' The GDS and FMSE OC shares follow whether the recensement has any
                        ' reproducers. TotalReproducteurs is read after the ten counts above have
                        ' been assigned.
                        .AvecPartGdsOC = .TotalReproducteurs > 0
                        .AvecPartFmseOC = .TotalReproducteurs > 0

                        .AnneeRecensementOC = recens.AnneeBdni

                        ' REM - 24/08/2017 - on force l'activation de l'article CIE vu qu'on doit le faire en masse ..
                        .AvecCieEquarrissage = True

                        ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                        ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                        Dim avecArtCieSup As Boolean = Not .SimulationIsForfait And
                                               (.UbeOvinsReproducteurs + .UbeOvinsEngraissement > 0D)
                        Dim avecArtCieInf As Boolean = Not .SimulationIsForfait And
                                               (.UbeCaprinsReproducteurs + .UbeCaprinsEngraissement > 0D)
                        ' AvecForfaitCie is True only when neither the ovine nor the caprine side
                        ' would bill per UBE, and a simulated forfait blocks both sides. For
                        ' example, with no simulated forfait, 2 ovine reproducer UBE and 0 caprine
                        ' UBE make the ovine side True and the forfait False.
                        .AvecForfaitCie = Not (avecArtCieSup Or avecArtCieInf)
                    End If

                    ' The OC part overwrites subscription fields that the bovine part may have
                    ' set, including EstAbonneFtp and the two bovine site flags, with the OC
                    ' collection's values.
                    .AvecAbonnementNotifElectronique = aboNotElecOC.EstAbonneOvins
                    .EstAbonneEstElevageOvin = aboNotElecOC.EstAbonneEstElevageOvin
                    .EstAbonneSiteNeutreOvin = aboNotElecOC.EstAbonneSiteNeutreOvin
                    .EstAbonneFtp = aboNotElecOC.EstAbonneFtp
                    .EstAbonneEstElevageBovin = aboNotElecOC.EstAbonneEstElevageBovin
                    .EstAbonneSiteNeutreBovin = aboNotElecOC.EstAbonneSiteNeutreBovin
                    ' From the campaign threshold in the test onwards, a herd that is also
                    ' subscribed for bovines loses the OC electronic notification flag, so FIEL,
                    ' which follows this flag, is not selected for it.
                    If typCotis.Campagne >= 2012 And .AvecAbonnementNotifElectronique AndAlso aboNotElecOC.EstAbonneBovins Then .AvecAbonnementNotifElectronique = False

                    ' Campaigns before the threshold never bill circulation documents. Later
                    ' campaigns take the number of documents found, so 3 documents set
                    ' NombreDocumentCirculationOC to 3 and the flag to True.
                    If typCotis.Campagne < 2010 Then
                        .AvecDocumentCirculationOC = False
                        .NombreDocumentCirculationOC = 0
                    Else
                        .AvecDocumentCirculationOC = (docCirc.Count > 0)
                        .NombreDocumentCirculationOC = docCirc.Count
                    End If

                Else
                    ' A cheptel that is not OC-eligible gets every OC field zeroed. The
                    ' subscription fields set by the bovine part are kept, apart from the two
                    ' ovine site flags, which are cleared.
                    .AvecForfaitOC = False
                    .AvecForfaitElevageGdsOC = False
                    .AnneeRecensementOC = Nothing
                    .OvinsLaitReproducteurs = 0D
                    .OvinsViandeReproducteurs = 0D
                    .OvinsLaitNesAnneePassee = 0D
                    .OvinsViandeNesAnneePassee = 0D
                    .OvinsEngraissesAnneePassee = 0D
                    .CaprinsLaitReproducteurs = 0D
                    .CaprinsViandeReproducteurs = 0D
                    .CaprinsLaitNesAnneePassee = 0D
                    .CaprinsViandeNesAnneePassee = 0D
                    .CaprinsEngraissesAnneePassee = 0D
                    .EstAbonneEstElevageOvin = False
                    .EstAbonneSiteNeutreOvin = False
                    .AvecDocumentCirculationOC = False
                    .NombreDocumentCirculationOC = 0

                    .AvecPartGdsOC = False
                    .AvecPartFmseOC = False

                End If

                .AvecForfaitElevageVolaille = False
                .AvecCvoVolaille = False
                .AvecCaisseCoupDurVolaille = False
                .NombreCaisseCoupDurVolaille = 0D

                ' This block runs last and overrides the CIE flags set by both parts. When the
                ' type has a CIE article, the forfait applies when the simulated CVO is at most
                ' the flat amount: 40 against 50 gives a forfait, 60 against 50 does not. Without
                ' a CIE article both flags end False.
                If typCotis.Articles.HasArticleCie Then
                    .AvecCieEquarrissage = True
                    .AvecForfaitCie = (.SimulationCvoHT <= .MontantCvoForfaitHT)
                Else
                    .AvecCieEquarrissage = False
                    .AvecForfaitCie = False
                End If

            End With

            cot.DeterminerPrelevementAuto(False)
            Return cot
        End Function

        ''' <summary>
        ''' Returns True as soon as one ovine ("O") or caprine ("C") production period covers
        ''' dtRechActifOC: it started on or before that date and either ends after it or is still
        ''' open (end Date.MinValue). With onlyActifsDateJourTraitement, a covering period that has
        ''' an end date is passed over and the search continues. For example, a period ending a
        ''' month after the date is accepted without the flag and rejected with it.
        ''' </summary>
        Private Shared Function IsValidForOC(ByVal chept As Cheptel, ByVal dtRechActifOC As Date, ByVal onlyActifsDateJourTraitement As Boolean) As Boolean
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            For Each p As PeriodeProduction In chept.PeriodesProduction
                If (p.Espece = "O" Or p.Espece = "C") AndAlso _
                   (p.DateDebutProduction <= dtRechActifOC And _
                   (p.DateFinProduction > dtRechActifOC Or p.DateFinProduction = Date.MinValue)) Then
                    If onlyActifsDateJourTraitement Then
                        If p.DateFinProduction = Date.MinValue Then Return True
                    Else
                        Return True
                    End If
                End If
            Next p

            ' No production period, or none that matches, gives False.
            Return False
        End Function

        ''' <summary>
        ''' Ovine/caprine extraction from the latest recensement. Cheptels come from LoadOvinCaprin,
        ''' which takes no reference year and no category flags. Service cheptels and cheptels whose
        ''' TypeExploitation is not "10" are skipped. For each remaining cheptel it gathers
        ''' subscriptions, the recensement and the circulation documents, builds the cotisation with
        ''' the OC-only CreateCotisation, then sets the OC articles, the bovine CVOB, FIBF and FIEL
        ''' codes and the REMI carry-over.
        ''' </summary>
        Private Function ExtractFromDernierRecensementOC() As ResultatExtraction
            Dim cots As CotisationCollection = CotisationCollection.NewInstance()
            Dim result As ResultatExtraction

            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations en cours ...")

            ' REM - 15/03/2019
            ' Gérer traitement en masse et individuel.
            ' Récupération de la liste des cheptels à inscrire en cotisation
            Dim filtreChep As String = DetermineFiltreCheptel(_Cheptel, _DepartementSelect)
            Dim cheps As CotisationAnnuelleCollection = CotisationAnnuelleCollection.LoadOvinCaprin(_TypeCotisation, filtreChep, _AllowDoublon, AddressOf HandleBaseFormEvents)
            If cheps Is Nothing OrElse cheps.Count = 0 Then
                UserMessage.MessageWarning("Aucune cheptel trouvé !", _
                 "Aucun cheptel actif n'a pu être trouvé à la date du {0} !", _
                  _TypeCotisation.DateRechercheActifOC.ToShortDateString())
                result.Cotisations = CotisationCollection.NewInstance()
            End If

            Dim idx As Integer = 0
            ' As in the other paths, the bar counts every loaded row, including skipped cheptels.
            OnParentRequireProgressBarInitialize(New ProgressBarInitializeEventArgs(cheps.Count))

            ' Eviter de générer deux cotisations pour le même cheptel (cheptel mixte).
            Dim cheptContrainte1 As New HashSet(Of IdentifiantCheptel)
            ' Both variables live across loop iterations. The reference TypeCotisation is loaded
            ' once, on the first REMI article that needs it, and reused for every later cheptel.
            ' The prior cotisation is reloaded for each cheptel.
            Dim cotIunePremGDSAL As Cotisation = Nothing
            Dim cotIun2018Ref As TypeCotisation = Nothing

            For Each ch As Cheptel In cheps
                idx += 1
                ParentStatusSetInfo(FormIcons.Processing, "Traitement du cheptel <{0}> en cours ...".ToFormat(ch.FormattedNumeroTiers))
                ParentProgressBarSetValue(idx)

                If cheptContrainte1.Contains(ch.NumeroCheptel) Then
                    Continue For
                Else
                    cheptContrainte1.Add(ch.NumeroCheptel)

                    ' Critère de caution de l'extraction : pas de gestion des cheptels de services
                    If ch.NumeroCheptel.IsCheptelServiceElevage Then Continue For

                    '5 novembre 2014 - destiné à exclure les cheptels porcins thomis par erreur
                    If ch.InfoCheptel.TypeExploitation = "10" Then
                        ' 09/03/2023 : la requête SQL permet d'extraire que des cheptel avec une activité ovine active.
                        'pas de controle sur les périodes de production.

                        If _NbMaxElev <> 0 And result.NbNewCotisation = _NbMaxElev Then
                            ' The cap is tested only for cheptels that passed the service and
                            ' TypeExploitation filters, so cheptels filtered out never count
                            ' towards it.
                            Exit For
                        End If

                        ' Subscriptions are read as active on the last day of the reference year,
                        ' which is the year before the campaign.
                        Dim notOci As AboNotifElecCollection = AboNotifElecCollection.LoadActif(ch, _AnneeReference.DernierJour)

                        ' Pour la campagne 2013 
                        ' REM - BUG - 13/03/2012 - Récupération des recensements en N-2 ! 
                        Dim recens As RecensementOC = Nothing

                        ' Same recensement rule as the mixed path: EDE organisms pass the campaign
                        ' minus one as the year bound, all others pass none.
                        Dim org As Lordaren.InterServices.Objets.Organisme = _TypeCotisation.Organisme
                        If org IsNot Nothing AndAlso org.EstEde Then
                            'Campagne - 1 car on prend la date de recensement de l'année précédente
                            recens = RecensementOC.LoadMaxAnnee(ch, _TypeCotisation.Campagne - 1)

                        Else
                            recens = RecensementOC.LoadMaxAnnee(ch)
                        End If

                        Dim anneeDoc As GallaTor.Objets.References.Annee = _TypeCotisation.Campagne - 1
                        ' Documents of the whole year before the campaign. CreateCotisation throws
                        ' on a Nothing collection, so an empty one is used when the load returns
                        ' Nothing.
                        Dim docCirc As DocumentCircOCCollection = DocumentCircOCCollection.Load(ch, anneeDoc.PremierJour, anneeDoc.DernierJour, "P")
                        ' REM - 04/10/2012 - PATCH Lordaren67 ! 
                        If docCirc Is Nothing Then docCirc = DocumentCircOCCollection.NewInstance()

                        ' REM - 27/03/2023 - se rend compte lors de la facturation de mars 2023 que 
                        ' la cotisation OC art. FIEL ne se génère pas pour les cheptel qui ne sont pas sur la page 1 de TIMS.
                        ' Ajout d'un contrôle pour ne pas générer de cotisation OC si la facture de remboursement d'impayé n'a pas été soldée à 100%
                        '  même moyen qu'en 2020 avec l'extraction qui va suivre

                        Dim cot As Cotisation = CreateCotisation(_TypeCotisation, ch, recens, notOci, docCirc)
                        ' REM - 05/08/2019 - Valorisation de la quantité des articles pour cas particulier OC 2017
                        cot.RegenererArticles()
                        ' The article pass uses the same order-dependent AvecForfaitCie logic as
                        ' the mixed path. It starts from the value CreateCotisation computed from
                        ' the recensement.
                        For Each x As TypeCotisationArticle In _TypeCotisation.Articles
                            Dim art As CotisationArticle = cot.ArticlesTous(x.CodeModeDecompte)
                            If art.TarifArticle.Remisable AndAlso cot.TypeFacture = "P" Then art.TauxRemise = cot.Prestation.TauxRemisePrelAuto

                            Select Case x.CodeModeDecompte
                                Case "FIOC"

                                    art.NombreElement = x.QuantiteFixe
                                    ' Unlike the mixed path, FIOC is always selected here, because
                                    ' every cheptel reaching this point is treated as an OC herd.
                                    art.Selectionne = True

                                Case "FIRT"
                                    cot.AvecCieEquarrissage = True

                                    art.NombreElement = x.QuantiteFixe
                                    art.Selectionne = cot.UbeTotalOvins + cot.UbeTotalCaprins = 0D

                                    ' REM - 18/11/2014 - recalcul pour le bilan ..
                                Case "CVOO"
                                    cot.AvecCieEquarrissage = True
                                    If cot.Campagne <= 2014 Then
                                        art.NombreElement = cot.UbeTotalOvins
                                        art.Selectionne = (cot.UbeTotalOvins > 0)
                                    Else
                                        art.NombreElement = cot.UbeTotalOvins
                                        ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                        ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                        art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeTotalOvins > 0D)
                                        ' REM - 18/11/2014 - on indique au départ que l'article OC a été activé en totalité et on l'annule dans l'alimentation des articles 
                                        cot.AvecForfaitCie = Not art.Selectionne
                                    End If

                                    ' REM - 17/08/2013 - Correction mauvais article lors extraction.
                                Case "CIOR"

                                    cot.AvecCieEquarrissage = True
                                    art.NombreElement = cot.UbeOvinsReproducteurs
                                    ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                    ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                    art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeOvinsReproducteurs > 0D)

                                    cot.AvecForfaitCie = Not art.Selectionne


                                Case "CIOE" ' REM - 31/07/2013

                                    cot.AvecCieEquarrissage = True
                                    art.NombreElement = cot.UbeOvinsEngraissement
                                    ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                    ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                    art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeOvinsEngraissement > 0D)

                                    cot.AvecForfaitCie = Not art.Selectionne
                                Case "CVOC"
                                    cot.AvecCieEquarrissage = True
                                    If cot.Campagne <= 2014 Then
                                        art.NombreElement = cot.UbeTotalCaprins
                                        art.Selectionne = (cot.UbeTotalCaprins > 0)
                                    Else
                                        art.NombreElement = cot.UbeTotalCaprins
                                        ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                        ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                        art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeTotalCaprins > 0D)
                                        cot.AvecForfaitCie = Not art.Selectionne
                                    End If

                                    ' REM - 17/09/2013 - Remise en cause suppression.
                                Case "CICR"
                                    cot.AvecCieEquarrissage = True
                                    art.NombreElement = cot.UbeCaprinsReproducteurs
                                    ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                    ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                    art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeCaprinsReproducteurs > 0D)
                                    cot.AvecForfaitCie = Not art.Selectionne

                                Case "CICE"
                                    cot.AvecCieEquarrissage = True
                                    art.NombreElement = cot.UbeCaprinsEngraissement
                                    ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                                    ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                                    art.Selectionne = Not cot.SimulationIsForfait And (cot.UbeCaprinsEngraissement > 0D)

                                    cot.AvecForfaitCie = Not art.Selectionne

                                Case "FIOF"
                                    cot.AvecCieEquarrissage = True
                                    art.NombreElement = x.QuantiteFixe
                                    art.Selectionne = cot.AvecForfaitCie

                                Case "CVOB"

                                    art.NombreElement = cot.UbeTotalBovins
                                    ' CreateCotisation always sets AvecCieEquarrissage True in
                                    ' this path, so CVOB depends only on the forfait comparison,
                                    ' and the FIBF test below never turns its article off.
                                    art.Selectionne = (cot.AvecCieEquarrissage AndAlso cot.MontantCvoForfaitHT < art.CvoTotal.HT)
                                    cot.AvecForfaitCie = Not art.Selectionne
                                Case "FIBF"
                                    art.NombreElement = x.QuantiteFixe
                                    If Not cot.AvecCieEquarrissage Then art.Selectionne = False
                                Case "FIEL"
                                    art.NombreElement = x.QuantiteFixe
                                    art.Selectionne = cot.AvecAbonnementNotifElectronique

                                Case "DOOC"
                                    art.NombreElement = cot.NombreDocumentCirculationOC
                                    art.Selectionne = (cot.NombreDocumentCirculationOC > 0)

                                Case "FIOG"
                                    art.NombreElement = x.QuantiteFixe
                                    art.Selectionne = True

                                Case "OCGD", "OCFM"
                                    art.NombreElement = cot.TotalReproducteurs
                                    art.Selectionne = (cot.TotalReproducteurs > 0D)

                                    ' STANDARD - OC GUILDE REM 18/09/2020 : Mise en place facturation reliquat 2019 GDSAL (reliquat impayé)
                                Case "REMI"
                                    ' Applies only to the campaign and organism code hard-coded in
                                    ' this test. The prior cotisation of this tiers under the
                                    ' reference type is loaded, and when it has nothing left to
                                    ' pay its OCFM quantity and selection are copied onto REMI.
                                    ' For example, a prior FactureRestePayer of 0 with OCFM
                                    ' quantity 120 selected gives REMI quantity 120 selected,
                                    ' while a remaining balance of 15 leaves REMI as
                                    ' RegenererArticles made it.
                                    If _TypeCotisation.Campagne = 2021 And _TypeCotisation.CodeOrganisme = "GDSAL" Then
                                        If cotIun2018Ref Is Nothing Then
                                            cotIun2018Ref = TypeCotisation.Load(New GallaTor.Objets.References.Annee(2020),
                                                                                 "OC", "GDSAL", GallaTor.Objets.References.Departement.GUILDE_OVIN, "COOG")
                                        End If

                                        cotIunePremGDSAL = Cotisation.Load(ch.NumeroTiers, cotIun2018Ref)
                                        If cotIunePremGDSAL IsNot Nothing AndAlso cotIunePremGDSAL.FactureRestePayer = 0D Then
                                            Dim artRef As CotisationArticle = cotIunePremGDSAL.ArticlesTous("OCFM")
                                            art.NombreElement = artRef.NombreElement
                                            art.Selectionne = artRef.Selectionne
                                        End If
                                    End If

                                Case Else
                                    UserMessage.MessageCritical("Erreur  !", "Le mode de décompte <{0}> n'est pas géré pour la cotisation Ovine/Caprine.", x.CodeModeDecompte)
                                    GoTo ErrorExit


                            End Select


                            If x.Facultatif AndAlso Not x.FacultatifActiveDefaut AndAlso art.Selectionne Then art.Selectionne = False
                        Next

                        result.NbNewCotisation += 1
                        cots.Add(cot)
                    End If
                End If

            Next ch
            ParentProgressBarReset()
            ParentStatusClearInfo()

            If cots.Count > 0 Then
                ParentStatusSetInfo(FormIcons.Disquette, "Enregistrement des cotisations dans la base de donnée en cours ...")

                cots.SaveToDatabase()

                ParentStatusClearInfo()
            End If

            result.Cotisations = cots
            result.ErrorOccured = False
            Return result
ErrorExit:
            result.Cotisations = CotisationCollection.NewInstance()
            result.ErrorOccured = True
            Return result
        End Function

        ''' <summary>
        ''' Builds an OC-only cotisation. All bovine fields are zeroed, the OC forfait is split by
        ''' EstGds, and the ten recensement counts, the CIE flags, the OC subscription fields and
        ''' the circulation-document count are filled. aboNotElec and docCirc must be non-null.
        ''' recens may be Nothing; all counts are then zero, while AvecCieEquarrissage is still
        ''' forced True.
        ''' </summary>
        Private Shared Function CreateCotisation(ByVal typCotis As TypeCotisation, ByVal chep As Cheptel, _
                              ByVal recens As RecensementOC, _
                              ByVal aboNotElec As AboNotifElecCollection, ByVal docCirc As DocumentCircOCCollection) As Cotisation

            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")
            If chep Is Nothing Then Throw New ArgumentNullException("chep")
            If aboNotElec Is Nothing Then Throw New ArgumentNullException("aboNotElec")
            If docCirc Is Nothing Then Throw New ArgumentNullException("docCirc")

            Dim cot As New Cotisation(typCotis)
            Dim adresse As GallaTor.Objets.Core.IAdresse = If(typCotis.TypeAdresseFacturation = CotisTypeAdresseFact.Courrier, chep.AdresseCourrier, chep)

            With cot
                .TypeFacture = GetTypeFacture(typCotis)
                .DateValeur = If(Date.Now <= typCotis.Campagne.DernierJour, Date.Now, typCotis.Campagne.DernierJour)
                .Organisme = typCotis.Organisme
                .CodeOrganismePrestation = typCotis.CodeOrganisme
                .NumeroTiers = chep.NumeroCheptel
                .AdherantNotificationElectronique = chep.EstAbonneNotifElec
                .Annee = typCotis.Campagne
                .AvecPartAsda = False
                .AvecPartAsdaVerte = False
                .AvecPartAsdaJaune = False
                .AvecPartAsdaVerteJaune = False
                .AvecPartCaisseSolidarite = False
                .AvecPartEde = False
                .AvecPartFdsea = False
                .AvecPartGds = False
                .AvecPartGdsAsdaRech = False
                .AvecPartFmse = False
                .AvecPartCaisseCoupDur = False
                .AvecRemise = False
                .AvecRemiseNotifElectronique = False

                .Categorie = chep.CategorieCheptelBovin
                .Commentaire = ""
                .DateEditionLivreBovin = Date.MinValue

                .FactureDestinataire1 = adresse.Destinataire1
                .FactureDestinataire2 = adresse.Destinataire2
                .FactureComplementAdresse = adresse.ComplementAdresse
                .FactureAdresseVoie = adresse.AdresseVoie
                .FactureDistributionSpeciale = adresse.DistributionSpeciale
                .FactureCodePostal = adresse.CodePostal
                .FactureCommune = adresse.Commune
                .FacturePays = adresse.Pays
                .FactureAnnule = False

                .NombreBovins = 0D
                .NombrePagesLivreBovins = 0
                .AvecNombreBovins = False
                .NombreMouvementElectronique = 0
                .NombreMouvementIgnore = 0
                .NombreMouvementPapier = 0
                .AvecRemboursementN98 = False
                .NombreTotalN98 = 0D
                .UbeVache = 0D
                .UbeAutreBovins = 0D
                .QuantiteRemise = 0D
                .SecteurCL = String.Empty

                .AvecAbonnementCpb = False
                .NombreVeauxCPB = 0
                .AvecFactVeauxCPB = False
                .AvecForfaitElevageBovin = False
                .AvecForfaitElevageBovinGds = False
                .NombreBouclesN98 = 0
                .NombreBouclesN10Hdx = 0
                .NombreBouclesN10Fdx = 0
                .NombreBouclesR2Conv = 0
                .NombreBouclesR2Hdx = 0
                .NombreBouclesR2Fdx = 0
                .AvecFactBouclesNaissanceBovins = False
                .AvecFactBouclesN98 = False
                .AvecFactBouclesN10 = False
                .AvecFactBouclesR2 = False
                .AvecFactBouclesR2Elec = False
                .AvecFactBouclesR2Conv = False
                .DateMinimumAboNotifBovin = Date.MinValue
                .AvecFactMouvements = False

                .AvecForfaitOC = Not typCotis.Organisme.EstGds
                .AvecForfaitElevageGdsOC = typCotis.Organisme.EstGds

                If recens Is Nothing Then
                    .AnneeRecensementOC = Nothing
                    ' AvecCieEquarrissage is True in both branches. AvecForfaitCie is assigned
                    ' only in the recensement branch, so without a recensement it keeps the value
                    ' the new Cotisation already held.
                    .AvecCieEquarrissage = True
                    .OvinsLaitReproducteurs = 0D
                    .OvinsViandeReproducteurs = 0D
                    .OvinsLaitNesAnneePassee = 0D
                    .OvinsViandeNesAnneePassee = 0D
                    .OvinsEngraissesAnneePassee = 0D
                    .CaprinsLaitReproducteurs = 0D
                    .CaprinsViandeReproducteurs = 0D
                    .CaprinsLaitNesAnneePassee = 0D
                    .CaprinsViandeNesAnneePassee = 0D
                    .CaprinsEngraissesAnneePassee = 0D
                    .AvecPartGdsOC = False
                    .AvecPartFmseOC = False

                Else

                    .OvinsLaitReproducteurs = recens.OvinsLaitReproducteurs
                    .OvinsViandeReproducteurs = recens.OvinsViandeReproducteurs
                    .OvinsLaitNesAnneePassee = recens.OvinsLaitAnneePassee
                    .OvinsViandeNesAnneePassee = recens.OvinsViandeAnneePassee
                    .OvinsEngraissesAnneePassee = recens.OvinsEngraissesAnneePassee

                    .CaprinsLaitReproducteurs = recens.CaprinsLaitReproducteurs
                    .CaprinsViandeReproducteurs = recens.CaprinsViandeReproducteurs
                    .CaprinsLaitNesAnneePassee = recens.CaprinsLaitAnneePassee
                    .CaprinsViandeNesAnneePassee = recens.CaprinsViandeAnneePassee
                    .CaprinsEngraissesAnneePassee = recens.CaprinsEngraissesAnneePassee
                    .AvecPartGdsOC = .TotalReproducteurs > 0
                    .AvecPartFmseOC = .TotalReproducteurs > 0

                    .AnneeRecensementOC = recens.AnneeBdni

                    ' REM - 24/08/2017 - on force l'activation de l'article CIE vu qu'on doit le faire en masse ..
                    .AvecCieEquarrissage = True

                    ' REM - 17/12/2014 - On ajoute le controle de toute façon 
                    ' (pas besoin d'ajouter une opti supplémentaire dans le modèle juste pour cela !)
                    Dim avecArtCieSup As Boolean = Not .SimulationIsForfait And
                                           (.UbeOvinsReproducteurs + .UbeOvinsEngraissement > 0D)
                    Dim avecArtCieInf As Boolean = Not .SimulationIsForfait And
                                           (.UbeCaprinsReproducteurs + .UbeCaprinsEngraissement > 0D)
                    ' Same rule as the mixed builder: the forfait applies only when neither the
                    ' ovine nor the caprine side would bill per UBE.
                    .AvecForfaitCie = Not (avecArtCieSup Or avecArtCieInf)
                End If

                .AvecAbonnementNotifElectronique = aboNotElec.EstAbonneOvins
                .EstAbonneEstElevageOvin = aboNotElec.EstAbonneEstElevageOvin
                .EstAbonneSiteNeutreOvin = aboNotElec.EstAbonneSiteNeutreOvin
                .EstAbonneFtp = aboNotElec.EstAbonneFtp

                .EstAbonneEstElevageBovin = aboNotElec.EstAbonneEstElevageBovin
                .EstAbonneSiteNeutreBovin = aboNotElec.EstAbonneSiteNeutreBovin
                ' From the campaign threshold in the test onwards, a herd also subscribed for
                ' bovines loses the OC electronic notification flag, so FIEL is left unselected
                ' for it.
                If typCotis.Campagne >= 2012 And .AvecAbonnementNotifElectronique AndAlso aboNotElec.EstAbonneBovins Then .AvecAbonnementNotifElectronique = False

                If typCotis.Campagne < 2010 Then
                    .AvecDocumentCirculationOC = False
                    .NombreDocumentCirculationOC = 0
                Else
                    .AvecDocumentCirculationOC = (docCirc.Count > 0)
                    .NombreDocumentCirculationOC = docCirc.Count
                End If

                .AvecForfaitElevageVolaille = False
                .AvecCvoVolaille = False
                .AvecCaisseCoupDurVolaille = False
                .NombreCaisseCoupDurVolaille = 0D

            End With

            cot.DeterminerPrelevementAuto(False)
            Return cot
        End Function

        ''' <summary>
        ''' Copies one call's parameters into the fields that every Extract method reads. It runs
        ''' before any validation, so the fields hold the new values even when
        ''' InternalExtraireCotisations then rejects them. The reference year is the campaign minus
        ''' one, or Nothing when no type is given.
        ''' </summary>
        Private Sub InitializeParametres(ByVal typCot As TypeCotisation, ByVal chept As Cheptel, ByVal allowDoublon As Boolean, _
                                         ByVal dept As String, ByVal nbMaxElev As Integer, ByVal adhHcp As Boolean, _
                                         ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean)

            _TypeCotisation = typCot
            _AnneeReference = If(typCot Is Nothing, Nothing, typCot.Campagne - 1)
            _Cheptel = chept
            _AllowDoublon = allowDoublon
            _NbMaxElev = nbMaxElev
            _DepartementSelect = dept
            _AdhHcp = adhHcp
            _AdhCpl = adhCpl
            _AdhCpv = adhCpv
            _AdhCplv = adhCplv

        End Sub

        ''' <summary>
        ''' Individual extraction for one cheptel. It sets the mode, caps the run at one cotisation,
        ''' enables all four categories and uses no department; allowDoublon is taken from the
        ''' caller.
        ''' </summary>
        Public Function ExtraireCotisations(ByVal typCot As TypeCotisation, ByVal chept As Cheptel, ByVal allowDoublon As Boolean) As CotisationCollection
            _Mode = ModeTraitement.Individuel
            Return InternalExtraireCotisations(typCot, chept, allowDoublon, String.Empty, 1, True, True, True, True)
        End Function

        ''' <summary>
        ''' Mass extraction over a department. It passes no cheptel and never allows duplicates; the
        ''' cap (0 for none) and the category flags are the caller's.
        ''' </summary>
        Public Function ExtraireCotisations(ByVal typCot As TypeCotisation, ByVal dept As String, ByVal nbMaxElev As Integer, _
                                            ByVal adhHcp As Boolean, ByVal adhCpl As Boolean, _
                                            ByVal adhCpv As Boolean, ByVal adhCplv As Boolean) As CotisationCollection
            _Mode = ModeTraitement.Masse
            Return InternalExtraireCotisations(typCot, Nothing, False, dept, nbMaxElev, adhHcp, adhCpl, adhCpv, adhCplv)
        End Function

        ''' <summary>
        ''' Validates the parameters in a fixed order; each failure shows a critical message and
        ''' returns Nothing. It then asks the user to confirm and dispatches to the Extract method
        ''' chosen by species and selection mode. Finally it resets the status display and cursor
        ''' and returns the saved cotisations, or Nothing after an extraction error. A Nothing
        ''' return therefore covers invalid parameters, a user cancellation and a failed extraction
        ''' alike.
        ''' </summary>
        Private Function InternalExtraireCotisations(ByVal typCot As TypeCotisation, ByVal chept As Cheptel, ByVal allowDoublon As Boolean, _
                                         ByVal dept As String, ByVal nbMaxElev As Integer, ByVal adhHcp As Boolean, _
                                         ByVal adhCpl As Boolean, ByVal adhCpv As Boolean, ByVal adhCplv As Boolean) As CotisationCollection


            Dim result As ResultatExtraction
            InitializeParametres(typCot, chept, allowDoublon, dept, nbMaxElev, adhHcp, adhCpl, adhCpv, adhCplv)
            ParentCursorSetHourglass()
            ParentStatusSetInfo(FormIcons.Import, "Recherche et extraction de nouvelles cotisations ...")

            ' Controle de la présence des variables - précondition absolue à l'extraction
            If _Mode = ModeTraitement.NonDefini Then
                UserMessage.MessageCritical("Paramètre manquant !", "Le mode du traitement d'extraction n'est pas défini !")
                Return Nothing
            End If

            If _TypeCotisation Is Nothing Then
                UserMessage.MessageCritical("Paramètre manquant !", "Le type de cotisation n'a pas été renseigné !")
                Return Nothing
            End If

            ' Individual mode needs a cheptel because DetermineFiltreCheptel reads its number. And
            ' evaluates both operands.
            If _Cheptel Is Nothing And _Mode = ModeTraitement.Individuel Then
                UserMessage.MessageCritical("Paramètre manquant !", "Le cheptel à traiter n'a pas défini !")
                Return Nothing
            End If

            ' Types with bovine species need at least one category selected. For other types the
            ' flags are cleared, so the loaders that receive them get False.
            If _TypeCotisation.HasEspeceBovins Then
                If Not _AdhHcp AndAlso Not _AdhCpl AndAlso Not _AdhCpv AndAlso Not _AdhCplv Then
                    UserMessage.MessageCritical("Paramètre manquant !", "Aucune catégorie d'éleveurs à extraire n'a été sélectionné !")
                    Return Nothing
                End If
            Else
                _AdhHcp = False
                _AdhCpl = False
                _AdhCpv = False
                _AdhCplv = False
            End If

            ' Controle de validité des variables 
            If _TypeCotisation.Prestation Is Nothing Then
                UserMessage.MessageCritical("Erreur d'initialisation !", "La prestation rattachée à ce type de cotisation n'a pas pû être chargée correctement !")
                Return Nothing
            End If

            If _TypeCotisation.Campagne Is Nothing Then
                UserMessage.MessageCritical("Erreur d'initialisation !", "La campagne rattachée à ce type de cotisation n'a pas pû être chargée correctement !")
                Return Nothing
            End If

            ' Mass mode needs a department code, which DetermineFiltreCheptel turns into the
            ' cheptel filter.
            If String.IsNullOrEmpty(_DepartementSelect) And _Mode = ModeTraitement.Masse Then
                UserMessage.MessageCritical("Erreur d'initialisation !", "Le département sélectionnée pour ce traitement n'a pas pû être chargé correctement !")
                Return Nothing
            End If

            If String.IsNullOrEmpty(_TypeCotisation.CodeModeSelection) Then
                UserMessage.MessageCritical("Erreur d'initialisation !", "Le mode de sélection rattaché à ce type de cotisation n'a pas pû être chargé correctement !")
                Return Nothing
            End If


            ' Together with the dispatch below, this limits ExtractFromLivreBovin to bovine LB
            ' types whose campaign is not after the year in this test.
            If _TypeCotisation.CodeEspece = "BO" And _TypeCotisation.CodeModeSelection = "LB" And _TypeCotisation.Campagne > 2008 Then
                UserMessage.MessageCritical("Erreur d'initialisation !", "Le mode de sélection <Effectif livre des bovins> ne doit plus être utilisé après la campagne 2008 car il ne tient pas compte de toutes les autres évolutions tarifaires réalisées depuis 2008 !")
                Return Nothing
            End If

            If _TypeCotisation.Articles Is Nothing OrElse _TypeCotisation.Articles.Count = 0 Then
                UserMessage.MessageCritical("Erreur d'initialisation !", "Les articles rattachées à ce type de cotisation n'ont pas pû être chargés correctement !")
                Return Nothing
            End If

            ' Confirmation comes last, so every parameter error is reported before the user is
            ' asked. Answering No returns Nothing without extracting anything.
            If UserMessage.MessageQuestion(GallaTor.UI.Core.MessageQuestionType.Warning, "ATTENTION !", "Le traitement d'extraction peut durer quelques minutes, voulez-vous continuer ?") =
             UserMessageResponse.No Then
                UserMessage.MessageInformation("Traitement annulé", "Le traitement d'extraction a été annulé.")
                Return Nothing
            End If

            ' The dispatch key joins the species and selection-mode codes with a "¤" separator;
            ' for example, species "MI" and mode "SQOC" give "MI¤SQOC". An unknown combination is
            ' reported with the mode's ValRef label and handled as an error.
            Select Case _TypeCotisation.CodeEspece & "¤" & _TypeCotisation.CodeModeSelection
                Case "BO¤LB"
                    result = ExtractFromLivreBovin()
                Case "BO¤SQ"
                    result = ExtractFromSuiviAPCA()
                Case "OC¤DTOC"
                    result = ExtractFromDernierRecensementOC()
                Case "MI¤SQOC"
                    result = ExtractFromSuiviApcaAndDernierRecensementOC()
                Case "VO¤LIAV"
                    ' REM - 10/03/2015 - Gestion Quarelia Volaille
                    result = ExtractFromListeQuareliaVolaille()
                Case Else
                    UserMessage.MessageCritical("Erreur d'initialisation !", "Aucune procédure d'extration n'est définie pour l'espèce <{0}> et le mode de sélection <{1}> !", _
                                                _TypeCotisation.CodeEspece, _TypeCotisation.ModeSelection.ValRef)
                    result.ErrorOccured = True
                    result.Cotisations = Nothing
            End Select

            ' Status and cursor are restored for every dispatched path, whether or not the
            ' extraction failed.
            ParentResetAllStatusInfo()
            ParentCursorSetDefaut()

            ' On success the reported count is NbNewCotisation from the chosen Extract method,
            ' which equals the number of cotisations added and saved.
            If result.ErrorOccured Then
                UserMessage.MessageCritical("Fin de l'extraction", "L'opération d'extraction a généré une erreur. Cette opération a par conséquent été annulée.")
                Return Nothing
            End If

            UserMessage.MessageInformation("Fin de l'extraction", "L'opération est terminée et elle a permis d'extraire {0} nouvelle(s) cotisation(s).", _
                                            result.NbNewCotisation)
            Return result.Cotisations
        End Function

        ''' <summary>
        ''' Individual mode filters on the cheptel's own number. Mass mode maps "67" to "67%", "68"
        ''' to "68%" and "AL" to "6%"; any other department, and an undefined mode, give "%". For
        ''' example, department "AL" yields "6%", the prefix shared by the "67%" and "68%" filters.
        ''' </summary>
        Private Function DetermineFiltreCheptel(ByVal chep As Cheptel, ByVal dept As String) As String
            Select Case _Mode
                Case ModeTraitement.Individuel
                    Return chep.NumeroCheptel.Numero
                Case ModeTraitement.Masse
                    If dept = "67" Then Return "67%"
                    If dept = "68" Then Return "68%"
                    If dept = "AL" Then Return "6%"
                    Return "%"
                Case ModeTraitement.NonDefini
                    Return "%"
                Case Else
                    Return "%"
            End Select
        End Function

        ''' <summary>
        ''' The invoice type is "F" unless the organism's accounting options for the campaign's
        ''' first day enable UsesBellemex. It also stays "F" for campaigns up to 2021. Only campaigns
        ''' from 2022 with that option get "O".
        ''' </summary>
        Private Shared Function GetTypeFacture(ByVal typCotis As TypeCotisation) As String
            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")

            ' The organism's Comptabilite options are read before the year test, so the type needs
            ' an organism with accounting options even for early campaigns.
            If Not typCotis.Organisme.Comptabilite.GetOptions(typCotis.Campagne.PremierJour).UsesBellemex Then Return "F"
            If typCotis.Campagne <= 2021 Then Return "F"
            Return "O"
        End Function

        ''' <summary>
        ''' The two ExtraireCotisations overloads set Individuel or Masse; NonDefini is the value
        ''' the _Mode field holds by default.
        ''' </summary>
        Private Enum ModeTraitement
            NonDefini
            Masse
            Individuel
        End Enum

        ''' <summary>
        ''' Value type returned by each Extract method. A Dim without New yields Nothing, 0 and
        ''' False for its three members, and the early-return paths rely on those defaults.
        ''' </summary>
        Private Structure ResultatExtraction
            Dim Cotisations As CotisationCollection
            Dim NbNewCotisation As Integer
            Dim ErrorOccured As Boolean
        End Structure


        ''' <summary>
        ''' Poultry extraction. Cheptels come from placement data for the campaign itself, not the
        ''' reference year, and only TypeExploitation "10" cheptels go on. Each one's placement list
        ''' is loaded over the campaign's days, the cotisation is built, and the FIVO, CVOV and CDVO
        ''' articles are set. A cheptel whose build or article regeneration raises
        ''' InvalidOperationException gets a warning and is skipped while the run continues.
        ''' </summary>
        Private Function ExtractFromListeQuareliaVolaille() As ResultatExtraction
            Dim cots As CotisationCollection = CotisationCollection.NewInstance()
            Dim result As ResultatExtraction

            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations en cours ...")

            ' Récupération de la liste des cheptels à incrire en cotisation
            Dim filtreChep As String = DetermineFiltreCheptel(_Cheptel, _DepartementSelect)
            Dim cheps As CotisationAnnuelleCollection = CotisationAnnuelleCollection.LoadVolaille(_TypeCotisation, filtreChep, _AllowDoublon, AddressOf HandleBaseFormEvents)
            ' REM - 18/12/2017 - MODIF DE LOAD VOLAILLE
            If cheps Is Nothing OrElse cheps.Count = 0 Then
                UserMessage.MessageWarning("Aucune cheptel trouvé !", _
                 "Aucune donnée de mise en place n'a pu être trouvé pour la période du {0} au {1} !", _
                 _TypeCotisation.Campagne.PremierJour, _TypeCotisation.Campagne.DernierJour) ' uniquement les GVA
                result.Cotisations = CotisationCollection.NewInstance()
            End If

            Dim idx As Integer = 0
            OnParentRequireProgressBarInitialize(New ProgressBarInitializeEventArgs(cheps.Count))

            ' Eviter de générer deux cotisations pour le même cheptel 
            Dim cheptContrainte1 As New HashSet(Of IdentifiantCheptel)

            For Each ch As Cheptel In cheps
                idx += 1
                ParentStatusSetInfo(FormIcons.Processing, "Traitement du cheptel <{0}> en cours ...".ToFormat(ch.FormattedNumeroTiers))
                ParentProgressBarSetValue(idx)

                If cheptContrainte1.Contains(ch.NumeroCheptel) Then
                    Continue For
                Else
                    cheptContrainte1.Add(ch.NumeroCheptel)

                    'tous les cheptels avec des mises en places sont retenus comme volailles
                    'Critère de caution de l'extraction : pas de gestion des cheptels de services
                    If ch.InfoCheptel.TypeExploitation = "10" Then

                        ' The cap is tested only for cheptels that passed the TypeExploitation
                        ' filter.
                        If _NbMaxElev <> 0 And result.NbNewCotisation = _NbMaxElev Then Exit For

                        'Récupération des données de mise en place sur la période de la campagne
                        Dim bilanMiseEnPlace As CvoListeVolailleCollection = CvoListeVolailleCollection.LoadCheptel(_TypeCotisation.Campagne.PremierJour, _
                                                                                                                       _TypeCotisation.Campagne.DernierJour, _
                                                                                                                       ch.NumeroCheptel)

                        Dim cot As Cotisation
                        Try
                            cot = CreateCotisation(_TypeCotisation, ch, bilanMiseEnPlace)

                            '  MESURES SPECIALES CET COOP
                            cot.RegenererArticles()
                        Catch ex As InvalidOperationException
                            ' Lorsque l'on est en mode extraction manuelle, notifier l'utilisateur du problème 
                            ' rencontré plutôt qu'en extraction globale pour ne pas empêcher le reste des cheptels
                            ' d'être traités.
                            UserMessage.MessageWarning("Catégorie non déterminée !", ex.Message)

                            ' On abandonne ce cheptel même si une exception a été lancée
                            Continue For
                        End Try


                        For Each x As TypeCotisationArticle In _TypeCotisation.Articles
                            Dim art As CotisationArticle = cot.ArticlesTous(x.CodeModeDecompte)

                            ' Same discount rule as the other paths, read through the cotisation
                            ' article's TarifArticleRemisable member.
                            If art.TarifArticleRemisable AndAlso cot.TypeFacture = "P" Then art.TauxRemise = cot.Prestation.TauxRemisePrelAuto

                            Select Case x.CodeModeDecompte
                                Case "FIVO"
                                    art.NombreElement = x.QuantiteFixe
                                    art.Selectionne = True

                                Case "CVOV"
                                    ' CVOV keeps the quantity RegenererArticles gave it and is
                                    ' always selected before the optional-article rule.
                                    art.Selectionne = True

                                Case "CDVO"
                                    art.NombreElement = cot.NombreCaisseCoupDurVolaille
                                    ' CDVO is billed on the coup-dur quantity computed in
                                    ' CreateCotisation and selected only when that quantity is
                                    ' above zero.
                                    art.Selectionne = cot.NombreCaisseCoupDurVolaille > 0
                                Case Else
                                    UserMessage.MessageCritical("Erreur  !", "Le mode de décompte <{0}> n'est pas géré pour la cotisation Volaille.", x.CodeModeDecompte)
                                    GoTo ErrorExit
                            End Select

                            If x.Facultatif AndAlso Not x.FacultatifActiveDefaut AndAlso art.Selectionne Then art.Selectionne = False
                        Next

                        result.NbNewCotisation += 1
                        cots.Add(cot)
                    End If
                End If
            Next ch
            ParentProgressBarReset()
            ParentStatusClearInfo()

            If cots.Count > 0 Then
                ParentStatusSetInfo(FormIcons.Disquette, "Enregistrement des cotisations dans la base de donnée en cours ...")
                cots.SaveToDatabase()
                ParentStatusClearInfo()
            End If

            result.Cotisations = cots
            result.ErrorOccured = False
            Return result
ErrorExit:
            result.Cotisations = CotisationCollection.NewInstance()
            result.ErrorOccured = True
            Return result
        End Function

        ''' <summary>
        ''' Builds a poultry-only cotisation. The value date can be forced by the type, every bovine
        ''' and OC field is zeroed, and the poultry forfait flag comes from the type. Detail lines
        ''' and the coup-dur quantity come from the placement list converted by
        ''' ToDetailCotisationVolailleCollection. All three arguments are mandatory.
        ''' </summary>
        Private Shared Function CreateCotisation(ByVal typCotis As TypeCotisation, ByVal chep As Cheptel, ByVal misePlace As CvoListeVolailleCollection) As Cotisation

            If typCotis Is Nothing Then Throw New ArgumentNullException("typCotis")
            If chep Is Nothing Then Throw New ArgumentNullException("chep")
            If misePlace Is Nothing Then Throw New ArgumentNullException("misePlace")

            Dim cot As New Cotisation(typCotis)
            Dim adresse As GallaTor.Objets.Core.IAdresse = If(typCotis.TypeAdresseFacturation = CotisTypeAdresseFact.Courrier, chep.AdresseCourrier, chep)

            With cot
                .TypeFacture = GetTypeFacture(typCotis)
                ' With ForcerDateValeur the type's DateValeurForcee is used as is. Otherwise the
                ' usual rule applies: the current date and time, capped at the campaign's last
                ' day.
                .DateValeur = If(typCotis.ForcerDateValeur, typCotis.DateValeurForcee, If(Date.Now <= typCotis.Campagne.DernierJour, Date.Now, typCotis.Campagne.DernierJour))
                .Organisme = typCotis.Organisme
                .CodeOrganismePrestation = typCotis.CodeOrganisme
                .NumeroTiers = chep.NumeroCheptel
                .AdherantNotificationElectronique = False
                .Annee = typCotis.Campagne

                .AvecPartAsda = False
                .AvecPartAsdaVerte = False
                .AvecPartAsdaJaune = False
                .AvecPartAsdaVerteJaune = False
                .AvecPartCaisseSolidarite = False
                .AvecPartEde = False
                .AvecPartFdsea = False
                .AvecPartGds = False
                .AvecRemise = False
                .AvecPartGdsAsdaRech = False
                .AvecPartFmse = False
                .AvecPartCaisseCoupDur = False
                .AvecRemiseNotifElectronique = False

                .Categorie = String.Empty
                .Commentaire = String.Empty
                .DateEditionLivreBovin = Date.MinValue

                .FactureDestinataire1 = adresse.Destinataire1
                .FactureDestinataire2 = adresse.Destinataire2
                .FactureComplementAdresse = adresse.ComplementAdresse
                .FactureAdresseVoie = adresse.AdresseVoie
                .FactureDistributionSpeciale = adresse.DistributionSpeciale
                .FactureCodePostal = adresse.CodePostal
                .FactureCommune = adresse.Commune
                .FacturePays = adresse.Pays
                .FactureAnnule = False

                .NombreBovins = 0D
                .NombrePagesLivreBovins = 0
                .AvecNombreBovins = False
                .NombreMouvementElectronique = 0
                .NombreMouvementIgnore = 0
                .NombreMouvementPapier = 0
                .AvecRemboursementN98 = False
                .NombreTotalN98 = 0D
                .UbeVache = 0D
                .UbeAutreBovins = 0D
                .QuantiteRemise = 0D
                .SecteurCL = String.Empty

                .AvecAbonnementCpb = False
                .NombreVeauxCPB = 0
                .AvecFactVeauxCPB = False
                .AvecForfaitElevageBovin = False
                .AvecForfaitElevageBovinGds = False
                .NombreBouclesN98 = 0
                .NombreBouclesN10Hdx = 0
                .NombreBouclesN10Fdx = 0
                .NombreBouclesR2Conv = 0
                .NombreBouclesR2Hdx = 0
                .NombreBouclesR2Fdx = 0
                .AvecFactBouclesNaissanceBovins = False
                .AvecFactBouclesN98 = False
                .AvecFactBouclesN10 = False
                .AvecFactBouclesR2 = False
                .AvecFactBouclesR2Elec = False
                .AvecFactBouclesR2Conv = False
                .DateMinimumAboNotifBovin = Date.MinValue
                .AvecFactMouvements = False

                .AvecForfaitOC = False
                .AvecForfaitElevageGdsOC = False
                .AnneeRecensementOC = Nothing
                .OvinsLaitReproducteurs = 0D
                .OvinsViandeReproducteurs = 0D
                .OvinsLaitNesAnneePassee = 0D
                .OvinsViandeNesAnneePassee = 0D
                .OvinsEngraissesAnneePassee = 0D
                .CaprinsLaitReproducteurs = 0D
                .CaprinsViandeReproducteurs = 0D
                .CaprinsLaitNesAnneePassee = 0D
                .CaprinsViandeNesAnneePassee = 0D
                .CaprinsEngraissesAnneePassee = 0D

                .EstAbonneEstElevageOvin = False
                .EstAbonneSiteNeutreOvin = False
                .AvecDocumentCirculationOC = False
                .NombreDocumentCirculationOC = 0
                .AvecPartGdsOC = False
                .AvecPartFmseOC = False

                .AvecForfaitElevageVolaille = typCotis.AvecForfaitElevageVolaille

                ' The detail collection is built in every case, because the coup-dur quantity
                ' below is read from it even when detail lines are not attached.
                Dim cot2 As DetailCotisationVolailleCollection = misePlace.ToDetailCotisationVolailleCollection(typCotis)
                ' Detail lines are attached, and CVO is switched on, only when the type keeps
                ' poultry details; CVO then also needs at least one line.
                If typCotis.AvecDetailVolaille Then
                    For Each dC As DetailCotisationVolaille In cot2
                        .DetailVolailles.Add(dC)
                    Next
                    .AvecCvoVolaille = cot2.Count > 0
                Else
                    .AvecCvoVolaille = False
                End If

                'ajout des caisses coups-durs


                If typCotis.AvecCaisseCoupDurVolaille And cot2.QuantiteCaisseCoupDur > 0 Then
                    .AvecCaisseCoupDurVolaille = True
                    .NombreCaisseCoupDurVolaille = cot2.QuantiteCaisseCoupDur / 1000
                Else
                    .AvecCaisseCoupDurVolaille = False
                    .NombreCaisseCoupDurVolaille = 0D
                End If

                ' Poultry cotisations carry no equarrissage CIE.
                .AvecCieEquarrissage = False
            End With

            cot.DeterminerPrelevementAuto(False)
            Return cot
        End Function

    End Class

End Namespace
